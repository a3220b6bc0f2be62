' Handles the colour toggles and the save button of the drawing form, and turns eight-row bands of
' a bitmap into lines of hex text. Saving captures the ImagePrincipale control to a full-size "+"
' bitmap, then stores a 64-pixel-high copy beside it, under names built from chemindossier and
' ascenseur. A re-save first reads the old copy's width, so the new copy keeps it. EcrireBande3 to
' EcrireBande8 share one routine, each appending to its own tableau file: a pixel counts as 0 when
' pure white and 1 otherwise, and each column of eight rows becomes two hex digits. Each call adds
' one text line, so the order of calls sets the order of lines in a file.
Imports System.IO


Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Unselects the filled circle: its "1" button shows again, and every other tool stays on its
    ''' "1" button, so no tool is selected. The colour buttons are left alone, so the ink does not
    ''' change with the tool.
    ''' </summary>
    Public Sub editfullcircle2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editfullcircle2.Click
        editfullcircle1.Visible = True
        editfullcircle2.Visible = False
        editerase1.Visible = True
        editerase2.Visible = False
        editemptycircle1.Visible = True
        editemptycircle2.Visible = False
        editfullrectangle1.Visible = True
        editfullrectangle2.Visible = False
        editemptyrectangle1.Visible = True
        editemptyrectangle2.Visible = False
        editline1.Visible = True
        editline2.Visible = False
        editfilling1.Visible = True
        editfilling2.Visible = False
        editpencil1.Visible = True
        editpencil2.Visible = False

    End Sub

    ''' <summary>
    ''' A colour's "1" button is its unselected face and its "2" button its selected face, so white
    ''' now shows its "2" and black falls back to its "1". ThePen's colour is set in the same step,
    ''' so the buttons and the ink agree.
    ''' </summary>
    Public Sub editwhite1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editwhite1.Click
        editwhite1.Visible = False
        editwhite2.Visible = True
        editblack1.Visible = True
        editblack2.Visible = False
        ThePen.Color = Color.White

    End Sub
    ''' <summary>
    ''' Clicking the selected white does not leave the colour unset: black becomes selected and
    ''' ThePen turns black. After any of these four handlers, exactly one of the two colours shows
    ''' as chosen.
    ''' </summary>
    Public Sub editwhite2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editwhite2.Click
        editwhite1.Visible = True
        editwhite2.Visible = False
        editblack1.Visible = False
        editblack2.Visible = True
        ThePen.Color = Color.Black

    End Sub
    ''' <summary>
    ''' Selecting black hides black's "1" face and returns white to its "1" face, which is the same
    ''' state that editwhite2_Click reaches.
    ''' </summary>
    Public Sub editblack1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editblack1.Click
        editblack1.Visible = False
        editblack2.Visible = True
        editwhite1.Visible = True
        editwhite2.Visible = False
        ThePen.Color = Color.Black

    End Sub
    ''' <summary>
    ''' Clicking the selected black hands the choice back to white, giving the same state and pen
    ''' colour as editwhite1_Click.
    ''' </summary>
    Public Sub editblack2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editblack2.Click
        editblack1.Visible = True
        editblack2.Visible = False
        editwhite1.Visible = False
        editwhite2.Visible = True
        ThePen.Color = Color.White

    End Sub

    ''' <summary>
    ''' Writes two files for the slot chosen by ascenseur in the folder chemindossier: the full
    ''' capture of ImagePrincipale, with "+" before the extension, and the copy of 64-pixel height
    ''' that PictureBox1 shows. The button stays disabled for the whole run, so a second click
    ''' cannot start a save that would delete or rewrite the same files while this one is under way.
    ''' </summary>
    Public Sub editsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editsave.Click
        editsave.Enabled = False
        Dim ch2, filepath1, filepath2 As String
        Dim captureX As ScreenCapture
        Dim nomimage As String
        Dim largeur As Integer
        Dim bmpnew As New System.Drawing.Size
        Dim fileEntry As IO.FileInfo
        Dim ilist As ImageList


        ' The check box picks the name set. With it cleared, slot 3 gives "3.bmp" and "3+.bmp".
        ' With it ticked, slot 3 gives "Texte3.bmp" and "Texte3+.bmp".
        If CheckBox1.Checked = False Then
            filepath1 = chemindossier.Text & "\" & ascenseur.Value & ".bmp"
            nomimage = chemindossier.Text & "\" & ascenseur.Value & "" & "+.bmp"

        Else
            filepath1 = chemindossier.Text & "\Texte" & ascenseur.Value & ".bmp"
            nomimage = chemindossier.Text & "\Texte" & ascenseur.Value & "" & "+.bmp"

        End If

        captureX = New ScreenCapture
        ' A new slot gets width 128. An existing slot keeps the width it was saved with, so a copy
        ' stored 96 wide is rewritten 96 wide.
        If System.IO.File.Exists(filepath1) = False Then
            largeur = 128
        Else
            ' Using disposes the image at once, because Image.FromFile keeps its file open while
            ' the image lives and filepath1 is deleted later in this method.
            Using ancienne As Image = System.Drawing.Image.FromFile(filepath1)
                largeur = ancienne.Width
            End Using
        End If

        ' This path runs when the plain file does not exist, since the other branch copies it. If
        ' it is present, the old files are replaced in the other branch.
        If System.IO.File.Exists(filepath1) = False Then
            ' The capture is written to nomimage first and then read back, so the stored copy is
            ' made from the file on disk rather than from the control.
            captureX.CaptureWindowToFile(Me.ImagePrincipale.Handle, nomimage, System.Drawing.Imaging.ImageFormat.Bmp)
            ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(nomimage)

            ' New slots always get a 128 by 64 copy. RedimImage receives the capture and this
            ' size, and its result is what gets saved as filepath1.
            bmpnew.Height = 64
            bmpnew.Width = 128
            PictureBox1.Image = RedimImage(ImagePrincipale.Image, bmpnew)

            PictureBox1.Image.Save(filepath1, System.Drawing.Imaging.ImageFormat.Bmp)
            ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(nomimage)

        Else
            ch2 = chemindossier.Text & "\temp1.bmp"
            filepath2 = chemindossier.Text & "\temp2.bmp"

            ' File.Copy without overwrite throws when the target already exists, so leftovers from
            ' an earlier run are deleted first. File.Delete does not throw when the file is
            ' missing.
            System.IO.File.Delete(ch2)
            System.IO.File.Delete(filepath2)
            System.IO.File.Copy(filepath1, Me.chemindossier.Text & "\temp1.bmp")
            System.IO.File.Copy(filepath1, Me.chemindossier.Text & "\temp2.bmp")

            ' Both controls now show the old saved image, loaded from the temporary copies rather
            ' than from filepath1 itself.
            ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(ch2)
            PictureBox1.Image = Bitmap.FromFile(filepath2)

            ilist = New ImageList
            Dim c As Integer = 0
            System.IO.Directory.CreateDirectory("c:\IMAGES")
            Dim dirinfo As New DirectoryInfo("c:\IMAGES\")
            Dim files As FileInfo() = dirinfo.GetFiles()
            For Each fileEntry In files
                ' Extension matching is case-sensitive: ".GIF" and ".gif" both match, but ".JPG"
                ' or ".BMP" do not.
                If (fileEntry.Extension = ".gif" Or fileEntry.Extension = ".GIF" Or fileEntry.Extension = ".jpg" Or fileEntry.Extension = ".bmp") Then
                    ilist.Images.Add(Image.FromFile(fileEntry.FullName))
                    c += 1
                End If
            Next fileEntry

            ' The images are disposed and detached before any file is removed, because a Bitmap
            ' loaded with FromFile keeps its file locked. This lets temp1.bmp and temp2.bmp be
            ' deleted at the end.
            Me.ImagePrincipale.Image.Dispose()
            Me.PictureBox1.Image.Dispose()

            Me.ImagePrincipale.Image = Nothing
            Me.PictureBox1.Image = Nothing
            System.GC.Collect()

            RVProc.Attente(800)
            ' filepath1 is deleted before the new copy is saved under the same name. nomimage is
            ' removed only if present, so a slot whose "+" file is missing still saves.
            Kill(filepath1)
            If System.IO.File.Exists(nomimage) Then
                RVProc.Attente(800)
                Kill(nomimage)
            End If


            ' From here the steps mirror the new-slot path, and only the width of the stored copy
            ' differs.
            captureX.CaptureWindowToFile(Me.ImagePrincipale.Handle, nomimage, System.Drawing.Imaging.ImageFormat.Bmp)
            ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(nomimage)

            bmpnew.Height = 64
            ' The height stays 64 for every slot. The width is largeur, for example 96 when the
            ' replaced copy was 96 wide.
            bmpnew.Width = largeur
            PictureBox1.Image = RedimImage(ImagePrincipale.Image, bmpnew)

            PictureBox1.Image.Save(filepath1, System.Drawing.Imaging.ImageFormat.Bmp)
            ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(nomimage)


            ' Each temporary name is removed only when present, since Kill raises an error for a
            ' missing file. temp.bmp is not created in this method but is cleared here as well.
            If System.IO.File.Exists(Me.chemindossier.Text & "\temp.bmp") Then
                RVProc.Attente(800)
                Kill(Me.chemindossier.Text & "\temp.bmp")
            End If

            If System.IO.File.Exists(Me.chemindossier.Text & "\temp1.bmp") Then
                RVProc.Attente(800)
                Kill(Me.chemindossier.Text & "\temp1.bmp")
            End If

            If System.IO.File.Exists(Me.chemindossier.Text & "\temp2.bmp") Then
                RVProc.Attente(800)
                Kill(Me.chemindossier.Text & "\temp2.bmp")
            End If

        End If
        ' editsave is enabled again only after this last call, which both paths reach.
        RVProc.Attente(800)
        editsave.Enabled = True

    End Sub

    Public Shared Sub EcrireBande1(ByRef bmp As Bitmap, ByRef line1 As Integer, ByVal line2 As Integer)


    End Sub
    Public Shared Sub EcrireBande2(ByRef bmp As Bitmap, ByRef chemintableau As String, ByRef line1 As Integer, ByVal line2 As Integer)


    End Sub
    ''' <summary>
    ''' Turns one band of bmp into a text line appended to tableau3.bin, in a fixed folder on C:.
    ''' Rows line1 to line2 are read into tableau3, but only rows line1 to line1+7 are packed. Rows
    ''' past line1+7 are therefore read but not written, and rows up to line1+7 that were not read
    ''' count as 0.
    ''' </summary>
    Public Shared Sub EcrireBande3(ByRef bmp As Bitmap, ByRef line1 As Integer, ByVal line2 As Integer)
        Dim couleur As Color
        Dim rep As String

        Dim OsEnvironment As String
        Dim CarVersion As String
        Dim chemin As String
        Dim chemintableau As String

        Dim d As Integer
        Dim binaire, hexa, pixel As String
        Dim sw1 As System.IO.StreamWriter
        ' tableau3 runs from 0 to 128 by 0 to 64 and starts all zero on each call. Neither line2
        ' nor line1+7 may exceed 64, and any band row not read stays 0, the white value.
        Dim tableau3(128, 64) As Integer
        Dim x, y As Integer
        OsEnvironment = "Program Files"
        binaire = "Program Files"

        ' OsEnvironment and binaire hold the same text, so rep is "Program Files" whichever branch
        ' is taken, and the folder is the same on any Windows version.
        CarVersion = Environment.OSVersion.ToString
        If Mid(CarVersion, 1, 24) = "Microsoft Windows NT 5.1" Then
            rep = OsEnvironment
        Else
            rep = binaire
        End If
        chemin = "C:\" + rep + "\MELBENOR\SolriRen\"
        chemintableau = chemin + "tableau3.bin"
        ' The writer opens in append mode, so each call adds one line after those already in the
        ' file. The file is created if absent, but the folder must already exist.
        sw1 = New System.IO.StreamWriter(chemintableau, True)

        ' A width of exactly 128 selects 128 columns. Any other width is read as 96 columns, so
        ' the bitmap must be at least 96 pixels wide.
        If bmp.Width = 128 Then
            For y = line1 To line2
                For x = 0 To 127
                    couleur = bmp.GetPixel(x, y)
                    ' Only pure white maps to 0. R, G and B have at most three digits each, so the
                    ' nine-character text "255255255" can only come from 255, 255, 255. Alpha is
                    ' not looked at, and any other colour, however light, counts as 1.
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau3(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau3(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 127
                ' Packs eight rows into one byte per column, with row line1 as bit 0 and row
                ' line1+7 as bit 7. For example, a column whose top three pixels are dark and the
                ' rest white gives 1+2+4 = 7, written as "07"; a column of eight dark pixels gives
                ' 255, written as "FF".
                d = tableau3(x, line1) + tableau3(x, line1 + 1) * 2 + tableau3(x, line1 + 2) * 4 + tableau3(x, line1 + 3) * 8 + tableau3(x, line1 + 4) * 16 + tableau3(x, line1 + 5) * 32 + tableau3(x, line1 + 6) * 64 + tableau3(x, line1 + 7) * 128
                ' Hex adds no leading zero, so one is put before a single digit: each column writes
                ' two characters, as the band files of the transfers do.
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            ' There is one line per call: the 128 columns give 256 hex characters, and the
            ' 96-column branch gives 192.
            sw1.WriteLine()
            sw1.Close()

        Else
            For y = line1 To line2
                For x = 0 To 95
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau3(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau3(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 95
                d = tableau3(x, line1) + tableau3(x, line1 + 1) * 2 + tableau3(x, line1 + 2) * 4 + tableau3(x, line1 + 3) * 8 + tableau3(x, line1 + 4) * 16 + tableau3(x, line1 + 5) * 32 + tableau3(x, line1 + 6) * 64 + tableau3(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        End If

    End Sub
    ''' <summary>
    ''' Same band packing as EcrireBande3, appending to tableau4.bin.
    ''' </summary>
    Public Shared Sub EcrireBande4(ByRef bmp As Bitmap, ByRef line1 As Integer, ByVal line2 As Integer)
        Dim couleur As Color
        Dim rep As String

        Dim OsEnvironment As String
        Dim CarVersion As String
        Dim chemin As String
        Dim chemintableau As String

        Dim d As Integer
        Dim binaire, hexa, pixel As String
        Dim sw1 As System.IO.StreamWriter
        ' tableau4 is local and zeroed on every call, so nothing carries over from one band to the
        ' next.
        Dim tableau4(128, 64) As Integer
        Dim x, y As Integer
        OsEnvironment = "Program Files"
        binaire = "Program Files"

        CarVersion = Environment.OSVersion.ToString
        If Mid(CarVersion, 1, 24) = "Microsoft Windows NT 5.1" Then
            rep = OsEnvironment
        Else
            rep = binaire
        End If
        chemin = "C:\" + rep + "\MELBENOR\SolriRen\"
        chemintableau = chemin + "tableau4.bin"
        ' Appending goes to tableau4.bin, apart from the other tableau files, so each of
        ' EcrireBande3 to EcrireBande8 builds its own file line by line.
        sw1 = New System.IO.StreamWriter(chemintableau, True)

        If bmp.Width = 128 Then
            For y = line1 To line2
                For x = 0 To 127
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau4(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau4(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 127
                ' The bit weights follow the row order, so a column in which only row line1+7 is
                ' dark gives 128, written "80".
                d = tableau4(x, line1) + tableau4(x, line1 + 1) * 2 + tableau4(x, line1 + 2) * 4 + tableau4(x, line1 + 3) * 8 + tableau4(x, line1 + 4) * 16 + tableau4(x, line1 + 5) * 32 + tableau4(x, line1 + 6) * 64 + tableau4(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        Else
            ' A width other than 128 reads columns 0 to 95 only, and any extra columns of a wider
            ' bitmap are ignored.
            For y = line1 To line2
                For x = 0 To 95
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau4(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau4(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 95
                d = tableau4(x, line1) + tableau4(x, line1 + 1) * 2 + tableau4(x, line1 + 2) * 4 + tableau4(x, line1 + 3) * 8 + tableau4(x, line1 + 4) * 16 + tableau4(x, line1 + 5) * 32 + tableau4(x, line1 + 6) * 64 + tableau4(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        End If

    End Sub
    ''' <summary>
    ''' Same band packing as EcrireBande3, appending to tableau5.bin.
    ''' </summary>
    Public Shared Sub EcrireBande5(ByRef bmp As Bitmap, ByRef line1 As Integer, ByVal line2 As Integer)
        Dim couleur As Color
        Dim rep As String

        Dim OsEnvironment As String
        Dim CarVersion As String
        Dim chemin As String
        Dim chemintableau As String

        Dim d As Integer
        Dim binaire, hexa, pixel As String
        Dim sw1 As System.IO.StreamWriter
        Dim tableau5(128, 64) As Integer
        Dim x, y As Integer
        OsEnvironment = "Program Files"
        binaire = "Program Files"

        CarVersion = Environment.OSVersion.ToString
        If Mid(CarVersion, 1, 24) = "Microsoft Windows NT 5.1" Then
            rep = OsEnvironment
        Else
            rep = binaire
        End If
        chemin = "C:\" + rep + "\MELBENOR\SolriRen\"
        chemintableau = chemin + "tableau5.bin"
        sw1 = New System.IO.StreamWriter(chemintableau, True)

        If bmp.Width = 128 Then
            For y = line1 To line2
                For x = 0 To 127
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau5(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau5(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 127
                ' If only rows line1 and line1+4 are dark in a column, the column gives 1 + 16 =
                ' 17, which Hex writes as "11".
                d = tableau5(x, line1) + tableau5(x, line1 + 1) * 2 + tableau5(x, line1 + 2) * 4 + tableau5(x, line1 + 3) * 8 + tableau5(x, line1 + 4) * 16 + tableau5(x, line1 + 5) * 32 + tableau5(x, line1 + 6) * 64 + tableau5(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        Else
            ' When line2 is below line1+7, the unread rows keep 0 and pack as white. For example,
            ' line2 = line1 + 3 leaves bits 4 to 7 clear, so no byte goes above "0F".
            For y = line1 To line2
                For x = 0 To 95
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau5(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau5(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 95
                d = tableau5(x, line1) + tableau5(x, line1 + 1) * 2 + tableau5(x, line1 + 2) * 4 + tableau5(x, line1 + 3) * 8 + tableau5(x, line1 + 4) * 16 + tableau5(x, line1 + 5) * 32 + tableau5(x, line1 + 6) * 64 + tableau5(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        End If

    End Sub
    ''' <summary>
    ''' Same band packing as EcrireBande3, appending to tableau6.bin.
    ''' </summary>
    Public Shared Sub EcrireBande6(ByRef bmp As Bitmap, ByRef line1 As Integer, ByVal line2 As Integer)
        Dim couleur As Color
        Dim rep As String

        Dim OsEnvironment As String
        Dim CarVersion As String
        Dim chemin As String
        Dim chemintableau As String

        Dim d As Integer
        Dim binaire, hexa, pixel As String
        Dim sw1 As System.IO.StreamWriter
        ' This array allows indices up to 64, so line1 may be at most 57 for line1+7 to fit.
        Dim tableau6(128, 64) As Integer
        Dim x, y As Integer
        OsEnvironment = "Program Files"
        binaire = "Program Files"

        CarVersion = Environment.OSVersion.ToString
        If Mid(CarVersion, 1, 24) = "Microsoft Windows NT 5.1" Then
            rep = OsEnvironment
        Else
            rep = binaire
        End If
        chemin = "C:\" + rep + "\MELBENOR\SolriRen\"
        chemintableau = chemin + "tableau6.bin"
        sw1 = New System.IO.StreamWriter(chemintableau, True)

        If bmp.Width = 128 Then
            For y = line1 To line2
                For x = 0 To 127
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau6(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau6(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 127
                ' A column in which every row except line1 is dark gives 255 - 1 = 254, written
                ' "FE".
                d = tableau6(x, line1) + tableau6(x, line1 + 1) * 2 + tableau6(x, line1 + 2) * 4 + tableau6(x, line1 + 3) * 8 + tableau6(x, line1 + 4) * 16 + tableau6(x, line1 + 5) * 32 + tableau6(x, line1 + 6) * 64 + tableau6(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        Else
            For y = line1 To line2
                For x = 0 To 95
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau6(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau6(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 95
                d = tableau6(x, line1) + tableau6(x, line1 + 1) * 2 + tableau6(x, line1 + 2) * 4 + tableau6(x, line1 + 3) * 8 + tableau6(x, line1 + 4) * 16 + tableau6(x, line1 + 5) * 32 + tableau6(x, line1 + 6) * 64 + tableau6(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        End If

    End Sub


    ''' <summary>
    ''' Same band packing as EcrireBande3, appending to tableau7.bin.
    ''' </summary>
    Public Shared Sub EcrireBande7(ByRef bmp As Bitmap, ByRef line1 As Integer, ByVal line2 As Integer)
        Dim couleur As Color
        Dim rep As String

        Dim OsEnvironment As String
        Dim CarVersion As String
        Dim chemin As String
        Dim chemintableau As String

        Dim d As Integer
        Dim binaire, hexa, pixel As String
        Dim sw1 As System.IO.StreamWriter
        Dim tableau7(128, 64) As Integer
        Dim x, y As Integer
        OsEnvironment = "Program Files"
        binaire = "Program Files"

        CarVersion = Environment.OSVersion.ToString
        If Mid(CarVersion, 1, 24) = "Microsoft Windows NT 5.1" Then
            rep = OsEnvironment
        Else
            rep = binaire
        End If
        chemin = "C:\" + rep + "\MELBENOR\SolriRen\"
        chemintableau = chemin + "tableau7.bin"
        sw1 = New System.IO.StreamWriter(chemintableau, True)

        If bmp.Width = 128 Then
            For y = line1 To line2
                For x = 0 To 127
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau7(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau7(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 127
                ' Dark rows alternating from line1 give 1 + 4 + 16 + 64 = 85, written "55".
                d = tableau7(x, line1) + tableau7(x, line1 + 1) * 2 + tableau7(x, line1 + 2) * 4 + tableau7(x, line1 + 3) * 8 + tableau7(x, line1 + 4) * 16 + tableau7(x, line1 + 5) * 32 + tableau7(x, line1 + 6) * 64 + tableau7(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        Else
            ' Each column reads rows line1 to line2 with GetPixel, so bmp must be at least line2 +
            ' 1 pixels high.
            For y = line1 To line2
                For x = 0 To 95
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau7(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau7(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 95
                d = tableau7(x, line1) + tableau7(x, line1 + 1) * 2 + tableau7(x, line1 + 2) * 4 + tableau7(x, line1 + 3) * 8 + tableau7(x, line1 + 4) * 16 + tableau7(x, line1 + 5) * 32 + tableau7(x, line1 + 6) * 64 + tableau7(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        End If

    End Sub
    ''' <summary>
    ''' Same band packing as EcrireBande3, appending to tableau8.bin.
    ''' </summary>
    Public Shared Sub EcrireBande8(ByRef bmp As Bitmap, ByRef line1 As Integer, ByVal line2 As Integer)
        Dim couleur As Color
        Dim rep As String

        Dim OsEnvironment As String
        Dim CarVersion As String
        Dim chemin As String
        Dim chemintableau As String

        Dim d As Integer
        Dim binaire, hexa, pixel As String
        Dim sw1 As System.IO.StreamWriter
        Dim tableau8(128, 64) As Integer
        Dim x, y As Integer
        OsEnvironment = "Program Files"
        binaire = "Program Files"

        CarVersion = Environment.OSVersion.ToString
        If Mid(CarVersion, 1, 24) = "Microsoft Windows NT 5.1" Then
            rep = OsEnvironment
        Else
            rep = binaire
        End If
        chemin = "C:\" + rep + "\MELBENOR\SolriRen\"
        chemintableau = chemin + "tableau8.bin"
        sw1 = New System.IO.StreamWriter(chemintableau, True)

        If bmp.Width = 128 Then
            For y = line1 To line2
                For x = 0 To 127
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau8(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau8(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 127
                ' A pale grey such as 254, 254, 254 is not pure white, so it still sets its bit.
                d = tableau8(x, line1) + tableau8(x, line1 + 1) * 2 + tableau8(x, line1 + 2) * 4 + tableau8(x, line1 + 3) * 8 + tableau8(x, line1 + 4) * 16 + tableau8(x, line1 + 5) * 32 + tableau8(x, line1 + 6) * 64 + tableau8(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            ' Closing after the single WriteLine flushes the line, so the file holds it when the
            ' call returns.
            sw1.Close()

        Else
            For y = line1 To line2
                For x = 0 To 95
                    couleur = bmp.GetPixel(x, y)
                    pixel = CStr(couleur.R) & CStr(couleur.G) & CStr(couleur.B)
                    If pixel = "255255255" Then
                        tableau8(x, y) = 0
                    ElseIf pixel <> "255255255" Then
                        tableau8(x, y) = 1
                    End If
                Next
            Next

            y = line1
            For x = 0 To 95
                ' For a 96-column bitmap, the line holds 96 pairs of hex digits, 192 characters in
                ' all.
                d = tableau8(x, line1) + tableau8(x, line1 + 1) * 2 + tableau8(x, line1 + 2) * 4 + tableau8(x, line1 + 3) * 8 + tableau8(x, line1 + 4) * 16 + tableau8(x, line1 + 5) * 32 + tableau8(x, line1 + 6) * 64 + tableau8(x, line1 + 7) * 128
                hexa = Hex(d).PadLeft(2, "0"c)
                sw1.Write(hexa)
            Next
            sw1.WriteLine()
            sw1.Close()

        End If

    End Sub

End Class
