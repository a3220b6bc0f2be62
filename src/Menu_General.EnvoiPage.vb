Imports System.IO
Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the image chosen by ascenseur as eight hex strips and sends them to the LCD display.
    ''' Strip K holds pixel rows 8(K-1) to 8K-1, is written to tableauK.bin and is sent as frame K.
    ''' The display must echo each frame header before the next frame goes out.
    ''' </summary>
    Public Sub downloadbuton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles downloadbuton.Click

        ' Every drain loop below appends the characters it pulls from the port to one of these
        ' strings, chosen by the point where the exchange stopped. resultString35 is shared by the
        ' timeout on the strip 8 echo and by the strip 8 echo mismatch. All of them are locals, so
        ' whatever they collected is gone once the handler returns.
        Dim resultString, resultString3, resultString4, resultString7, resultString8, resultString11, resultString12, resultString15, resultString16, resultString19, resultString20, resultString23, resultString24, resultString27, resultString28, resultString31, resultString32, resultString35, resultString39, resultString40, resultString41, resultString42 As String

        ' Controls are disabled first because the serial waits below call DoEvents, which keeps
        ' handling clicks. A second click, or a move of ascenseur during the exchange, would start
        ' another transfer or change the number that every frame and every reply check reads.
        downloadbuton.Enabled = False
        ' A control added to this disabling list needs a matching line in the restore block at the
        ' end. Otherwise it stays disabled after the first download, because nothing else in this
        ' method switches it back on.
        downloadbutontot.Enabled = False
        uploadbuton.Enabled = False
        uploadbutontot.Enabled = False
        importimage.Enabled = False
        openbuton.Enabled = False
        newbuton.Enabled = False
        editbuton.Enabled = False
        exitbuton.Enabled = False
        settingsbuton.Enabled = False
        policebutton.Enabled = False

        ' MenuItem1, MenuItem8 and MenuItem13 are the only menu items this method disables. The
        ' restore block at the end enables these three again.
        MenuItem1.Enabled = False
        MenuItem8.Enabled = False
        MenuItem13.Enabled = False

        echange.Enabled = False
        ascenseur.Enabled = False
        ascensup.Enabled = False
        ascensdown.Enabled = False

        ' The edit tools are only hidden here. The restore block at the end never sets Visible
        ' back to True on any of them, so they stay hidden after the handler returns, whatever
        ' path it took.
        editsave.Visible = False
        editerase1.Visible = False
        editfilling1.Visible = False
        editblack1.Visible = False
        editwhite1.Visible = False
        editpencil1.Visible = False
        editline1.Visible = False
        editemptyrectangle1.Visible = False
        editfullrectangle1.Visible = False
        editemptycircle1.Visible = False
        editfullcircle1.Visible = False

        ' All three paths start with chemindossier.Text followed by one backslash, and the text is
        ' used exactly as typed. A relative folder is therefore resolved against the process's
        ' current directory, and a folder that does not exist makes File.Exists return False, so
        ' the blank image is used.
        Dim Cheminimage, Cheminimage2, Cheminimagevierge As String
        ' With CheckBox1 set, file names get the Texte prefix. Example: image 7 gives Texte7.bmp
        ' and Texte7+.bmp; without the box it gives 7.bmp and 7+.bmp.
        If CheckBox1.Checked = False Then
            ' ascenseur.Value is joined as plain decimal with no padding, unlike the Etage label,
            ' so image 7 reads 7.bmp and never 07.bmp.
            Cheminimage = chemindossier.Text & "\" & ascenseur.Value & ".bmp"
            Cheminimage2 = chemindossier.Text & "\" & ascenseur.Value & "+.bmp"
        Else
            Cheminimage = chemindossier.Text & "\Texte" & ascenseur.Value & ".bmp"
            Cheminimage2 = chemindossier.Text & "\Texte" & ascenseur.Value & "+.bmp"
        End If
        ' 0.bmp is shown in both boxes when either numbered image is absent.
        Cheminimagevierge = chemindossier.Text & "\0.bmp"

        ' Pads the label to two digits: value 7 shows "Image 07", and 12 shows "Image 12".
        If ascenseur.Value < 10 Then
            Etage.Text = "Image 0" & ascenseur.Value
        Else
            Etage.Text = "Image " & ascenseur.Value
        End If

        ' The same two-file test is repeated below to decide whether a transfer runs. If a file is
        ' created or deleted between the two tests, the picture boxes and the transfer decision
        ' can disagree for that click.
        If System.IO.File.Exists(Cheminimage) And System.IO.File.Exists(Cheminimage2) Then
            ' The "+" file is only displayed; the plain file in PictureBox1 is the one encoded
            ' below.
            ImagePrincipale.Image = System.Drawing.Image.FromFile(Cheminimage2)
            ' Image.FromFile keeps its source file open for as long as the returned Image lives,
            ' so both numbered files stay locked by the process while they are shown in the boxes.
            PictureBox1.Image = System.Drawing.Image.FromFile(Cheminimage)
        Else
            ' This call sits outside every Try. If 0.bmp is absent, Image.FromFile throws here and
            ' the exception leaves the handler before the restore block runs, so every control
            ' disabled above stays disabled.
            ImagePrincipale.Image = System.Drawing.Image.FromFile(Cheminimagevierge)
            PictureBox1.Image = System.Drawing.Image.FromFile(Cheminimagevierge)
        End If


        ' A transfer needs both numbered files. Otherwise only the "Pas d'image" message appears
        ' and nothing is written or sent.
        If System.IO.File.Exists(Cheminimage) And System.IO.File.Exists(Cheminimage2) Then


            ' From here down to the serial Try, nothing is guarded by a handler. An exception from
            ' File.Delete, a StreamWriter constructor or GetPixel leaves the method at once, and
            ' the restore block at the end never runs.
            Dim currentBitmap As Bitmap
            Dim FichierTableau1 As String
            Dim FichierTableau2 As String
            Dim FichierTableau3 As String
            Dim FichierTableau4 As String
            Dim FichierTableau5 As String
            Dim FichierTableau6 As String
            Dim FichierTableau7 As String
            Dim FichierTableau8 As String

            ' myColor, desti, fin and resultat are reused for every pixel and every column of all
            ' eight strips. Each one is overwritten before it is read, so nothing carries over
            ' from one strip to the next. resultat is reused later as the buffer for the handshake
            ' reply.
            Dim myColor As Color
            Dim desti As String
            Dim fin As Integer
            Dim resultat As String
            ' Arrays are declared by upper bound, so pixels(128, 64) has 129 by 65 cells. Each
            ' block fills only the eight rows of its own strip.
            Dim pixels(128, 64) As Integer
            ' Tableau_pixels holds the unpadded hex text of strip 1, one entry per column. Only
            ' entries 0 to 127, or 0 to 95, are ever filled, and each sending loop reads exactly
            ' that same range, so the unfilled slots, still Nothing, are never read.
            Dim Tableau_pixels(128) As String
            ' pixels2 to pixels8 are indexed by absolute image row. Strip K writes only rows
            ' 8(K-1) to 8K-1 of its own array, and the other rows keep their default 0. The
            ' packing formula of each strip must name those same absolute rows, or it would read
            ' zeros.
            Dim pixels2(128, 64) As Integer
            Dim Tableau_pixels2(128) As String
            Dim pixels3(128, 64) As Integer
            Dim Tableau_pixels3(128) As String
            Dim pixels4(128, 64) As Integer
            Dim Tableau_pixels4(128) As String
            Dim pixels5(128, 64) As Integer
            Dim Tableau_pixels5(128) As String
            Dim pixels6(128, 64) As Integer
            Dim Tableau_pixels6(128) As String
            Dim pixels7(128, 64) As Integer
            Dim Tableau_pixels7(128) As String
            Dim pixels8(128, 64) As Integer
            Dim Tableau_pixels8(128) As String
            ' Each writer is created, filled and closed inside its own strip block before the next
            ' one is created. At most one of the eight strip files is open at any moment.
            Dim enregistrement1 As StreamWriter
            Dim enregistrement2 As StreamWriter
            Dim enregistrement3 As StreamWriter
            Dim enregistrement4 As StreamWriter
            Dim enregistrement5 As StreamWriter
            Dim enregistrement6 As StreamWriter
            Dim enregistrement7 As StreamWriter
            Dim enregistrement8 As StreamWriter
            ' In the reading loops x is the column and y the absolute image row. The packing loops
            ' use only x, and they name each row by a constant.
            Dim x As Integer
            Dim y As Integer

            Dim nomrépertoire As String = "Program Files"
            Dim nomrépertoire2 As String = "Program Files"
            Dim finalrepertoire As String
            Dim sousrepertory As String = System.Environment.OSVersion.ToString
            ' nomrépertoire and nomrépertoire2 hold the same text. finalrepertoire is therefore
            ' "Program Files" whichever branch the OS version test picks, and the strip files
            ' always go under C:\Program Files.
            If Mid(sousrepertory, 1, 24) = "Microsoft Windows NT 5.1" Then
                finalrepertoire = nomrépertoire
            Else
                finalrepertoire = nomrépertoire2
            End If

            ' All eight strip files sit in one fixed folder under C:\ and are named tableau1.bin
            ' to tableau8.bin.
            FichierTableau1 = "C:\" & finalrepertoire & "\MELBENOR\SolriRen\tableau1.bin"
            ' The path does not depend on chemindossier.Text or on the image number. Every
            ' transfer overwrites the same eight files, so only the strips of the latest image are
            ' kept on disk.
            FichierTableau2 = "C:\" & finalrepertoire & "\MELBENOR\SolriRen\tableau2.bin"
            FichierTableau3 = "C:\" & finalrepertoire & "\MELBENOR\SolriRen\tableau3.bin"
            FichierTableau4 = "C:\" & finalrepertoire & "\MELBENOR\SolriRen\tableau4.bin"
            FichierTableau5 = "C:\" & finalrepertoire & "\MELBENOR\SolriRen\tableau5.bin"
            FichierTableau6 = "C:\" & finalrepertoire & "\MELBENOR\SolriRen\tableau6.bin"
            FichierTableau7 = "C:\" & finalrepertoire & "\MELBENOR\SolriRen\tableau7.bin"
            FichierTableau8 = "C:\" & finalrepertoire & "\MELBENOR\SolriRen\tableau8.bin"
            ' The writers below open in append mode, so each file is deleted first. Without the
            ' delete, every run would add another line and a file would no longer hold exactly one
            ' strip.
            File.Delete(FichierTableau1)
            ' File.Delete raises no error for a file that does not exist, so a first run into an
            ' empty folder passes. The folder itself must exist, because these calls and the
            ' writers below run outside the Try.
            File.Delete(FichierTableau2)
            File.Delete(FichierTableau3)
            File.Delete(FichierTableau4)
            File.Delete(FichierTableau5)
            File.Delete(FichierTableau6)
            File.Delete(FichierTableau7)
            File.Delete(FichierTableau8)
            ' Strip 1 covers rows 0 to 7 and goes to tableau1.bin.
            enregistrement1 = New StreamWriter(FichierTableau1, True)

            ' Precondition: PictureBox1 holds a bitmap at least 96 pixels wide and 64 high,
            ' because GetPixel throws for coordinates outside the image. A width of 128 selects
            ' 128 columns; any other width is read as 96 columns.
            currentBitmap = PictureBox1.Image

            ' In the 96-column branch below, x never goes past 95. Its x = 127 test can never
            ' match, so every non-white pixel in columns 0 to 95 is stored as 1. Columns 96 and
            ' beyond of an image that is wider but not 128 are ignored.
            If currentBitmap.Width = 128 Then
                ' y walks the strip's eight image rows and x walks the columns. The loop order has
                ' no effect on the result, because each cell is written exactly once before the
                ' packing loop reads it.
                For y = 0 To 7
                    For x = 0 To 127
                        ' GetPixel also returns alpha, but only R, G and B are compared below. A
                        ' pure white pixel with any transparency still counts as clear.
                        myColor = currentBitmap.GetPixel(x, y)
                        ' R, G and B are joined as decimal text. Only 255,255,255 gives
                        ' "255255255", because each part needs three digits to reach nine
                        ' characters. Any other colour, even light grey, counts as a set pixel.
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))
                        If desti = "255255255" Then
                            ' A clear pixel is stored as 0 and adds nothing to its column byte. A
                            ' set pixel is stored as 1 and adds its row's power of two when the
                            ' column is packed.
                            pixels(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            ' Column 127 is always stored as 0 whatever its colour, so the last
                            ' byte of a 128-wide strip is always 00.
                            If x = 127 Then
                                pixels(x, y) = 0
                            Else
                                pixels(x, y) = 1
                            End If
                        End If
                    Next
                Next
                y = 0
                ' Columns are packed left to right, so character pair n of the file, counting from
                ' 0, is column n. In a 128-wide strip, characters 1 and 2 hold column 0, and
                ' characters 255 and 256 hold column 127.
                For x = 0 To 127
                    ' Packs one column of eight rows into a byte, with the strip's top row in bit
                    ' 0. Example: set pixels in rows 0 and 3 give 1 + 8 = 9, and all eight rows
                    ' set give 255.
                    fin = pixels(x, 0) + pixels(x, 1) * 2 + pixels(x, 2) * 4 + pixels(x, 3) * 8 + pixels(x, 4) * 16 + pixels(x, 5) * 32 + pixels(x, 6) * 64 + pixels(x, 7) * 128
                    ' Hex adds no leading zero, so 9 becomes "9" and is padded to "09" below. 255
                    ' gives "FF", so each column always takes exactly two characters. A 128-wide
                    ' strip writes 256 characters and then a line break; a 96-wide strip writes
                    ' 192.
                    resultat = Hex(fin)
                    ' Tableau_pixels keeps the unpadded text. The sending loops pad it again, so
                    ' both the file and the frame carry two characters per column.
                    Tableau_pixels(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement1.Write(resultat)
                    Else
                        enregistrement1.Write("0" & resultat)
                    End If

                Next
                ' Close flushes the buffered text and releases the file. Without it, the text
                ' could stay in the writer's buffer, and tableau1.bin could be empty or short when
                ' it is read.
                enregistrement1.WriteLine()
                enregistrement1.Close()
            Else
                ' Every width other than 128 takes this branch. It reads columns 0 to 95 of rows 0
                ' to 7 with the same white test and the same bit order as the 128-column branch.
                For y = 0 To 7
                    For x = 0 To 95
                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))
                        If desti = "255255255" Then
                            pixels(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels(x, y) = 0
                            Else
                                pixels(x, y) = 1
                            End If
                        End If
                    Next
                Next
                y = 0
                ' The 96-column packing uses the same formula. Example: a column with rows 1 and 2
                ' set gives 2 + 4 = 6, Hex returns "6", and the file gets "06".
                For x = 0 To 95
                    fin = pixels(x, 0) + pixels(x, 1) * 2 + pixels(x, 2) * 4 + pixels(x, 3) * 8 + pixels(x, 4) * 16 + pixels(x, 5) * 32 + pixels(x, 6) * 64 + pixels(x, 7) * 128
                    resultat = Hex(fin)
                    Tableau_pixels(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement1.Write(resultat)
                    Else
                        enregistrement1.Write("0" & resultat)
                    End If

                Next
                enregistrement1.WriteLine()
                enregistrement1.Close()
            End If

            ' Strip 2's writer opens only after strip 1's file is closed. The append flag finds
            ' nothing to append to, because the file was deleted above.
            enregistrement2 = New StreamWriter(FichierTableau2, True)

            ' No event is processed while the strips are encoded, so this returns the same image
            ' that strip 1 read. Every strip is therefore cut from one and the same bitmap.
            currentBitmap = PictureBox1.Image()

            If currentBitmap.Width = 128 Then
                ' Strip 2 reads rows 8 to 15 into pixels2, and the bit weights restart at 1 for
                ' row 8. Example: set pixels in rows 8 and 15 give 1 + 128 = 129, written as "81".
                For y = 8 To 15
                    For x = 0 To 127

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels2(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels2(x, y) = 0
                            Else
                                pixels2(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 0
                For x = 0 To 127
                    fin = pixels2(x, 8) + pixels2(x, 9) * 2 + pixels2(x, 10) * 4 + pixels2(x, 11) * 8 + pixels2(x, 12) * 16 + pixels2(x, 13) * 32 + pixels2(x, 14) * 64 + pixels2(x, 15) * 128
                    resultat = Hex(fin)
                    Tableau_pixels2(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement2.Write(resultat)
                    Else

                        enregistrement2.Write("0" & resultat)
                    End If

                Next
                enregistrement2.WriteLine()
                enregistrement2.Close()
            Else
                ' The 96-column reading for strip 2 stores rows 8 to 15 at the same absolute
                ' indexes in pixels2, so the packing below reads the same row numbers as in the
                ' 128-column branch.
                For y = 8 To 15
                    For x = 0 To 95

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels2(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels2(x, y) = 0
                            Else
                                pixels2(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 0
                For x = 0 To 95
                    ' Example: a column with only row 10 set gives bit 2, value 4. Hex returns
                    ' "4", and "04" is written.
                    fin = pixels2(x, 8) + pixels2(x, 9) * 2 + pixels2(x, 10) * 4 + pixels2(x, 11) * 8 + pixels2(x, 12) * 16 + pixels2(x, 13) * 32 + pixels2(x, 14) * 64 + pixels2(x, 15) * 128
                    resultat = Hex(fin)
                    Tableau_pixels2(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement2.Write(resultat)
                    Else

                        enregistrement2.Write("0" & resultat)
                    End If

                Next
                enregistrement2.WriteLine()
                enregistrement2.Close()
            End If

            ' Strip 3 repeats the order of open, read, pack, write and close, with tableau3.bin as
            ' its file and pixels3 and Tableau_pixels3 as its arrays.
            enregistrement3 = New StreamWriter(FichierTableau3, True)

            currentBitmap = PictureBox1.Image()

            If currentBitmap.Width = 128 Then
                ' Strip 3 reads rows 16 to 23; row 16 is bit 0 and row 23 is bit 7.
                For y = 16 To 23
                    For x = 0 To 127

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels3(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels3(x, y) = 0
                            Else
                                pixels3(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 16
                For x = 0 To 127
                    ' Example: a column with rows 16 and 20 set gives 1 + 16 = 17. Hex returns
                    ' "11", which already has two characters and is written unchanged.
                    fin = pixels3(x, 16) + pixels3(x, 17) * 2 + pixels3(x, 18) * 4 + pixels3(x, 19) * 8 + pixels3(x, 20) * 16 + pixels3(x, 21) * 32 + pixels3(x, 22) * 64 + pixels3(x, 23) * 128
                    resultat = Hex(fin)
                    Tableau_pixels3(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement3.Write(resultat)
                    Else

                        enregistrement3.Write("0" & resultat)
                    End If

                Next
                enregistrement3.WriteLine()
                enregistrement3.Close()
            Else
                For y = 16 To 23
                    For x = 0 To 95

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels3(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels3(x, y) = 0
                            Else
                                pixels3(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 16
                For x = 0 To 95
                    ' Example: a column with only row 23 set gives 128 and is written "80". A
                    ' fully clear column gives 0, Hex returns "0", and "00" is written.
                    fin = pixels3(x, 16) + pixels3(x, 17) * 2 + pixels3(x, 18) * 4 + pixels3(x, 19) * 8 + pixels3(x, 20) * 16 + pixels3(x, 21) * 32 + pixels3(x, 22) * 64 + pixels3(x, 23) * 128
                    resultat = Hex(fin)
                    Tableau_pixels3(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement3.Write(resultat)
                    Else

                        enregistrement3.Write("0" & resultat)
                    End If

                Next
                enregistrement3.WriteLine()
                enregistrement3.Close()
            End If

            enregistrement4 = New StreamWriter(FichierTableau4, True)

            currentBitmap = PictureBox1.Image()

            If currentBitmap.Width = 128 Then
                ' Strip 4 reads rows 24 to 31 and goes to tableau4.bin.
                For y = 24 To 31
                    For x = 0 To 127

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels4(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels4(x, y) = 0
                            Else
                                pixels4(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 24
                For x = 0 To 127
                    ' Example: rows 24, 25 and 26 set give 1 + 2 + 4 = 7. Hex returns "7", which
                    ' is padded to "07" in the file and padded again when it is sent.
                    fin = pixels4(x, 24) + pixels4(x, 25) * 2 + pixels4(x, 26) * 4 + pixels4(x, 27) * 8 + pixels4(x, 28) * 16 + pixels4(x, 29) * 32 + pixels4(x, 30) * 64 + pixels4(x, 31) * 128
                    resultat = Hex(fin)
                    Tableau_pixels4(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement4.Write(resultat)
                    Else

                        enregistrement4.Write("0" & resultat)
                    End If

                Next
                enregistrement4.WriteLine()
                enregistrement4.Close()
            Else
                For y = 24 To 31
                    For x = 0 To 95

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels4(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels4(x, y) = 0
                            Else
                                pixels4(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 24
                For x = 0 To 95
                    ' Example: all rows 24 to 31 set give 255, and Hex returns "FF". That is the
                    ' largest value a column can take in strips 1 to 7.
                    fin = pixels4(x, 24) + pixels4(x, 25) * 2 + pixels4(x, 26) * 4 + pixels4(x, 27) * 8 + pixels4(x, 28) * 16 + pixels4(x, 29) * 32 + pixels4(x, 30) * 64 + pixels4(x, 31) * 128
                    resultat = Hex(fin)
                    Tableau_pixels4(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement4.Write(resultat)
                    Else

                        enregistrement4.Write("0" & resultat)
                    End If

                Next
                enregistrement4.WriteLine()
                enregistrement4.Close()
            End If

            enregistrement5 = New StreamWriter(FichierTableau5, True)

            currentBitmap = PictureBox1.Image()

            If currentBitmap.Width = 128 Then
                ' Strip 5 reads rows 32 to 39 and goes to tableau5.bin.
                For y = 32 To 39
                    For x = 0 To 127

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels5(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels5(x, y) = 0
                            Else
                                pixels5(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 32
                For x = 0 To 127
                    ' Example: only row 39 set gives 128, written "80". Rows 32 and 39 together
                    ' give 129, written "81".
                    fin = pixels5(x, 32) + pixels5(x, 33) * 2 + pixels5(x, 34) * 4 + pixels5(x, 35) * 8 + pixels5(x, 36) * 16 + pixels5(x, 37) * 32 + pixels5(x, 38) * 64 + pixels5(x, 39) * 128
                    resultat = Hex(fin)
                    Tableau_pixels5(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement5.Write(resultat)
                    Else

                        enregistrement5.Write("0" & resultat)
                    End If

                Next
                enregistrement5.WriteLine()
                enregistrement5.Close()
            Else
                For y = 32 To 39
                    For x = 0 To 95

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels5(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels5(x, y) = 0
                            Else
                                pixels5(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 32
                For x = 0 To 95
                    ' Example: rows 33 and 34 set give 2 + 4 = 6, which Hex returns as "6" and the
                    ' file stores as "06".
                    fin = pixels5(x, 32) + pixels5(x, 33) * 2 + pixels5(x, 34) * 4 + pixels5(x, 35) * 8 + pixels5(x, 36) * 16 + pixels5(x, 37) * 32 + pixels5(x, 38) * 64 + pixels5(x, 39) * 128
                    resultat = Hex(fin)
                    Tableau_pixels5(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement5.Write(resultat)
                    Else

                        enregistrement5.Write("0" & resultat)
                    End If

                Next
                enregistrement5.WriteLine()
                enregistrement5.Close()
            End If

            enregistrement6 = New StreamWriter(FichierTableau6, True)

            currentBitmap = PictureBox1.Image()

            If currentBitmap.Width = 128 Then
                ' Strip 6 reads rows 40 to 47 and goes to tableau6.bin.
                For y = 40 To 47

                    For x = 0 To 127

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels6(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels6(x, y) = 0
                            Else
                                pixels6(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 40
                For x = 0 To 127
                    ' Example: rows 40, 42, 44 and 46 set give 1 + 4 + 16 + 64 = 85, and Hex
                    ' returns "55".
                    fin = pixels6(x, 40) + pixels6(x, 41) * 2 + pixels6(x, 42) * 4 + pixels6(x, 43) * 8 + pixels6(x, 44) * 16 + pixels6(x, 45) * 32 + pixels6(x, 46) * 64 + pixels6(x, 47) * 128
                    resultat = Hex(fin)
                    Tableau_pixels6(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement6.Write(resultat)
                    Else

                        enregistrement6.Write("0" & resultat)
                    End If

                Next
                enregistrement6.WriteLine()
                enregistrement6.Close()

            Else
                For y = 40 To 47

                    For x = 0 To 95

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels6(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels6(x, y) = 0
                            Else
                                pixels6(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 40
                For x = 0 To 95
                    ' Example: rows 41, 43, 45 and 47 set give 2 + 8 + 32 + 128 = 170, and Hex
                    ' returns "AA".
                    fin = pixels6(x, 40) + pixels6(x, 41) * 2 + pixels6(x, 42) * 4 + pixels6(x, 43) * 8 + pixels6(x, 44) * 16 + pixels6(x, 45) * 32 + pixels6(x, 46) * 64 + pixels6(x, 47) * 128
                    resultat = Hex(fin)
                    Tableau_pixels6(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement6.Write(resultat)
                    Else

                        enregistrement6.Write("0" & resultat)
                    End If

                Next
                enregistrement6.WriteLine()
                enregistrement6.Close()
            End If

            enregistrement7 = New StreamWriter(FichierTableau7, True)

            currentBitmap = PictureBox1.Image()

            If currentBitmap.Width = 128 Then
                ' Strip 7 reads rows 48 to 55 and goes to tableau7.bin.
                For y = 48 To 55

                    For x = 0 To 127

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels7(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels7(x, y) = 0
                            Else
                                pixels7(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 48
                For x = 0 To 127
                    ' Example: rows 48 to 51 set give 1 + 2 + 4 + 8 = 15. Hex returns "F", and
                    ' "0F" is written.
                    fin = pixels7(x, 48) + pixels7(x, 49) * 2 + pixels7(x, 50) * 4 + pixels7(x, 51) * 8 + pixels7(x, 52) * 16 + pixels7(x, 53) * 32 + pixels7(x, 54) * 64 + pixels7(x, 55) * 128
                    resultat = Hex(fin)
                    Tableau_pixels7(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement7.Write(resultat)
                    Else

                        enregistrement7.Write("0" & resultat)
                    End If

                Next
                enregistrement7.WriteLine()
                enregistrement7.Close()

            Else
                For y = 48 To 55

                    For x = 0 To 95

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels7(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            If x = 127 Then
                                pixels7(x, y) = 0
                            Else
                                pixels7(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 48
                For x = 0 To 95
                    ' Example: rows 52 to 55 set give 16 + 32 + 64 + 128 = 240, and Hex returns
                    ' "F0".
                    fin = pixels7(x, 48) + pixels7(x, 49) * 2 + pixels7(x, 50) * 4 + pixels7(x, 51) * 8 + pixels7(x, 52) * 16 + pixels7(x, 53) * 32 + pixels7(x, 54) * 64 + pixels7(x, 55) * 128
                    resultat = Hex(fin)
                    Tableau_pixels7(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement7.Write(resultat)
                    Else

                        enregistrement7.Write("0" & resultat)
                    End If

                Next
                enregistrement7.WriteLine()
                enregistrement7.Close()
            End If

            enregistrement8 = New StreamWriter(FichierTableau8, True)

            currentBitmap = PictureBox1.Image()

            If currentBitmap.Width = 128 Then
                ' Strip 8 reads rows 56 to 63, the bottom of a 64-row image, and goes to
                ' tableau8.bin.
                For y = 56 To 63

                    For x = 0 To 127

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels8(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            ' In this strip, row 63 is also stored as 0. Bit 7 is therefore always
                            ' clear, and every byte here is at most 7F.
                            If x = 127 Or y = 63 Then
                                pixels8(x, y) = 0
                            Else
                                pixels8(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 56
                For x = 0 To 127
                    ' Example: a column dark in all rows 56 to 63 keeps row 63 at 0, so it gives 1
                    ' + 2 + 4 + 8 + 16 + 32 + 64 = 127, written "7F". A column dark only in row 63
                    ' gives 0, written "00".
                    fin = pixels8(x, 56) + pixels8(x, 57) * 2 + pixels8(x, 58) * 4 + pixels8(x, 59) * 8 + pixels8(x, 60) * 16 + pixels8(x, 61) * 32 + pixels8(x, 62) * 64 + pixels8(x, 63) * 128
                    resultat = Hex(fin)
                    Tableau_pixels8(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement8.Write(resultat)
                    Else

                        enregistrement8.Write("0" & resultat)
                    End If

                Next
                enregistrement8.WriteLine()
                enregistrement8.Close()
            Else
                For y = 56 To 63

                    For x = 0 To 95

                        myColor = currentBitmap.GetPixel(x, y)
                        desti = Trim(Str(myColor.R)) & Trim(Str(myColor.G)) & Trim(Str(myColor.B))

                        If desti = "255255255" Then
                            pixels8(x, y) = 0
                        ElseIf desti <> "255255255" Then
                            ' The 96-column branch keeps the row 63 rule, but its x = 127 test
                            ' never matches. Rows 56 to 62 of columns 0 to 95 are encoded
                            ' normally.
                            If x = 127 Or y = 63 Then
                                pixels8(x, y) = 0
                            Else
                                pixels8(x, y) = 1
                            End If
                        End If

                    Next
                Next
                y = 56
                For x = 0 To 95
                    fin = pixels8(x, 56) + pixels8(x, 57) * 2 + pixels8(x, 58) * 4 + pixels8(x, 59) * 8 + pixels8(x, 60) * 16 + pixels8(x, 61) * 32 + pixels8(x, 62) * 64 + pixels8(x, 63) * 128
                    resultat = Hex(fin)
                    Tableau_pixels8(x) = resultat
                    If resultat.Length = 2 Then
                        enregistrement8.Write(resultat)
                    Else

                        enregistrement8.Write("0" & resultat)
                    End If

                Next
                enregistrement8.WriteLine()
                enregistrement8.Close()
            End If


            ' Any text other than COM1 to COM4 leaves PortSelectionné with whatever value it
            ' already held.
            If port.Text = "COM1" Then
                ' port.Text is compared as a whole string, so text such as "COM1 " with a trailing
                ' space matches none of the four cases.
                PortSelectionné = 1
            ElseIf port.Text = "COM2" Then
                PortSelectionné = 2
            ElseIf port.Text = "COM3" Then
                PortSelectionné = 3
            ElseIf port.Text = "COM4" Then
                PortSelectionné = 4
            End If
            ' Errors while configuring the port are ignored here; a failure to open it is caught
            ' by the outer handler. The display must use the same settings: 38400 baud, no parity,
            ' 8 data bits, 1 stop bit.
            Try
                MSComm2.CommPort = PortSelectionné
                MSComm2.Settings = "38400,N,8,1"
                ' With RThreshold at 1, the control raises its receive event after each character.
                ' This method does not wait on that event; every reply is read by polling Input in
                ' the loops below.
                MSComm2.RThreshold = 1
            Catch ex As Exception
            End Try


            ' debut holds the start time of the current wait and nb the elapsed seconds from
            ' DateDiff. Both are declared As Object, so the comparison nb > 100 is late-bound on
            ' the stored number. resultat2 collects each echo after the handshake.
            Dim debut As Object
            Dim nb As Object
            Dim resultat2 As Object
            ' d and z are column counters for the sending loops. z is used for strip 2 only, and d
            ' for every other strip.
            Dim d As Integer
            Dim z As Integer

            Try
                ' Handshake: send "connect" and expect the same word back, ending in a carriage
                ' return.
                MSComm2.PortOpen = True
                ' The command goes out with no carriage return or line feed, while every reply is
                ' expected to end with a carriage return.
                MSComm2.Output = "connect"
                resultat = ""
                nb = 0
                ' debut is reset before every wait, so the 100 second limit applies to each reply
                ' on its own, not to the whole exchange.
                debut = Now
                ' Each read of Input takes whatever has arrived so far. The loop ends at the first
                ' carriage return, or once more than 100 whole seconds have passed. InStr returns
                ' 0 until a carriage return is present, so every reply must end with one.
                Do
                    ' InStr yields 0 until a carriage return has arrived and a position after
                    ' that; combined with the time test, either a nonzero position or a passed
                    ' limit ends the loop. Example: the reply "connect" plus a carriage return
                    ' puts the carriage return at position 8, which counts as true.
                    System.Windows.Forms.Application.DoEvents()
                    nb = DateDiff(DateInterval.Second, debut, Now())
                    ' Input returns the characters received so far and removes them from the
                    ' receive buffer. Each character is appended once, and an empty read adds
                    ' nothing.
                    resultat = resultat + MSComm2.Input
                Loop Until InStr(resultat, Chr(13)) Or nb > 100

                ' A timeout on the handshake leaves the Try at once. The completion message still
                ' shows and the controls are re-enabled.
                If nb > 100 Then
                    ' The message box is modal and the port stays open while it is shown.
                    ' Characters that arrive in the meantime are read out by the drain loop below.
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    ' Drains whatever is left in the input buffer before the port is closed.
                    While Not MSComm2.InBufferCount = 0
                        resultString = resultString + MSComm2.Input()
                    End While
                    ' On every timeout and mismatch exit, the port is closed after the drain, so a
                    ' later click can open it again.
                    MSComm2.PortOpen = False
                    Attente(100)
                    Exit Try
                End If

                ' The reply must be exactly "connect" plus a carriage return. Any extra character
                ' before it falls through to the cable message at the end.
                If resultat = "connect" & Chr(13) Then
                    ' The image number is padded to two digits, in the same way as the Etage
                    ' label, so the header always has a two-digit field for values up to 99.
                    If ascenseur.Value < 10 Then
                        ' Opening frame: "trame__", the image number in two digits, "w", then
                        ' "00". Example: image 7 gives "trame__07w00" and image 12 gives
                        ' "trame__12w00". No pixel data follows this frame.
                        MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & "00"
                    Else
                        MSComm2.Output = "trame__" & ascenseur.Value & "w" & "00"
                    End If

                    ' resultat2 is cleared before every wait, so an earlier reply can never
                    ' satisfy the next comparison.
                    resultat2 = ""
                    nb = 0
                    debut = Now
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        nb = DateDiff(DateInterval.Second, debut, Now())
                        resultat2 = resultat2 + MSComm2.Input
                    Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                    ' A timeout here means the display answered the handshake but never echoed the
                    ' opening frame. The port is drained and closed as after a handshake timeout,
                    ' and no strip has been sent.
                    If nb > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        While Not MSComm2.InBufferCount = 0
                            resultString3 = resultString3 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    ' The echo is accepted with or without the leading zero. For image 7,
                    ' "trame__07w00" and "trame__7w00" both match when followed by a carriage
                    ' return.
                    If resultat2 = "trame__" & ascenseur.Value & "w" & "00" & Chr(13) Or resultat2 = "trame__" & "0" & ascenseur.Value & "w" & "00" & Chr(13) Then
                        Attente(100)
                        If ascenseur.Value < 10 Then
                            ' Strip frame layout: header "trame__NNwK0" with K from 1 to 8, then
                            ' two hex characters per column, then CR LF. For a 128-wide strip that
                            ' is 12 + 256 + 2 = 270 characters.
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 1 & "0"
                        Else
                            ' Numbers from 10 up are written as they are. A value of 100 or more
                            ' would give a three-digit field and a header one character longer.
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 1 & "0"
                        End If

                        ' The column count sent must match the count encoded above. The same width
                        ' test picks both: 128 columns for a 128-wide image, 96 otherwise.
                        If currentBitmap.Width = 128 Then
                            ' Each column goes out in its own Output write of two characters, so a
                            ' 128-wide strip takes 128 writes before the closing CR LF.
                            For d = 0 To 127
                                If Tableau_pixels(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels(d)
                                End If
                            Next
                            ' CR LF closes the pixel data of a frame; the display's echo then
                            ' covers only the header.
                            MSComm2.Output = Chr(13) & Chr(10)
                        Else

                            For d = 0 To 95
                                If Tableau_pixels(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        End If
                    Else
                        ' The frame header was not echoed, so no pixel data is sent for this
                        ' strip, and the buffer is drained before the port is closed.
                        MsgBox("problème de communication")
                        While Not MSComm2.InBufferCount = 0
                            resultString4 = resultString4 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If


                    ' This wait starts right after the last Output of strip 1, so the 100 second
                    ' limit also covers the time the display takes to accept that strip.
                    resultat2 = ""
                    nb = 0
                    debut = Now
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        nb = DateDiff(DateInterval.Second, debut, Now())
                        resultat2 = resultat2 + MSComm2.Input
                    Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                    ' A timeout at this point leaves strips 2 to 8 unsent. The display has
                    ' received only the opening frame and strip 1.
                    If nb > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        While Not MSComm2.InBufferCount = 0
                            resultString7 = resultString7 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try

                    End If

                    ' Strip 2 goes out only after the display echoes the strip 1 header ending in
                    ' "w10". Each later strip waits the same way on the previous header.
                    If resultat2 = "trame__" & ascenseur.Value & "w" & "10" & Chr(13) Or resultat2 = "trame__" & "0" & ascenseur.Value & "w" & "10" & Chr(13) Then
                        Attente(100)
                        If ascenseur.Value < 10 Then
                            ' Example: image 7 gives the header "trame__07w20", and image 12 gives
                            ' "trame__12w20".
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 2 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 2 & "0"
                        End If

                        ' currentBitmap still refers to the image captured for encoding. The
                        ' column count here therefore matches tableau2.bin, even if PictureBox1
                        ' shows something else by now.
                        If currentBitmap.Width = 128 Then
                            For z = 0 To 127
                                If Tableau_pixels2(z).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels2(z)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels2(z)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        Else
                            For z = 0 To 95
                                If Tableau_pixels2(z).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels2(z)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels2(z)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        End If
                    Else
                        ' A mismatch here means strip 1 was sent but its header echo did not
                        ' match. Strips 2 to 8 are not sent.
                        MsgBox("problème de communication")
                        While Not MSComm2.InBufferCount = 0
                            resultString8 = resultString8 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    resultat2 = ""
                    nb = 0
                    debut = Now
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        nb = DateDiff(DateInterval.Second, debut, Now())
                        resultat2 = resultat2 + MSComm2.Input
                    Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                    ' A timeout on the strip 2 echo leaves strips 3 to 8 unsent.
                    If nb > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        While Not MSComm2.InBufferCount = 0
                            resultString11 = resultString11 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    ' The strip 2 header echo ending in "w20" releases strip 3, which is sent from
                    ' Tableau_pixels3.
                    If resultat2 = "trame__" & ascenseur.Value & "w" & "20" & Chr(13) Or resultat2 = "trame__" & "0" & ascenseur.Value & "w" & "20" & Chr(13) Then
                        Attente(100)
                        If ascenseur.Value < 10 Then
                            ' Example for image 7: "trame__07w30", followed by 256 hex characters
                            ' for a 128-wide image or 192 for any other width, then CR LF.
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 3 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 3 & "0"
                        End If

                        If currentBitmap.Width = 128 Then
                            For d = 0 To 127
                                If Tableau_pixels3(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels3(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels3(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        Else

                            For d = 0 To 95
                                If Tableau_pixels3(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels3(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels3(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        End If
                    Else
                        ' A mismatch on the strip 2 echo stops the exchange before strip 3 goes
                        ' out.
                        MsgBox("problème de communication")
                        While Not MSComm2.InBufferCount = 0
                            resultString12 = resultString12 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    resultat2 = ""
                    nb = 0
                    debut = Now
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        nb = DateDiff(DateInterval.Second, debut, Now())
                        resultat2 = resultat2 + MSComm2.Input
                    Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                    ' A timeout on the strip 3 echo leaves strips 4 to 8 unsent.
                    If nb > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        While Not MSComm2.InBufferCount = 0
                            resultString15 = resultString15 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    ' The "w30" echo releases strip 4.
                    If resultat2 = "trame__" & ascenseur.Value & "w" & "30" & Chr(13) Or resultat2 = "trame__" & "0" & ascenseur.Value & "w" & "30" & Chr(13) Then
                        Attente(100)
                        If ascenseur.Value < 10 Then
                            ' Example: image 7 gives the header "trame__07w40", and image 12 gives
                            ' "trame__12w40".
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 4 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 4 & "0"
                        End If

                        If currentBitmap.Width = 128 Then
                            For d = 0 To 127
                                If Tableau_pixels4(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels4(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels4(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        Else
                            For d = 0 To 95
                                If Tableau_pixels4(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels4(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels4(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        End If
                    Else
                        ' A mismatch on the strip 3 echo stops the exchange before strip 4 goes
                        ' out.
                        MsgBox("problème de communication")
                        While Not MSComm2.InBufferCount = 0
                            resultString16 = resultString16 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    resultat2 = ""
                    nb = 0
                    debut = Now
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        nb = DateDiff(DateInterval.Second, debut, Now())
                        resultat2 = resultat2 + MSComm2.Input
                    Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                    ' A timeout on the strip 4 echo leaves strips 5 to 8 unsent.
                    If nb > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        While Not MSComm2.InBufferCount = 0
                            resultString19 = resultString19 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    ' The "w40" echo releases strip 5.
                    If resultat2 = "trame__" & ascenseur.Value & "w" & "40" & Chr(13) Or resultat2 = "trame__" & "0" & ascenseur.Value & "w" & "40" & Chr(13) Then
                        Attente(100)
                        If ascenseur.Value < 10 Then
                            ' Example: image 7 gives the header "trame__07w50", followed by the
                            ' hex pairs of Tableau_pixels5.
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 5 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 5 & "0"
                        End If

                        If currentBitmap.Width = 128 Then
                            For d = 0 To 127
                                If Tableau_pixels5(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels5(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels5(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        Else
                            For d = 0 To 95
                                If Tableau_pixels5(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels5(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels5(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        End If
                    Else
                        ' A mismatch on the strip 4 echo stops the exchange before strip 5 goes
                        ' out.
                        MsgBox("problème de communication")
                        While Not MSComm2.InBufferCount = 0
                            resultString20 = resultString20 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    resultat2 = ""
                    nb = 0
                    debut = Now
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        nb = DateDiff(DateInterval.Second, debut, Now())
                        resultat2 = resultat2 + MSComm2.Input
                    Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                    ' A timeout on the strip 5 echo leaves strips 6 to 8 unsent.
                    If nb > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        While Not MSComm2.InBufferCount = 0
                            resultString23 = resultString23 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    ' The "w50" echo releases strip 6.
                    If resultat2 = "trame__" & ascenseur.Value & "w" & "50" & Chr(13) Or resultat2 = "trame__" & "0" & ascenseur.Value & "w" & "50" & Chr(13) Then
                        Attente(100)
                        If ascenseur.Value < 10 Then
                            ' Example: image 7 gives the header "trame__07w60", followed by the
                            ' hex pairs of Tableau_pixels6.
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 6 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 6 & "0"
                        End If

                        If currentBitmap.Width = 128 Then
                            For d = 0 To 127
                                If Tableau_pixels6(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels6(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels6(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        Else
                            For d = 0 To 95
                                If Tableau_pixels6(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels6(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels6(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        End If
                    Else
                        ' A mismatch on the strip 5 echo stops the exchange before strip 6 goes
                        ' out.
                        MsgBox("problème de communication")
                        While Not MSComm2.InBufferCount = 0
                            resultString24 = resultString24 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    resultat2 = ""
                    nb = 0
                    debut = Now
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        nb = DateDiff(DateInterval.Second, debut, Now())
                        resultat2 = resultat2 + MSComm2.Input
                    Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                    ' A timeout on the strip 6 echo leaves strips 7 and 8 unsent.
                    If nb > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        While Not MSComm2.InBufferCount = 0
                            resultString27 = resultString27 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    ' The "w60" echo releases strip 7.
                    If resultat2 = "trame__" & ascenseur.Value & "w" & "60" & Chr(13) Or resultat2 = "trame__" & "0" & ascenseur.Value & "w" & "60" & Chr(13) Then
                        Attente(100)
                        If ascenseur.Value < 10 Then
                            ' Example: image 7 gives the header "trame__07w70", followed by the
                            ' hex pairs of Tableau_pixels7.
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 7 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 7 & "0"
                        End If

                        If currentBitmap.Width = 128 Then
                            For d = 0 To 127
                                If Tableau_pixels7(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels7(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels7(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        Else
                            For d = 0 To 95
                                If Tableau_pixels7(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels7(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels7(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        End If
                    Else
                        ' A mismatch on the strip 6 echo stops the exchange before strip 7 goes
                        ' out.
                        MsgBox("problème de communication")
                        While Not MSComm2.InBufferCount = 0
                            resultString28 = resultString28 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    resultat2 = ""
                    nb = 0
                    debut = Now
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        nb = DateDiff(DateInterval.Second, debut, Now())
                        resultat2 = resultat2 + MSComm2.Input
                    Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                    ' A timeout on the strip 7 echo leaves only strip 8 unsent.
                    If nb > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        While Not MSComm2.InBufferCount = 0
                            resultString31 = resultString31 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    ' The "w70" echo releases strip 8, the last pixel frame.
                    If resultat2 = "trame__" & ascenseur.Value & "w" & "70" & Chr(13) Or resultat2 = "trame__" & "0" & ascenseur.Value & "w" & "70" & Chr(13) Then
                        Attente(100)
                        If ascenseur.Value < 10 Then
                            ' Example: image 7 gives the header "trame__07w80", followed by the
                            ' hex pairs of Tableau_pixels8, whose bytes are at most 7F.
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 8 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 8 & "0"
                        End If

                        If currentBitmap.Width = 128 Then
                            For d = 0 To 127
                                If Tableau_pixels8(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels8(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels8(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        Else
                            For d = 0 To 95
                                If Tableau_pixels8(d).Length = 2 Then
                                    MSComm2.Output = Tableau_pixels8(d)
                                Else
                                    MSComm2.Output = "0" & Tableau_pixels8(d)
                                End If
                            Next
                            MSComm2.Output = Chr(13) & Chr(10)
                        End If
                    Else
                        ' A mismatch on the strip 7 echo stops the exchange before strip 8 goes
                        ' out.
                        MsgBox("problème de communication")
                        While Not MSComm2.InBufferCount = 0
                            resultString32 = resultString32 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If


                    ' This box waits for a click before the last echo is read. Bytes that arrive
                    ' in the meantime stay in the input buffer, and the 100 second limit only
                    ' starts once the box is closed.
                    MsgBox("Previsualisation sur l'Afficheur")


                    ' The first pass of this loop reads whatever arrived while the preview box was
                    ' open. An echo that is already complete ends the wait at once.
                    resultat2 = ""
                    nb = 0
                    debut = Now
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        nb = DateDiff(DateInterval.Second, debut, Now())
                        resultat2 = resultat2 + MSComm2.Input
                    Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                    ' A timeout here means all eight strips were sent but the last header was
                    ' never echoed. No disconn command goes out.
                    If nb > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        While Not MSComm2.InBufferCount = 0
                            resultString35 = resultString35 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                    End If

                    ' The strip 8 header echo ends in "w80". Only after it is "disconn" sent.
                    If resultat2 = "trame__" & ascenseur.Value & "w" & "80" & Chr(13) Or resultat2 = "trame__" & "0" & ascenseur.Value & "w" & "80" & Chr(13) Then
                        Attente(100)
                        ' After the strip 8 header is echoed, "disconn" ends the session. The
                        ' display must answer "disconn" plus a carriage return.
                        MSComm2.Output = "disconn"

                        ' resultat2 is cleared so that the strip 8 echo cannot be taken as the
                        ' disconn reply.
                        resultat2 = ""
                        nb = 0
                        debut = Now
                        Do
                            System.Windows.Forms.Application.DoEvents()
                            nb = DateDiff(DateInterval.Second, debut, Now())
                            resultat2 = resultat2 + MSComm2.Input
                        Loop Until InStr(resultat2, Chr(13)) Or nb > 100

                        ' On this timeout the display holds all eight strips but never confirmed
                        ' disconn.
                        If nb > 100 Then
                            MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                            While Not MSComm2.InBufferCount = 0
                                resultString39 = resultString39 + MSComm2.Input()
                            End While
                            MSComm2.PortOpen = False
                            Attente(100)
                            Exit Try
                        End If


                        ' The port is closed on both outcomes; only the message differs.
                        If resultat2 = "disconn" & Chr(13) Then
                            ' On the success path, the drain and the close show no message of
                            ' their own. The user sees only "Traitement terminé" after End Try.
                            While Not MSComm2.InBufferCount = 0
                                resultString40 = resultString40 + MSComm2.Input()
                            End While
                            MSComm2.PortOpen = False
                            Attente(100)
                        Else
                            ' Any reply other than exactly disconn plus a carriage return comes
                            ' here, including one with extra characters before it.
                            While Not MSComm2.InBufferCount = 0
                                resultString41 = resultString41 + MSComm2.Input()
                            End While
                            MSComm2.PortOpen = False
                            Attente(100)
                            MsgBox("Problème de déconnexion")

                        End If

                    Else
                        ' On a mismatch of the strip 8 echo, the port is closed without sending
                        ' disconn. This branch has no Exit Try, but it is the last step, so
                        ' control reaches End Try either way.
                        MsgBox("problème de communication")
                        While Not MSComm2.InBufferCount = 0
                            resultString35 = resultString35 + MSComm2.Input()
                        End While
                        MSComm2.PortOpen = False
                        Attente(100)
                    End If
                Else
                    ' Reached when the handshake reply is anything other than "connect" plus a
                    ' carriage return.
                    While Not MSComm2.InBufferCount = 0
                        resultString42 = resultString42 + MSComm2.Input()
                    End While
                    ' The cable message is shown after the port is closed, whereas the timeout
                    ' messages are shown before the drain.
                    MSComm2.PortOpen = False
                    Attente(100)
                    MsgBox("Vérifier que le câble série soit bien branché")
                End If

            Catch exp As Exception
                ' Any exception raised inside the exchange ends here, including a failure to open
                ' a port that is absent or busy. Files already written stay on disk.
                MsgBox("Veuillez vérifier que le port sélectionné est disponible")
            End Try


            ' Shown after every path through the Try, including timeouts and communication errors.
            MsgBox("Traitement terminé")
        Else
            ' Nothing was deleted or written on this path, so the eight strip files from any
            ' earlier transfer stay as they were.
            MsgBox("Pas d'image à transférer")
        End If


        ' Restores the controls disabled at the start. This runs whether or not a transfer took
        ' place.
        downloadbuton.Enabled = True
        downloadbutontot.Enabled = True
        uploadbuton.Enabled = True
        uploadbutontot.Enabled = True
        openbuton.Enabled = True
        importimage.Enabled = True
        newbuton.Enabled = True
        editbuton.Enabled = True
        exitbuton.Enabled = True
        settingsbuton.Enabled = True
        policebutton.Enabled = True

        MenuItem1.Enabled = True
        MenuItem8.Enabled = True
        MenuItem13.Enabled = True

        ' MenuItem9, MenuItem10, MenuItem4, MenuItem5 and MenuItem11 are enabled here, although
        ' this method never disables them. All five are therefore enabled after every click that
        ' reaches this block, whatever their state before.
        MenuItem9.Enabled = True
        MenuItem10.Enabled = True
        MenuItem4.Enabled = True
        MenuItem5.Enabled = True
        MenuItem11.Enabled = True

        ' ascenseur is enabled again with its value unchanged by this method, so the boxes still
        ' show the image that was just processed.
        echange.Enabled = True
        ascenseur.Enabled = True
        ascensup.Enabled = True
        ascensdown.Enabled = True

    End Sub


End Class
