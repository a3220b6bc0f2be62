' Turns the page selected by ascenseur into eight 8-row bands of column bytes and sends them over
' a serial port through MSComm2, using an echo handshake. The click handler first disables most of
' the form's controls, finds the page's plain and "+" bitmaps in the chemindossier folder and
' shows them. Only when both files exist does it pack the plain bitmap from PictureBox1 into eight
' hex strings, writing each one to its own tableauN.bin file and keeping it in a tableaufinal
' array. The serial part then sends "connect", a page header and eight header-plus-data frames,
' each sent only after the previous echo matched, and ends with "disconn". Each timeout or
' mismatched echo closes the port, and the handler then reports, drains leftover input and enables
' its controls again.
Imports System.IO
Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form
#Region "PROCEDURES"
#Region "Aux transferts globaux"
    ''' <summary>
    ''' Runs the whole transfer for the page at ascenseur.Value on the UI thread. The serial waits
    ''' below poll with Application.DoEvents instead of blocking, so the form keeps processing
    ''' events until the handler reaches its end and re-enables its controls.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem10.Click

        ' Navigation, file and edit controls are disabled before any file or port work, so the
        ' page selection and the shown images cannot be changed through them while the bands are
        ' built and sent. The closing block of the handler enables them again.
        downloadbuton.Enabled = False
        downloadbutontot.Enabled = False
        uploadbuton.Enabled = False
        importimage.Enabled = False
        openbuton.Enabled = False
        newbuton.Enabled = False
        editbuton.Enabled = False
        exitbuton.Enabled = False
        settingsbuton.Enabled = False
        policebutton.Enabled = False
        MenuItem1.Enabled = False
        MenuItem8.Enabled = False
        MenuItem13.Enabled = False
        echange.Enabled = False
        ascenseur.Enabled = False
        ascensup.Enabled = False
        ascensdown.Enabled = False
        ' The drawing tools are only hidden here. The closing block does not make them visible
        ' again, so they stay hidden after the transfer.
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

        Dim nomimage As String
        Dim nomimage2 As String
        Dim nomimage0 As String

        ' The page number comes from ascenseur.Value, and with CheckBox1 checked the file names
        ' get the Texte prefix. For value 7 the pair ends in \7.bmp and \7+.bmp, or in \Texte7.bmp
        ' and \Texte7+.bmp.
        If CheckBox1.Checked <> True Then
            nomimage = chemindossier.Text & "\" & ascenseur.Value & ".bmp" 'suivant le parcours du scroll
            nomimage2 = chemindossier.Text & "\" & ascenseur.Value & "+.bmp"
        Else
            nomimage = chemindossier.Text & "\Texte" & ascenseur.Value & ".bmp" 'suivant le parcours du scroll
            nomimage2 = chemindossier.Text & "\Texte" & ascenseur.Value & "+.bmp"
        End If

        ' 0.bmp in the same folder is the image loaded into both boxes when the page pair is
        ' incomplete.
        nomimage0 = chemindossier.Text & "\0.bmp"

        ' Pads the label to two digits: value 7 gives "Image 07" and value 12 gives "Image 12".
        If ascenseur.Value < 10 Then
            Etage.Text = "Image 0" & ascenseur.Value
        Else
            Etage.Text = "Image " & ascenseur.Value
        End If
        ' The band data is taken from the plain image in PictureBox1, while ImagePrincipale shows
        ' the "+" image. A page missing either file falls back to 0.bmp in both boxes and is
        ' then not transferred.
        If File.Exists(nomimage) And File.Exists(nomimage2) Then
            ImagePrincipale.Image = System.Drawing.Image.FromFile(nomimage2)
            PictureBox1.Image = System.Drawing.Image.FromFile(nomimage)
        Else
            ImagePrincipale.Image = System.Drawing.Image.FromFile(nomimage0)
            PictureBox1.Image = System.Drawing.Image.FromFile(nomimage0)
        End If

        ' Everything from here to the matching Else (band files, serial transfer and the final
        ' message) runs only when both page files exist. Otherwise the handler only drains the
        ' serial input and reports that there is no image to transfer.
        If File.Exists(nomimage) And File.Exists(nomimage2) Then 'si cela existe
            Dim fichier As String
            Dim fichier2 As String
            Dim fichier3 As String
            Dim fichier4 As String
            Dim fichier5 As String
            Dim fichier6 As String
            Dim fichier7 As String
            Dim fichier8 As String
            ' Both folder variables hold the same text, so whichever branch the OS test below
            ' takes, dossier is "Program Files" and the eight table files land in the same folder.
            Dim sousdossier As String = "Program Files"
            Dim sousdossieractuel As String = "Program Files"

            Dim num As Long
            Dim colors As System.Drawing.Color
            Dim myos As String = Environment.OSVersion.ToString()
            Dim dossier As String
            Dim numhex As String
            Dim bitmap As Bitmap
            ' Compares the first 24 characters of Environment.OSVersion.ToString() with a fixed
            ' prefix. Mid is 1-based, so this takes characters 1 to 24.
            If Mid(myos, 1, 24) = "Microsoft Windows NT 5.1" Then
                dossier = sousdossier
            Else
                dossier = sousdossieractuel
            End If
            ' There is one file per 8-row band: tableau1.bin holds rows 0-7, tableau2.bin rows
            ' 8-15, and so on up to tableau8.bin for rows 56-63.
            fichier = "C:\" & dossier & "\MELBENOR\SolriRen\tableau1.bin"
            fichier2 = "C:\" & dossier & "\MELBENOR\SolriRen\tableau2.bin"
            fichier3 = "C:\" & dossier & "\MELBENOR\SolriRen\tableau3.bin"
            fichier4 = "C:\" & dossier & "\MELBENOR\SolriRen\tableau4.bin"
            fichier5 = "C:\" & dossier & "\MELBENOR\SolriRen\tableau5.bin"
            fichier6 = "C:\" & dossier & "\MELBENOR\SolriRen\tableau6.bin"
            fichier7 = "C:\" & dossier & "\MELBENOR\SolriRen\tableau7.bin"
            fichier8 = "C:\" & dossier & "\MELBENOR\SolriRen\tableau8.bin"
            ' Deleting first matters because the writers below open in append mode; without this
            ' step each run would add another line after the old contents. File.Delete raises no
            ' error when the file is missing, but the folder itself has to exist.
            File.Delete(fichier)
            File.Delete(fichier2)
            File.Delete(fichier3)
            File.Delete(fichier4)
            File.Delete(fichier5)
            File.Delete(fichier6)
            File.Delete(fichier7)
            File.Delete(fichier8)
            ' One writer variable is reused for all eight files. Each band opens it, writes one
            ' line and closes it before the next band starts.
            Dim transfert_fichier As StreamWriter 'permet d'ecrire sur le fichier

            ' There are eight separate pixel grids, one per band. Each is sized for the whole
            ' page, so a band keeps its real image row numbers as the second index.
            Dim tableauimage As Integer(,)
            Dim tableauimage1 As Integer(,)
            Dim tableauimage2 As Integer(,)
            Dim tableauimage3 As Integer(,)
            Dim tableauimage4 As Integer(,)
            Dim tableauimage5 As Integer(,)
            Dim tableauimage6 As Integer(,)
            Dim tableauimage7 As Integer(,)
            ' ReDim (128, 64) gives indices 0-128 by 0-64, enough for x up to 127 and y up to 63.
            ' Only the eight rows of the current band are filled in each grid.
            ReDim tableauimage(128, 64)

            ' tableaufinal keeps the unpadded Hex text of each column for the serial send later
            ' on. It has 129 slots, but only 0-127 or 0-95 are filled.
            Dim tableaufinal(128) As String
            ' The second argument True opens the file in append mode. Because the file was deleted
            ' above, this yields a fresh file holding one line.
            transfert_fichier = New StreamWriter(fichier, True)
            ' Reads the plain page image (nomimage) loaded into PictureBox1, not the "+" image
            ' shown in ImagePrincipale. The CType cast relies on Image.FromFile returning a Bitmap
            ' for a .bmp file.
            bitmap = CType(PictureBox1.Image, Bitmap)

            Dim x As Integer
            Dim y As Integer
            Dim varp As String

            ' A width of 128 means 128 columns are packed, and any other width is handled as a
            ' 96-column page. Both branches read 64 rows, eight per band.
            If bitmap.Width = 128 Then
                ' Band 1 reads rows 0-7 of every column into tableauimage as 0/1 cells.
                For y = 0 To 7
                    For x = 0 To 127
                        colors = bitmap.GetPixel(x, y)
                        ' Joins the decimal R, G and B values as text. Each channel has at most
                        ' three digits, so "255255255" only comes from pure white (255, 255, 255);
                        ' every other colour, even near-white such as 254, 255, 255, counts as a
                        ' set pixel.
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage(x, y) = 0
                        ElseIf varp <> "255255255" Then

                            ' A non-white pixel in column 127 is still stored as 0, so on a
                            ' 128-wide page the last column always packs to 00.
                            If x = 127 Then
                                tableauimage(x, y) = 0
                            Else
                                tableauimage(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 0
                For x = 0 To 127
                    ' Packs the eight rows of column x into one byte, with the top row as bit 0
                    ' and the bottom row as bit 7. For example, rows 0 and 2 dark give 1 + 4 = 5,
                    ' only row 7 dark gives 128, and all eight dark give 255.
                    num = tableauimage(x, 0) + tableauimage(x, 1) * 2 + tableauimage(x, 2) * 4 + tableauimage(x, 3) * 8 + tableauimage(x, 4) * 16 + tableauimage(x, 5) * 32 + tableauimage(x, 6) * 64 + tableauimage(x, 7) * 128
                    ' Hex returns upper-case digits without leading zeros, so 5 becomes "5" and
                    ' 255 becomes "FF".
                    numhex = Hex(num)
                    tableaufinal(x) = numhex
                    ' Left-pads one-digit results so that every column takes exactly two
                    ' characters: 5 is written as "05" and 160 as "A0". With 128 columns the line
                    ' holds 256 hex characters.
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                ' Ends the band's line and closes the file, so its content is flushed before the
                ' next band reuses the writer variable.
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            Else
                ' For widths other than 128, only columns 0-95 are read, so the band gives 96
                ' bytes. GetPixel throws for coordinates outside the bitmap, so the image needs at
                ' least 96 columns and 64 rows.
                For y = 0 To 7
                    For x = 0 To 95
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage(x, y) = 0
                            Else
                                tableauimage(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 0
                ' Same packing over 96 columns, so the line written holds 192 hex characters
                ' instead of 256.
                For x = 0 To 95
                    num = tableauimage(x, 0) + tableauimage(x, 1) * 2 + tableauimage(x, 2) * 4 + tableauimage(x, 3) * 8 + tableauimage(x, 4) * 16 + tableauimage(x, 5) * 32 + tableauimage(x, 6) * 64 + tableauimage(x, 7) * 128
                    numhex = Hex(num)
                    tableaufinal(x) = numhex
                    If numhex.Length = 2 Then 'conversion en hexadecimal
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            End If

            ' Band 2 repeats the band-1 steps on rows 8-15, with its own grid, array and file
            ' (tableau2.bin). From here on, the array suffixes run one behind the band and file
            ' numbers.
            ReDim tableauimage1(128, 64)

            Dim tableaufinal1(128) As String
            transfert_fichier = New StreamWriter(fichier2, True)
            ' bitmap is taken from PictureBox1 again before each band. Nothing in between changes
            ' the image, so every band reads the same bitmap.
            bitmap = CType(PictureBox1.Image, Bitmap)
            If bitmap.Width = 128 Then
                ' The grid is indexed by the real row, so rows 8-15 fill tableauimage1(x, 8) to
                ' tableauimage1(x, 15).
                For y = 8 To 15
                    For x = 0 To 127
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage1(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage1(x, y) = 0
                            Else
                                tableauimage1(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 0
                For x = 0 To 127
                    ' Row 8 is bit 0 and row 15 is bit 7. A column dark only on rows 9 and 15
                    ' gives 2 + 128 = 130, written as "82".
                    num = tableauimage1(x, 8) + tableauimage1(x, 9) * 2 + tableauimage1(x, 10) * 4 + tableauimage1(x, 11) * 8 + tableauimage1(x, 12) * 16 + tableauimage1(x, 13) * 32 + tableauimage1(x, 14) * 64 + tableauimage1(x, 15) * 128
                    numhex = Hex(num)
                    tableaufinal1(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            Else
                For y = 8 To 15
                    For x = 0 To 95
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage1(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage1(x, y) = 0
                            Else
                                tableauimage1(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 0
                For x = 0 To 95
                    num = tableauimage1(x, 8) + tableauimage1(x, 9) * 2 + tableauimage1(x, 10) * 4 + tableauimage1(x, 11) * 8 + tableauimage1(x, 12) * 16 + tableauimage1(x, 13) * 32 + tableauimage1(x, 14) * 64 + tableauimage1(x, 15) * 128
                    numhex = Hex(num)
                    tableaufinal1(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            End If

            ' Band 3 reads rows 16-23 into tableauimage2 and tableaufinal2 and writes them to
            ' tableau3.bin.
            ReDim tableauimage2(128, 64)

            Dim tableaufinal2(128) As String
            transfert_fichier = New StreamWriter(fichier3, True)
            bitmap = CType(PictureBox1.Image, Bitmap)
            If bitmap.Width = 128 Then
                For y = 16 To 23
                    For x = 0 To 127
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage2(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage2(x, y) = 0
                            Else
                                tableauimage2(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 16
                For x = 0 To 127
                    ' Row 16 is bit 0 and row 23 is bit 7. For instance, rows 16-19 dark and rows
                    ' 20-23 white give 15, written as "0F".
                    num = tableauimage2(x, 16) + tableauimage2(x, 17) * 2 + tableauimage2(x, 18) * 4 + tableauimage2(x, 19) * 8 + tableauimage2(x, 20) * 16 + tableauimage2(x, 21) * 32 + tableauimage2(x, 22) * 64 + tableauimage2(x, 23) * 128
                    numhex = Hex(num)
                    tableaufinal2(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            Else
                For y = 16 To 23
                    For x = 0 To 95
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage2(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage2(x, y) = 0
                            Else
                                tableauimage2(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 16
                For x = 0 To 95
                    num = tableauimage2(x, 16) + tableauimage2(x, 17) * 2 + tableauimage2(x, 18) * 4 + tableauimage2(x, 19) * 8 + tableauimage2(x, 20) * 16 + tableauimage2(x, 21) * 32 + tableauimage2(x, 22) * 64 + tableauimage2(x, 23) * 128
                    numhex = Hex(num)
                    tableaufinal2(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            End If

            ' Band 4 reads rows 24-31 into tableauimage3 and tableaufinal3 and writes them to
            ' tableau4.bin.
            ReDim tableauimage3(128, 64)

            Dim tableaufinal3(128) As String
            transfert_fichier = New StreamWriter(fichier4, True)
            bitmap = CType(PictureBox1.Image, Bitmap)
            If bitmap.Width = 128 Then
                For y = 24 To 31
                    For x = 0 To 127
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage3(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage3(x, y) = 0
                            Else
                                tableauimage3(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 24
                For x = 0 To 127
                    ' Row 24 is bit 0 and row 31 is bit 7. A column dark on rows 24 and 31 only
                    ' gives 1 + 128 = 129, written as "81".
                    num = tableauimage3(x, 24) + tableauimage3(x, 25) * 2 + tableauimage3(x, 26) * 4 + tableauimage3(x, 27) * 8 + tableauimage3(x, 28) * 16 + tableauimage3(x, 29) * 32 + tableauimage3(x, 30) * 64 + tableauimage3(x, 31) * 128
                    numhex = Hex(num)
                    tableaufinal3(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            Else
                For y = 24 To 31
                    For x = 0 To 95
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage3(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage3(x, y) = 0
                            Else
                                tableauimage3(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 24
                For x = 0 To 95
                    num = tableauimage3(x, 24) + tableauimage3(x, 25) * 2 + tableauimage3(x, 26) * 4 + tableauimage3(x, 27) * 8 + tableauimage3(x, 28) * 16 + tableauimage3(x, 29) * 32 + tableauimage3(x, 30) * 64 + tableauimage3(x, 31) * 128
                    numhex = Hex(num)
                    tableaufinal3(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            End If

            ' Band 5 reads rows 32-39 into tableauimage4 and tableaufinal4 and writes them to
            ' tableau5.bin.
            ReDim tableauimage4(128, 64)

            Dim tableaufinal4(128) As String
            transfert_fichier = New StreamWriter(fichier5, True)
            bitmap = CType(PictureBox1.Image, Bitmap)
            If bitmap.Width = 128 Then
                For y = 32 To 39
                    For x = 0 To 127
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage4(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage4(x, y) = 0
                            Else
                                tableauimage4(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 32
                For x = 0 To 127
                    num = tableauimage4(x, 32) + tableauimage4(x, 33) * 2 + tableauimage4(x, 34) * 4 + tableauimage4(x, 35) * 8 + tableauimage4(x, 36) * 16 + tableauimage4(x, 37) * 32 + tableauimage4(x, 38) * 64 + tableauimage4(x, 39) * 128
                    numhex = Hex(num)
                    tableaufinal4(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            Else
                For y = 32 To 39
                    For x = 0 To 95
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage4(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage4(x, y) = 0
                            Else
                                tableauimage4(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 32
                For x = 0 To 95
                    num = tableauimage4(x, 32) + tableauimage4(x, 33) * 2 + tableauimage4(x, 34) * 4 + tableauimage4(x, 35) * 8 + tableauimage4(x, 36) * 16 + tableauimage4(x, 37) * 32 + tableauimage4(x, 38) * 64 + tableauimage4(x, 39) * 128
                    numhex = Hex(num)
                    tableaufinal4(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            End If

            ' Band 6 reads rows 40-47 into tableauimage5 and tableaufinal5 and writes them to
            ' tableau6.bin.
            ReDim tableauimage5(128, 64)

            Dim tableaufinal5(128) As String
            transfert_fichier = New StreamWriter(fichier6, True)
            bitmap = CType(PictureBox1.Image, Bitmap)
            If bitmap.Width = 128 Then
                For y = 40 To 47
                    For x = 0 To 127
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage5(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage5(x, y) = 0
                            Else
                                tableauimage5(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 40
                For x = 0 To 127
                    num = tableauimage5(x, 40) + tableauimage5(x, 41) * 2 + tableauimage5(x, 42) * 4 + tableauimage5(x, 43) * 8 + tableauimage5(x, 44) * 16 + tableauimage5(x, 45) * 32 + tableauimage5(x, 46) * 64 + tableauimage5(x, 47) * 128
                    numhex = Hex(num)
                    tableaufinal5(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            Else
                For y = 40 To 47
                    For x = 0 To 95
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage5(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage5(x, y) = 0
                            Else
                                tableauimage5(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 40
                For x = 0 To 95
                    num = tableauimage5(x, 40) + tableauimage5(x, 41) * 2 + tableauimage5(x, 42) * 4 + tableauimage5(x, 43) * 8 + tableauimage5(x, 44) * 16 + tableauimage5(x, 45) * 32 + tableauimage5(x, 46) * 64 + tableauimage5(x, 47) * 128
                    numhex = Hex(num)
                    tableaufinal5(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            End If

            ' Band 7 reads rows 48-55 into tableauimage6 and tableaufinal6 and writes them to
            ' tableau7.bin.
            ReDim tableauimage6(128, 64)

            Dim tableaufinal6(128) As String
            transfert_fichier = New StreamWriter(fichier7, True)
            bitmap = CType(PictureBox1.Image, Bitmap)
            If bitmap.Width = 128 Then
                For y = 48 To 55
                    For x = 0 To 127
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage6(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage6(x, y) = 0
                            Else
                                tableauimage6(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 48
                For x = 0 To 127
                    num = tableauimage6(x, 48) + tableauimage6(x, 49) * 2 + tableauimage6(x, 50) * 4 + tableauimage6(x, 51) * 8 + tableauimage6(x, 52) * 16 + tableauimage6(x, 53) * 32 + tableauimage6(x, 54) * 64 + tableauimage6(x, 55) * 128
                    numhex = Hex(num)
                    tableaufinal6(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            Else
                For y = 48 To 55
                    For x = 0 To 95
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage6(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Then
                                tableauimage6(x, y) = 0
                            Else
                                tableauimage6(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 48
                For x = 0 To 95
                    num = tableauimage6(x, 48) + tableauimage6(x, 49) * 2 + tableauimage6(x, 50) * 4 + tableauimage6(x, 51) * 8 + tableauimage6(x, 52) * 16 + tableauimage6(x, 53) * 32 + tableauimage6(x, 54) * 64 + tableauimage6(x, 55) * 128
                    numhex = Hex(num)
                    tableaufinal6(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            End If
            ' Band 8 reads rows 56-63 into tableauimage7 and tableaufinal7 and writes them to
            ' tableau8.bin. Unlike the other bands, it also clears the bottom row.
            ReDim tableauimage7(128, 64)

            Dim tableaufinal7(128) As String
            transfert_fichier = New StreamWriter(fichier8, True)
            bitmap = CType(PictureBox1.Image, Bitmap)
            If bitmap.Width = 128 Then
                For y = 56 To 63
                    For x = 0 To 127
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage7(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            ' Besides column 127, row 63 is forced to 0 in this band. Row 63 is
                            ' bit 7 of each byte, so band-8 values stay within 0-127: a fully dark
                            ' column packs to 127, written as "7F", not "FF".
                            If x = 127 Or y = 63 Then
                                tableauimage7(x, y) = 0
                            Else
                                tableauimage7(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 56
                For x = 0 To 127
                    ' Row 56 is bit 0 and row 63 is bit 7, but the cell for row 63 is always 0
                    ' here, so the *128 term adds nothing.
                    num = tableauimage7(x, 56) + tableauimage7(x, 57) * 2 + tableauimage7(x, 58) * 4 + tableauimage7(x, 59) * 8 + tableauimage7(x, 60) * 16 + tableauimage7(x, 61) * 32 + tableauimage7(x, 62) * 64 + tableauimage7(x, 63) * 128
                    numhex = Hex(num)
                    tableaufinal7(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            Else
                For y = 56 To 63
                    For x = 0 To 95
                        colors = bitmap.GetPixel(x, y)
                        varp = colors.R & colors.G & colors.B
                        If varp = "255255255" Then
                            tableauimage7(x, y) = 0
                        ElseIf varp <> "255255255" Then
                            If x = 127 Or y = 63 Then
                                tableauimage7(x, y) = 0
                            Else
                                tableauimage7(x, y) = 1
                            End If
                        End If
                    Next x
                Next y
                y = 56
                For x = 0 To 95
                    num = tableauimage7(x, 56) + tableauimage7(x, 57) * 2 + tableauimage7(x, 58) * 4 + tableauimage7(x, 59) * 8 + tableauimage7(x, 60) * 16 + tableauimage7(x, 61) * 32 + tableauimage7(x, 62) * 64 + tableauimage7(x, 63) * 128
                    numhex = Hex(num)
                    tableaufinal7(x) = numhex
                    If numhex.Length = 2 Then
                        transfert_fichier.Write(numhex)
                    Else
                        transfert_fichier.Write("0" & numhex)
                    End If
                Next x
                transfert_fichier.WriteLine()
                transfert_fichier.Close()
            End If
            ' Maps the port text to the number MSComm2 takes. Only COM1 to COM4 are recognised;
            ' for any other text, PortSelectionné is not assigned here and keeps the value it
            ' already had.
            If port.Text = "COM1" Then
                PortSelectionné = 1
            ElseIf port.Text = "COM2" Then
                PortSelectionné = 2
            ElseIf port.Text = "COM3" Then
                PortSelectionné = 3
            ElseIf port.Text = "COM4" Then
                PortSelectionné = 4
            End If

            ' msg_in to msg_in8, msg_in19, msg_in20, p and varA only collect the leftover input
            ' while the receive buffer is drained before closing. Their contents are not read
            ' afterwards.
            Dim msg_in As String
            Dim msg_in1 As String
            Dim msg_in2 As String
            Dim msg_in3 As String
            Dim msg_in4 As String
            Dim msg_in5 As String
            Dim msg_in6 As String
            Dim msg_in7 As String
            Dim msg_in8 As String
            Dim msg_in19 As String
            Dim msg_in20 As String
            Dim p As String
            Dim varA As String

            ' Sets the port number, 38400 baud, no parity, 8 data bits, 1 stop bit and an
            ' RThreshold of 1. Any exception here is swallowed, so a failure at this point is not
            ' reported and the next Try carries on.
            Try
                'Indique le port utilisé (ici sélectionné par défaut au départ)
                MSComm2.CommPort = PortSelectionné
                'Les réglages du port : vitesse, parité, data bits, stop bits
                MSComm2.Settings = "38400,N,8,1"
                'Nombre de caractères attendus avant l'évènement Oncomm
                MSComm2.RThreshold = 1
            Catch ex As Exception
            End Try

            ' Everything from opening the port to the disconnect runs in one Try. An exception
            ' anywhere in it, such as from opening the port, goes to the Catch at its end.
            Try
                'Ouverture du port
                MSComm2.PortOpen = True
                'On envoi la chaine d'initialisation du port demandée par le LCD
                MSComm2.Output = "connect"
                'On vide la chaine avant l'envoi
                Dim msg_in9 As String
                ' secondes and startTime are shared by every wait below. Each later wait resets
                ' both before it starts polling.
                Dim secondes As Integer = 0
                msg_in9 = ""
                Dim startTime As Date = Now()

                ' This is the polling wait used for every reply: read whatever MSComm2.Input
                ' holds, append it, and stop once a carriage return has arrived or more than 100
                ' seconds have passed. DoEvents lets the form keep handling events during the
                ' wait.
                Do
                    Application.DoEvents()
                    secondes = DateDiff(DateInterval.Second, startTime, Now)
                    msg_in9 = msg_in9 + MSComm2.Input
                Loop Until InStr(msg_in9, Chr(13)) Or (secondes > 100)
                ' A timeout is decided only by the elapsed seconds, so a carriage return that
                ' arrives after second 100 is still treated as a timeout.
                If secondes > 100 Then

                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    ' Empties the receive buffer before closing, so no stale bytes are left for a
                    ' later session. The collected text is thrown away.
                    Do While MSComm2.InBufferCount <> 0
                        msg_in = msg_in + MSComm2.Input

                    Loop
                    ' After closing, control jumps past the Catch to the shared drain and the
                    ' "Traitement terminé" message.
                    MSComm2.PortOpen = False
                    Attente(100)
                    Exit Try
                End If

                ' The reply must be exactly "connect" followed by a carriage return. Any extra or
                ' missing character sends control to the Else near the end of the Try, which asks
                ' the user to check the serial cable.
                If msg_in9 = "connect" & Chr(13) Then
                    'valeur renvoyée par le LCD quand l'initialisation du port s'est effectuée
                    'On prépare la chaîne à envoyer
                    If ascenseur.Value < 10 Then
                        ' Page header frame: "trame__", the page number padded to two digits, "w"
                        ' and "00". Page 7 sends "trame__07w00" and page 12 sends "trame__12w00".
                        MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & "00"
                    Else
                        MSComm2.Output = "trame__" & ascenseur.Value & "w" & "00"
                    End If

                    ' Waits for the echo of the page header, with the same polling rule as for
                    ' "connect".
                    Dim msg_in01 As String
                    msg_in01 = ""
                    secondes = 0
                    startTime = Now()

                    Do
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, startTime, Now)
                        msg_in01 = msg_in01 + MSComm2.Input
                    Loop Until InStr(msg_in01, Chr(13)) Or secondes > 100
                    ' This timeout, the later ones and each wrong echo close the port and leave the
                    ' Try, as the first timeout does.
                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in1 = msg_in1 + MSComm2.Input

                        Loop
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try

                    End If
                    ' Accepts the echo with the page number unpadded or padded: for page 7, either
                    ' "trame__7w00" or "trame__07w00", followed by a carriage return. For pages 10
                    ' and above, the unpadded form is the one that equals the header sent.
                    If msg_in01 = "trame__" & ascenseur.Value & "w" & "00" & Chr(13) Or msg_in01 = "trame__" & "0" & ascenseur.Value & "w" & "00" & Chr(13) Then


                        'valeur renvoyé par le LCD quand la trame est correctement reçue 
                        Attente(100)

                        ' Band headers put the band number and "0" after "w", so band 1 gives
                        ' "w10", and page 7 sends "trame__07w10". The & operator turns the integer
                        ' 1 into text.
                        If ascenseur.Value < 10 Then
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 1 & "0"
                        Else

                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 1 & "0"

                        End If
                        ' The data frame uses the same width as the packing step, 128 or 96
                        ' two-digit hex values, each sent with its own Output write.
                        If bitmap.Width = 128 Then
                            For x = 0 To 127
                                ' tableaufinal keeps the unpadded Hex text, so the padding is
                                ' applied again here. The characters sent therefore match the line
                                ' written to tableau1.bin.
                                If tableaufinal(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal(x)
                                End If
                            Next x
                            ' CR LF ends the data frame, and the echo for this band is awaited
                            ' next.
                            MSComm2.Output = vbCrLf
                        Else
                            For x = 0 To 95
                                If tableaufinal(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        End If
                        'on envoi la trame contenant les données binaires
                        'on traite les données
                    Else
                        ' A wrong header echo reports a communication problem before any band data
                        ' has been sent.
                        MsgBox("problème de communication")
                        'présence d'un problème lors de la communication. Exemple : pas de LCD branché
                        'etc...)
                        Do While MSComm2.InBufferCount <> 0
                            msg_in2 = msg_in2 + MSComm2.Input
                        Loop
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'minuterie pour laisser le temps au LCD de sauvegarder ss données

                    End If
                    'on recovey les données


                    'début de l'analyse de la réponse du LCD lors de l'envoi des données
                    Dim msg_in10 As String
                    ' Waits for the band-1 echo, which is expected to be the band header with
                    ' "10", for instance "trame__07w10" followed by a carriage return.
                    msg_in10 = ""
                    secondes = 0
                    startTime = Now()

                    Do
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, startTime, Now)
                        msg_in10 = msg_in10 + MSComm2.Input
                    Loop Until InStr(msg_in10, Chr(13)) Or secondes > 100
                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in3 = msg_in3 + MSComm2.Input
                        Loop
                        'vide le buffer
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'libère le "timer"

                    End If
                    'Test de retour du LCD
                    'Si le LCD nous renvoie cette chaine c'est que l'initialisation et l'envoi des données s'est bien déroulée

                    'La suite du transfert se fait ici
                    'Sur le LCD l'opérateur doit pouvoir choisir le tableau à envoyer ici le tableau 1

                    If msg_in10 = "trame__" & ascenseur.Value & "w" & "10" & Chr(13) _
                        Or msg_in10 = "trame__" & "0" & ascenseur.Value & "w" & "10" & Chr(13) Then


                        ' Band 2 goes out only after the band-1 echo matched. Each later band
                        ' follows the same pattern: the echo of band n-1 must match, then header
                        ' "w" & n & "0" is sent, followed by the data of the tableaufinal array
                        ' whose suffix is n-1.
                        Attente(100)
                        'Prépare la trame pour le tableau 2

                        If ascenseur.Value < 10 Then
                            ' For page 7 this header is "trame__07w20".
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 2 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 2 & "0"
                        End If
                        ' Band 2 data: 128 or 96 padded hex pairs from tableaufinal1, then CR LF.
                        If bitmap.Width = 128 Then
                            For x = 0 To 127
                                If tableaufinal1(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal1(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal1(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        Else
                            For x = 0 To 95
                                If tableaufinal1(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal1(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal1(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        End If
                        'Envoie des données du tableau 2
                        'traitement des reponses du LCD lors de la 2eme étape portant sur l'envoi des données du tableau 2
                    Else
                        ' The band-1 echo did not match, so none of the remaining seven bands is
                        ' sent.
                        MsgBox("problème de communication")
                        'Anomalie lors emission


                        Do While MSComm2.InBufferCount <> 0

                            msg_in4 = msg_in4 + MSComm2.Input

                        Loop
                        'Vidage du buffer valeur en cours

                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'Libère le "timer"

                    End If


                    'Suite du traitement suivant le retour du LCD apres teste sur la l'envoi des données

                    Dim msg_in11 As String
                    ' Waits for the band-2 echo, which must end in "w20" plus a carriage return.
                    msg_in11 = ""
                    secondes = 0
                    startTime = Now()

                    Do
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, startTime, Now)
                        msg_in11 = msg_in11 + MSComm2.Input
                    Loop Until InStr(msg_in11, Chr(13)) Or secondes > 100
                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in5 = msg_in5 + MSComm2.Input
                        Loop
                        'vide le buffer
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'libère le "timer"

                    End If
                    'Test de retour du LCD
                    'Si le LCD nous renvoie cette chaine c'est que l'initialisation et l'envoi des données s'est bien déroulée

                    'La suite du transfert se fait ici
                    'Sur le LCD l'opérateur doit pouvoir choisir le tableau à envoyer ici le tableau 1

                    If msg_in11 = "trame__" & ascenseur.Value & "w" & "20" & Chr(13) _
                        Or msg_in11 = "trame__" & "0" & ascenseur.Value & "w" & "20" & Chr(13) Then


                        ' The band-2 echo matched, so band 3 is sent with header "w30" and the
                        ' bytes of tableaufinal2.
                        Attente(100)
                        'Prépare la trame pour le tableau 3

                        If ascenseur.Value < 10 Then
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 3 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 3 & "0"
                        End If
                        If bitmap.Width = 128 Then
                            For x = 0 To 127
                                If tableaufinal2(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal2(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal2(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        Else
                            For x = 0 To 95
                                If tableaufinal2(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal2(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal2(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        End If
                    Else
                        ' Band-2 echo mismatch: the transfer stops here with bands 1 and 2 already
                        ' sent.
                        MsgBox("problème de communication")
                        'Anomalie lors emission

                        Do While MSComm2.InBufferCount <> 0

                            msg_in6 = msg_in6 + MSComm2.Input

                        Loop
                        'Vidage du buffer valeur en cours

                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'Libère le "timer"

                    End If
                    'Suite du traitement suivant le retour du LCD apres teste sur la l'envoi des données

                    Dim msg_in12 As String
                    ' Waits for the band-3 echo, which must end in "w30" plus a carriage return.
                    msg_in12 = ""
                    secondes = 0
                    startTime = Now()

                    Do
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, startTime, Now)
                        msg_in12 = msg_in12 + MSComm2.Input
                    Loop Until InStr(msg_in12, Chr(13)) Or secondes > 100
                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in7 = msg_in7 + MSComm2.Input
                        Loop
                        'vide le buffer
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'libère le "timer"

                    End If
                    'Test de retour du LCD
                    'Si le LCD nous renvoie cette chaine c'est que l'initialisation et l'envoi des données s'est bien déroulée

                    'La suite du transfert se fait ici
                    'Sur le LCD l'opérateur doit pouvoir choisir le tableau à envoyer ici le tableau 1

                    If msg_in12 = "trame__" & ascenseur.Value & "w" & "30" & Chr(13) _
                          Or msg_in12 = "trame__" & "0" & ascenseur.Value & "w" & "30" & Chr(13) Then


                        ' The band-3 echo matched, so band 4 is sent with header "w40" and the
                        ' bytes of tableaufinal3.
                        Attente(100)
                        'Prépare la trame pour le tableau 4

                        If ascenseur.Value < 10 Then
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 4 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 4 & "0"
                        End If
                        If bitmap.Width = 128 Then
                            For x = 0 To 127
                                If tableaufinal3(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal3(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal3(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        Else
                            For x = 0 To 95
                                If tableaufinal3(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal3(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal3(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        End If
                    Else
                        ' Band-3 echo mismatch: bands 1 to 3 have been sent and the rest are
                        ' dropped.
                        MsgBox("problème de communication")
                        'Anomalie lors emission

                        Do While MSComm2.InBufferCount <> 0

                            msg_in8 = msg_in8 + MSComm2.Input

                        Loop
                        'Vidage du buffer valeur en cours

                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'Libère le "timer"

                    End If
                    'Suite du traitement suivant le retour du LCD apres teste sur la l'envoi des données

                    Dim msg_in13 As String
                    ' Waits for the band-4 echo, which must end in "w40" plus a carriage return.
                    msg_in13 = ""
                    secondes = 0
                    startTime = Now()

                    Do
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, startTime, Now)
                        msg_in13 = msg_in13 + MSComm2.Input
                    Loop Until InStr(msg_in13, Chr(13)) Or secondes > 100
                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in9 = msg_in9 + MSComm2.Input
                        Loop
                        'vide le buffer
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'libère le "timer"

                    End If
                    'Test de retour du LCD
                    'Si le LCD nous renvoie cette chaine c'est que l'initialisation et l'envoi des données s'est bien déroulée

                    'La suite du transfert se fait ici
                    'Sur le LCD l'opérateur doit pouvoir choisir le tableau à envoyer ici le tableau 1

                    If msg_in13 = "trame__" & ascenseur.Value & "w" & "40" & Chr(13) _
                          Or msg_in13 = "trame__" & "0" & ascenseur.Value & "w" & "40" & Chr(13) Then


                        ' The band-4 echo matched, so band 5 is sent with header "w50" and the
                        ' bytes of tableaufinal4.
                        Attente(100)
                        'Prépare la trame pour le tableau 5

                        If ascenseur.Value < 10 Then
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 5 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 5 & "0"
                        End If
                        If bitmap.Width = 128 Then
                            For x = 0 To 127
                                If tableaufinal4(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal4(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal4(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        Else
                            For x = 0 To 95
                                If tableaufinal4(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal4(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal4(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        End If
                    Else
                        ' Band-4 echo mismatch: bands 1 to 4 have been sent and the rest are
                        ' dropped.
                        MsgBox("problème de communication")
                        'Anomalie lors emission

                        Do While MSComm2.InBufferCount <> 0

                            msg_in10 = msg_in10 + MSComm2.Input

                        Loop
                        'Vidage du buffer valeur en cours

                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'Libère le "timer"

                    End If
                    'Suite du traitement suivant le retour du LCD apres teste sur la l'envoi des données

                    Dim msg_in14 As String
                    ' Waits for the band-5 echo, which must end in "w50" plus a carriage return.
                    msg_in14 = ""
                    secondes = 0
                    startTime = Now()

                    Do
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, startTime, Now)
                        msg_in14 = msg_in14 + MSComm2.Input
                    Loop Until InStr(msg_in14, Chr(13)) Or secondes > 100
                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in11 = msg_in11 + MSComm2.Input
                        Loop
                        'vide le buffer
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'libère le "timer"

                    End If
                    'Test de retour du LCD
                    'Si le LCD nous renvoie cette chaine c'est que l'initialisation et l'envoi des données s'est bien déroulée

                    'La suite du transfert se fait ici
                    'Sur le LCD l'opérateur doit pouvoir choisir le tableau à envoyer ici le tableau 1

                    If msg_in14 = "trame__" & ascenseur.Value & "w" & "50" & Chr(13) _
                        Or msg_in14 = "trame__" & "0" & ascenseur.Value & "w" & "50" & Chr(13) Then


                        ' The band-5 echo matched, so band 6 is sent with header "w60" and the
                        ' bytes of tableaufinal5.
                        Attente(100)
                        'Prépare la trame pour le tableau 6

                        If ascenseur.Value < 10 Then
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 6 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 6 & "0"
                        End If
                        If bitmap.Width = 128 Then
                            For x = 0 To 127
                                If tableaufinal5(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal5(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal5(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        Else
                            For x = 0 To 95
                                If tableaufinal5(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal5(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal5(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        End If
                    Else
                        ' Band-5 echo mismatch: bands 1 to 5 have been sent and the rest are
                        ' dropped.
                        MsgBox("problème de communication")
                        'Anomalie lors emission

                        Do While MSComm2.InBufferCount <> 0

                            msg_in12 = msg_in12 + MSComm2.Input

                        Loop
                        'Vidage du buffer valeur en cours

                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'Libère le "timer"

                    End If
                    'Suite du traitement suivant le retour du LCD apres teste sur la l'envoi des données

                    Dim msg_in15 As String
                    ' Waits for the band-6 echo, which must end in "w60" plus a carriage return.
                    msg_in15 = ""
                    secondes = 0
                    startTime = Now()

                    Do
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, startTime, Now)
                        msg_in15 = msg_in15 + MSComm2.Input
                    Loop Until InStr(msg_in15, Chr(13)) Or secondes > 100
                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in13 = msg_in13 + MSComm2.Input
                        Loop
                        'vide le buffer
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'libère le "timer"

                    End If
                    'Test de retour du LCD
                    'Si le LCD nous renvoie cette chaine c'est que l'initialisation et l'envoi des données s'est bien déroulée

                    'La suite du transfert se fait ici
                    'Sur le LCD l'opérateur doit pouvoir choisir le tableau à envoyer ici le tableau 1

                    If msg_in15 = "trame__" & ascenseur.Value & "w" & "60" & Chr(13) _
                       Or msg_in15 = "trame__" & "0" & ascenseur.Value & "w" & "60" & Chr(13) Then


                        ' The band-6 echo matched, so band 7 is sent with header "w70" and the
                        ' bytes of tableaufinal6.
                        Attente(100)
                        'Prépare la trame pour le tableau 7

                        If ascenseur.Value < 10 Then
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 7 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 7 & "0"
                        End If
                        If bitmap.Width = 128 Then
                            For x = 0 To 127
                                If tableaufinal6(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal6(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal6(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        Else
                            For x = 0 To 95
                                If tableaufinal6(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal6(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal6(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        End If
                    Else
                        ' Band-6 echo mismatch: bands 1 to 6 have been sent and band 7 and band 8
                        ' are dropped.
                        MsgBox("problème de communication")
                        'Anomalie lors emission

                        Do While MSComm2.InBufferCount <> 0

                            msg_in14 = msg_in14 + MSComm2.Input

                        Loop
                        'Vidage du buffer valeur en cours

                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'Libère le "timer"

                    End If
                    'Suite du traitement suivant le retour du LCD apres teste sur la l'envoi des données
                    Dim msg_in16 As String
                    ' Waits for the band-7 echo, which must end in "w70" plus a carriage return.
                    msg_in16 = ""
                    secondes = 0
                    startTime = Now()

                    Do
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, startTime, Now)
                        msg_in16 = msg_in16 + MSComm2.Input
                    Loop Until InStr(msg_in16, Chr(13)) Or secondes > 100
                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in15 = msg_in15 + MSComm2.Input
                        Loop
                        'vide le buffer
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'libère le "timer"

                    End If
                    'Test de retour du LCD
                    'Si le LCD nous renvoie cette chaine c'est que l'initialisation et l'envoi des données s'est bien déroulée

                    'La suite du transfert se fait ici
                    'Sur le LCD l'opérateur doit pouvoir choisir le tableau à envoyer ici le tableau 1

                    If msg_in16 = "trame__" & ascenseur.Value & "w" & "70" & Chr(13) _
                        Or msg_in16 = "trame__" & "0" & ascenseur.Value & "w" & "70" & Chr(13) Then


                        ' The band-7 echo matched, so the last band is sent with header "w80" and
                        ' the bytes of tableaufinal7. Because row 63 was cleared, none of those
                        ' bytes exceeds 7F.
                        Attente(100)
                        'Prépare la trame pour le tableau 8

                        If ascenseur.Value < 10 Then
                            MSComm2.Output = "trame__" & "0" & ascenseur.Value & "w" & 8 & "0"
                        Else
                            MSComm2.Output = "trame__" & ascenseur.Value & "w" & 8 & "0"
                        End If
                        If bitmap.Width = 128 Then
                            For x = 0 To 127
                                If tableaufinal7(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal7(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal7(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        Else
                            For x = 0 To 95
                                If tableaufinal7(x).Length = 2 Then
                                    MSComm2.Output = tableaufinal7(x)
                                Else
                                    MSComm2.Output = "0" & tableaufinal7(x)
                                End If
                            Next x
                            MSComm2.Output = vbCrLf
                        End If
                    Else
                        ' Band-7 echo mismatch: the last band is not sent.
                        MsgBox("problème de communication")
                        'Anomalie lors emission

                        Do While MSComm2.InBufferCount <> 0

                            msg_in16 = msg_in16 + MSComm2.Input

                        Loop
                        'Vidage du buffer valeur en cours

                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try
                        'Libère le "timer"

                    End If

                    ' Waits for the band-8 echo. A timeout here closes the port before the preview
                    ' message is reached.
                    Dim msg_in17 As String
                    msg_in17 = ""
                    secondes = 0
                    startTime = Now()

                    Do
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, startTime, Now)
                        msg_in17 = msg_in17 + MSComm2.Input
                    Loop Until InStr(msg_in17, Chr(13)) Or secondes > 100
                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in16 = msg_in16 + MSComm2.Input
                        Loop
                        MSComm2.PortOpen = False
                        Attente(100)
                        Exit Try

                    End If

                    ' This message is shown once the band 8 echo has come, whether or not it
                    ' matched. MsgBox is modal, so "disconn" is not sent until the user closes it.
                    MsgBox("Previsualisation sur l'Afficheur")
                    ' Only a matching band-8 echo leads to the disconnect. A mismatch reports a
                    ' communication problem and closes the port without sending "disconn".
                    If msg_in17 = "trame__" & ascenseur.Value & "w" & "80" & Chr(13) _
                        Or msg_in17 = "trame__" & "0" & ascenseur.Value & "w" & "80" & Chr(13) Then

                        Attente(100)
                        ' Ends the session. The reply expected is "disconn" followed by a carriage
                        ' return.
                        MSComm2.Output = "disconn"
                        'Attente du Retour attendu d'une trame de deconnection connect (C,o,n,n,e,c,t et cariage return

                        Dim msg_in18 As String
                        msg_in18 = ""
                        secondes = 0
                        startTime = Now()

                        Do
                            Application.DoEvents()
                            secondes = DateDiff(DateInterval.Second, startTime, Now)
                            msg_in18 = msg_in18 + MSComm2.Input
                        Loop Until InStr(msg_in18, Chr(13)) Or secondes > 100
                        If secondes > 100 Then
                            MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                            Do While MSComm2.InBufferCount <> 0
                                msg_in17 = msg_in17 + MSComm2.Input
                            Loop
                            'vide le buffer
                            MSComm2.PortOpen = False
                            Attente(100)
                            Exit Try
                            'libère le "timer"
                        End If
                        ' An exact match drains and closes the port with no further message before
                        ' the final one.
                        If msg_in18 = "disconn" & Chr(13) Then

                            Do While MSComm2.InBufferCount <> 0
                                msg_in20 = msg_in20 + MSComm2.Input
                            Loop

                            MSComm2.PortOpen = False
                            Attente(100)
                        Else
                            'Minuterie pour attendre que le LCD nous renvoi les données 
                            Do While MSComm2.InBufferCount <> 0
                                ' Any other reply to "disconn" is drained into p, and the port is
                                ' closed before a disconnection problem is reported. All eight
                                ' bands were already sent at this point.
                                p = p + MSComm2.Input
                            Loop
                            'Vidage de la pile de donnée 
                            MSComm2.PortOpen = False
                            Attente(100)
                            'Libère la minuterie
                            MsgBox("Problème de déconnexion")
                        End If


                    Else
                        ' The band-8 echo did not match after all eight bands were sent, so no
                        ' "disconn" is sent.
                        MsgBox("problème de communication")
                        Do While MSComm2.InBufferCount <> 0
                            msg_in16 = msg_in16 + MSComm2.Input
                        Loop
                        MSComm2.PortOpen = False
                        Attente(100)
                    End If
                Else
                    ' Reached when the reply to "connect" was not exactly "connect" plus a
                    ' carriage return. Nothing beyond "connect" has been sent at this point.
                    Do While MSComm2.InBufferCount <> 0
                        msg_in19 = msg_in19 + MSComm2.Input
                    Loop
                    'Vidage de la pile de donnée 
                    MSComm2.PortOpen = False
                    Attente(100)
                    'Libère la minuterie
                    MsgBox("Vérifier que le câble série soit bien branché")
                End If

            Catch ex As Exception
                ' Exceptions from the port work land here. The pending input is drained into varA
                ' and the user is asked to check that the selected port is available.
                Do While MSComm2.InBufferCount <> 0
                    varA = varA + MSComm2.Input
                Loop
                MsgBox("Veuillez vérifier que le port sélectionné est disponible")

            End Try
            ' Runs after every outcome of the Try, including success, so any input still pending
            ' is discarded before the final message.
            While MSComm2.InBufferCount <> 0
                p = p + MSComm2.Input
            End While
            Attente(100)
            ' Shown whenever both page files existed, whether the transfer completed or stopped
            ' early. It marks the end of processing, not success.
            MsgBox("Traitement terminé")
        Else
            ' Both page files are not present: nothing is packed, the table files are neither
            ' deleted nor rewritten, the port is not opened, and only pending input is drained.
            Dim msg_vide As String
            While MSComm2.InBufferCount <> 0
                msg_vide = msg_vide + MSComm2.Input
            End While

            MsgBox("Pas d'image à transférer")

        End If
        ' Restores the controls disabled at the start. It also enables MenuItem9, MenuItem10,
        ' MenuItem4, MenuItem5 and MenuItem11, which the start of the handler did not touch.
        downloadbuton.Enabled = True
        downloadbutontot.Enabled = True
        uploadbuton.Enabled = True
        importimage.Enabled = True
        openbuton.Enabled = True
        newbuton.Enabled = True
        editbuton.Enabled = True
        exitbuton.Enabled = True
        settingsbuton.Enabled = True
        policebutton.Enabled = True
        MenuItem1.Enabled = True
        MenuItem8.Enabled = True
        MenuItem13.Enabled = True
        MenuItem9.Enabled = True
        MenuItem10.Enabled = True
        MenuItem4.Enabled = True
        MenuItem5.Enabled = True
        MenuItem11.Enabled = True
        echange.Enabled = True
        ascenseur.Enabled = True
        ascensup.Enabled = True
        ascensdown.Enabled = True


    End Sub
#End Region


#End Region

End Class
