' Sends each stored display image in turn to an LCD display on a serial port when the send-all
' button is clicked. For each image number it does not skip, the handler reads the image's type
' from the folder's SolriRen.ini and loads the matching bitmap into PictureBox1. It then cuts the
' bitmap into eight horizontal bands of eight rows and packs every column of a band into one byte.
' Each byte goes out as two hex characters, both to a per-band .bin file and to an in-memory
' array. The bytes are then sent through MSComm2 in a lock-step exchange (connect, an empty header
' frame w00, eight band frames w10 to w80, then disconn), and every step waits for the display to
' echo the command followed by a carriage return. Buttons and menus stay disabled for the whole
' run and are enabled again at the end, or in the serial Catch when the exchange throws.
Imports System.IO

Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the whole transfer on the UI thread. The reply waits below call DoEvents, so clicks and
    ''' repaints are still processed during the transfer. That is why the controls are switched off
    ''' first: a second transfer, an import or an edit cannot then start while a frame exchange is
    ''' half done.
    ''' </summary>
    Private Sub downloadbutontot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles downloadbutontot.Click
        ' Every command button, the three menu items and the scroll controls are disabled here.
        ' They are enabled again in two places: the block after the outer Try, and the serial
        ' Catch, which leaves with Exit Sub and so never reaches that shared block.
        downloadbuton.Enabled = False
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
        MenuItem1.Enabled = False
        MenuItem8.Enabled = False
        MenuItem13.Enabled = False
        echange.Enabled = False
        ascenseur.Enabled = False
        ascensup.Enabled = False
        ascensdown.Enabled = False
        ' The drawing tools are hidden rather than disabled. Both restore blocks in this handler
        ' set only Enabled flags, so these tools are still hidden when the transfer has finished.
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


        '************************************************
        'creation du bout de code qui traite le transfert de toutes les images

        Try


            ' définition du port de communication
            If port.Text = "COM1" Then
                ' Turns the port combo text into the MSComm port number. Only the exact strings
                ' COM1 to COM4 are recognised: COM3 fails the first two tests and gives 3. Any
                ' other text leaves PortSelectionné at whatever value it already held.
                PortSelectionné = 1
            Else
                If port.Text = "COM2" Then
                    PortSelectionné = 2
                Else
                    If port.Text = "COM3" Then
                        PortSelectionné = 3
                    Else
                        If port.Text = "COM4" Then
                            PortSelectionné = 4
                        End If
                    End If
                End If
            End If

            ' The port is configured for 38400 baud, no parity, 8 data bits and 1 stop bit. The
            ' empty Catch swallows any error raised while setting these properties, so a bad port
            ' number first shows up when the port is actually opened for an image.
            Try
                MSComm2.CommPort = PortSelectionné
                MSComm2.Settings = "38400,N,8,1"
                MSComm2.RThreshold = 1
            Catch ex As Exception

            End Try



            ' Image numbers 1 to 77 are walked in order. Each number gets its own connect, frames
            ' and disconnect. A wrong echo abandons only the current number and moves on to the
            ' next one, while a reply timeout leaves the loop and abandons every number still to
            ' come.
            For i = 1 To 77
                ' The counter is pushed past reserved numbers. The tests run in ascending order,
                ' so several skips chain within one pass: 42 becomes 43 and then 44, 49 becomes
                ' 51, 52 becomes 56, and 65 becomes 70. The numbers never processed are therefore
                ' 20, 42, 43, 49, 50, 52 to 55 and 65 to 69. After a jump, Next continues counting
                ' from the new value.
                If i = 20 Then i = i + 1
                If i = 42 Then i = i + 1
                If i = 43 Then i = i + 1
                If i = 49 Then i = i + 1
                If i = 50 Then i = i + 1
                If i = 52 Then i = i + 1
                If i = 53 Then i = i + 1
                If i = 54 Then i = i + 1
                If i = 55 Then i = i + 1
                If i = 65 Then i = i + 1
                If i = 66 Then i = i + 1
                If i = 67 Then i = i + 1
                If i = 68 Then i = i + 1
                If i = 69 Then i = i + 1

                Dim ImageType As String
                ' Reads key ImageType in section ImageN of SolriRen.ini, in the folder shown in
                ' chemindossier. Str puts a leading space before positive numbers, and Trim
                ' removes it, so i = 7 reads section Image7 rather than Image 7. When the entry is
                ' missing, the default T is returned.
                RVProc.Get_Private_Profile_String("Image" + Trim(Str(i)), "ImageType", "T", ImageType, chemindossier.Text$ + "\SolriRen.ini")

                Dim MonFichier As String

                ' Type B selects the plain numbered bitmap, for example 7.bmp. Every other value,
                ' including the default T, selects the Texte-prefixed bitmap, for example
                ' Texte7.bmp. Trim lets a value stored with surrounding blanks still count as B.
                If Trim(ImageType) = "B" Then
                    MonFichier$ = chemindossier.Text & "\" & i & ".bmp"
                Else
                    MonFichier$ = chemindossier.Text & "\Texte" & i & ".bmp"
                End If

                'générer un fichier binaire en sortie
                Dim Ligne As String

                ' buffer holds the joined colour text of the current pixel and is reused by all
                ' eight bands. Variable holds one packed column byte, always between 0 and 255
                ' because it is a sum of eight bits.
                Dim buffer As String

                Dim Variable As Integer
                Dim RepProgrammes As String
                ' When the chosen bitmap does not exist, the number is skipped without any
                ' message. No .bin file is rewritten and nothing is sent to the display for that
                ' image.
                If File.Exists(MonFichier$) = True Then
                    ' Every band below reads its pixels from PictureBox1's image. The picture on
                    ' screen and the bytes written and sent therefore come from the same file.
                    Me.PictureBox1.Image = Image.FromFile(MonFichier$)
                    Dim systemroot As String = "Program Files"
                    Dim systemroot2 As String = "Program Files"

                    ' definir la version 1 ou la version 2 de windows

                    Dim OSVersion As String = Environment.OSVersion.ToString()

                    If Microsoft.VisualBasic.Left(OSVersion, 24) = "Microsoft Windows NT 5.1" Then
                        RepProgrammes = systemroot
                    Else
                        RepProgrammes = systemroot2
                    End If
                    ' Eight work files are built, one per band, under the program folder on drive
                    ' C. tableau1.bin receives rows 0 to 7 of the image and tableau8.bin receives
                    ' rows 56 to 63; each file is rewritten for every image that is processed.
                    Dim file1 As String = "C:\" & RepProgrammes & "\MELBENOR\SolriRen\tableau1.bin" 'création du binaire de sortie
                    Dim file2 As String = "C:\" & RepProgrammes & "\MELBENOR\SolriRen\tableau2.bin"
                    Dim file3 As String = "C:\" & RepProgrammes & "\MELBENOR\SolriRen\tableau3.bin"
                    Dim file4 As String = "C:\" & RepProgrammes & "\MELBENOR\SolriRen\tableau4.bin"
                    Dim file5 As String = "C:\" & RepProgrammes & "\MELBENOR\SolriRen\tableau5.bin"
                    Dim file6 As String = "C:\" & RepProgrammes & "\MELBENOR\SolriRen\tableau6.bin"
                    Dim file7 As String = "C:\" & RepProgrammes & "\MELBENOR\SolriRen\tableau7.bin"
                    Dim file8 As String = "C:\" & RepProgrammes & "\MELBENOR\SolriRen\tableau8.bin"
                    ' Each file is deleted before its writer is opened in append mode, so it ends
                    ' up holding only the current image's band. File.Delete raises no error when
                    ' the file is absent, which covers the first run. A missing folder does raise
                    ' an error, which the outer Catch reports.
                    File.Delete(file1)
                    File.Delete(file2)
                    File.Delete(file3)
                    File.Delete(file4)
                    File.Delete(file5)
                    File.Delete(file6)
                    File.Delete(file7)
                    File.Delete(file8)

                    ' VB array bounds are inclusive, so tableau is 129 by 65: enough for columns 0
                    ' to 127 and rows 0 to 63. Pixels are stored at their absolute row number.
                    ' tableau1 keeps the unpadded hex text of each column byte of band 1, which is
                    ' used later for frame w10.
                    Dim tableau(128, 64) As Integer
                    Dim tableau1(128) As String


                    ' Appending to a file that was just deleted creates it anew. Both width
                    ' branches write exactly one line and then close this writer.
                    Dim monflux As New StreamWriter(file1, True)
                    ' data is also tested later, when every frame is sent, to choose between 128
                    ' and 96 hex pairs. A single width therefore governs all eight bands both on
                    ' disk and on the wire.
                    Dim data As Bitmap = Me.PictureBox1.Image
                    ' Only a width of exactly 128 gives full-width output; any other width is
                    ' handled as 96 columns. An image narrower than 96 pixels or shorter than 64
                    ' rows makes GetPixel throw. The outer Catch handles that error, which ends
                    ' the whole run with the port message.
                    Dim yimage1, ximage1 As Integer

                    ' creation du tableau1
                    If data.Width = 128 Then
                        For yimage1 = 0 To 7
                            For ximage1 = 0 To 127
                                ' A pixel counts as lit (1) unless it is pure white. The three
                                ' channels are joined as decimal text, and only 255, 255 and 255
                                ' yield 255255255. Any tint is therefore a 1: for example 254,
                                ' 255, 255 gives 254255255.
                                Dim Pixel As Color = data.GetPixel(ximage1, yimage1)

                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau(ximage1, yimage1) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau(ximage1, yimage1) = 1

                                    End If
                                End If

                            Next
                        Next
                        ' Column packing: row yimage1 + k supplies bit k, so the top row of the
                        ' band is the least significant bit. Example: a column whose rows 0, 1 and
                        ' 7 are dark gives 1 + 2 + 128 = 131, which is Hex 83.
                        yimage1 = 0
                        For ximage1 = 0 To 127
                            Variable = tableau(ximage1, yimage1) + tableau(ximage1, yimage1 + 1) * 2 + tableau(ximage1, yimage1 + 2) * 4 + tableau(ximage1, yimage1 + 3) * 8 + tableau(ximage1, yimage1 + 4) * 16 + tableau(ximage1, yimage1 + 5) * 32 + tableau(ximage1, yimage1 + 6) * 64 + tableau(ximage1, yimage1 + 7) * 128
                            ' Hex drops leading zeros, so values below 16 come out as a single
                            ' digit. The copy kept in tableau1 stays unpadded; the sending code
                            ' adds the zero again.
                            tableau1(ximage1) = Hex(Variable)
                            Ligne = Hex(Variable)
                            ' Every byte is written as exactly two characters: 5 becomes 05, 0
                            ' becomes 00 and 200 stays C8. With 128 columns the line is 256
                            ' characters long.
                            If Ligne.Length = 2 Then
                                monflux.Write(Ligne)
                            Else
                                monflux.Write("0" & Ligne)
                            End If

                        Next
                        ' One line is written per band file. Closing the writer flushes the line
                        ' to disk before the next band opens its own file.
                        monflux.WriteLine()

                        monflux.Close()
                    Else
                        ' cas des caractères plus étroits de format 96 pixels
                        For yimage1 = 0 To 7
                            ' Narrow format: only columns 0 to 95 are read, so any pixel beyond
                            ' column 95 is ignored. The band line in the file is then 192
                            ' characters long.
                            For ximage1 = 0 To 95
                                Dim Pixel As Color = data.GetPixel(ximage1, yimage1)

                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau(ximage1, yimage1) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau(ximage1, yimage1) = 1

                                    End If
                                End If

                            Next
                        Next
                        ' The bit order is the same, with row 0 as the low bit. Example: a column
                        ' with only row 4 dark gives 16, Hex 10, which is already two digits and
                        ' is written unchanged.
                        yimage1 = 0
                        For ximage1 = 0 To 95
                            Variable = tableau(ximage1, yimage1) + tableau(ximage1, yimage1 + 1) * 2 + tableau(ximage1, yimage1 + 2) * 4 + tableau(ximage1, yimage1 + 3) * 8 + tableau(ximage1, yimage1 + 4) * 16 + tableau(ximage1, yimage1 + 5) * 32 + tableau(ximage1, yimage1 + 6) * 64 + tableau(ximage1, yimage1 + 7) * 128
                            ' In this width, entries 96 to 128 of tableau1 stay unset. The sending
                            ' code also reads only indices 0 to 95 in this case, because it tests
                            ' the same width.
                            tableau1(ximage1) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux.Write(Ligne)
                            Else
                                monflux.Write("0" & Ligne)
                            End If
                        Next

                        monflux.WriteLine()

                        monflux.Close()
                    End If



                    ' The second band covers rows 8 to 15, using the grid tableau2, the text array
                    ' tableau3 and the file tableau2.bin. Because the grid is indexed by absolute
                    ' row, rows 0 to 7 of tableau2 are never written and stay zero.
                    Dim tableau2(128, 64) As Integer
                    Dim tableau3(128) As String

                    Dim monflux2 As New StreamWriter(file2, True)
                    ' data2 is read from PictureBox1 again, so it is the bitmap loaded for this
                    ' image number.
                    Dim data2 As Bitmap = Me.PictureBox1.Image
                    Dim yimage2, ximage2 As Integer

                    ' As for band 1, any width other than 128 takes the 96-column branch.
                    If data2.Width = 128 Then
                        ' creation du tableau 2
                        For yimage2 = 8 To 15
                            For ximage2 = 0 To 127
                                Dim Pixel As Color = data2.GetPixel(ximage2, yimage2)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau2(ximage2, yimage2) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau2(ximage2, yimage2) = 1

                                    End If
                                End If

                            Next
                        Next
                        ' Packing starts at row 8, so row 8 is bit 0 and row 15 is bit 7. Example:
                        ' rows 8 and 15 dark give 1 + 128 = 129, which is Hex 81.
                        yimage2 = 8
                        For ximage2 = 0 To 127
                            Variable = tableau2(ximage2, yimage2) + tableau2(ximage2, yimage2 + 1) * 2 + tableau2(ximage2, yimage2 + 2) * 4 + tableau2(ximage2, yimage2 + 3) * 8 + tableau2(ximage2, yimage2 + 4) * 16 + tableau2(ximage2, yimage2 + 5) * 32 + tableau2(ximage2, yimage2 + 6) * 64 + tableau2(ximage2, yimage2 + 7) * 128
                            ' tableau3 keeps this band's column text for frame w20 on the serial
                            ' link.
                            tableau3(ximage2) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux2.Write(Ligne)
                            Else
                                monflux2.Write("0" & Ligne)
                            End If
                        Next
                        ' One 256-character line ends tableau2.bin, and the writer is then closed.
                        monflux2.WriteLine()

                        monflux2.Close()
                    Else
                        ' cas des caractères plus étroits de format 96 pixels
                        ' creation du tableau 2
                        For yimage2 = 8 To 15
                            ' The narrow variant of band 2 reads 96 columns of rows 8 to 15, using
                            ' the same rule that only pure white is 0.
                            For ximage2 = 0 To 95
                                Dim Pixel As Color = data2.GetPixel(ximage2, yimage2)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau2(ximage2, yimage2) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau2(ximage2, yimage2) = 1

                                    End If
                                End If

                            Next
                        Next
                        ' The bit order is again row 8 low to row 15 high. Example: row 9 alone
                        ' gives 2, which is padded to 02.
                        yimage2 = 8
                        For ximage2 = 0 To 95
                            Variable = tableau2(ximage2, yimage2) + tableau2(ximage2, yimage2 + 1) * 2 + tableau2(ximage2, yimage2 + 2) * 4 + tableau2(ximage2, yimage2 + 3) * 8 + tableau2(ximage2, yimage2 + 4) * 16 + tableau2(ximage2, yimage2 + 5) * 32 + tableau2(ximage2, yimage2 + 6) * 64 + tableau2(ximage2, yimage2 + 7) * 128
                            tableau3(ximage2) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux2.Write(Ligne)
                            Else
                                monflux2.Write("0" & Ligne)
                            End If
                        Next
                        monflux2.WriteLine()

                        monflux2.Close()
                    End If


                    ' The third band covers rows 16 to 23, using tableau4 for pixels, tableau5 for
                    ' text and tableau3.bin on disk. tableau5 feeds frame w30.
                    Dim tableau4(128, 64) As Integer
                    Dim tableau5(128) As String
                    Dim monflux3 As New StreamWriter(file3, True)
                    Dim data3 As Bitmap = Me.PictureBox1.Image
                    Dim yimage3, ximage3 As Integer
                    ' The width test is repeated for this band, with the same outcome as the test
                    ' on data because the image is the same.
                    If data3.Width = 128 Then
                        ' creation du tableau 3
                        For yimage3 = 16 To 23
                            For ximage3 = 0 To 127
                                Dim Pixel As Color = data3.GetPixel(ximage3, yimage3)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau4(ximage3, yimage3) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau4(ximage3, yimage3) = 1

                                    End If
                                End If
                            Next
                        Next
                        ' Row 16 is bit 0. Example: rows 16 to 19 dark and 20 to 23 white give 1 +
                        ' 2 + 4 + 8 = 15, Hex F, which is written as 0F.
                        yimage3 = 16
                        For ximage3 = 0 To 127
                            Variable = tableau4(ximage3, yimage3) + tableau4(ximage3, yimage3 + 1) * 2 + tableau4(ximage3, yimage3 + 2) * 4 + tableau4(ximage3, yimage3 + 3) * 8 + tableau4(ximage3, yimage3 + 4) * 16 + tableau4(ximage3, yimage3 + 5) * 32 + tableau4(ximage3, yimage3 + 6) * 64 + tableau4(ximage3, yimage3 + 7) * 128
                            tableau5(ximage3) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux3.Write(Ligne)
                            Else
                                monflux3.Write("0" & Ligne)
                            End If

                        Next
                        monflux3.WriteLine()

                        monflux3.Close()
                    Else
                        ' cas des caractères plus étroits de format 96 pixels
                        ' creation du tableau 3
                        For yimage3 = 16 To 23
                            For ximage3 = 0 To 95
                                Dim Pixel As Color = data3.GetPixel(ximage3, yimage3)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau4(ximage3, yimage3) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau4(ximage3, yimage3) = 1

                                    End If
                                End If
                            Next
                        Next
                        yimage3 = 16
                        ' The narrow pass of band 3 packs columns 0 to 95 only, leaving tableau5
                        ' entries from 96 upward unset.
                        For ximage3 = 0 To 95
                            Variable = tableau4(ximage3, yimage3) + tableau4(ximage3, yimage3 + 1) * 2 + tableau4(ximage3, yimage3 + 2) * 4 + tableau4(ximage3, yimage3 + 3) * 8 + tableau4(ximage3, yimage3 + 4) * 16 + tableau4(ximage3, yimage3 + 5) * 32 + tableau4(ximage3, yimage3 + 6) * 64 + tableau4(ximage3, yimage3 + 7) * 128
                            tableau5(ximage3) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux3.Write(Ligne)
                            Else
                                monflux3.Write("0" & Ligne)
                            End If

                        Next
                        monflux3.WriteLine()

                        monflux3.Close()
                    End If

                    ' The fourth band covers rows 24 to 31, using tableau6 for pixels, tableau7
                    ' for text and tableau4.bin on disk. tableau7 feeds frame w40.
                    Dim tableau6(128, 64) As Integer
                    Dim tableau7(128) As String
                    Dim monflux4 As New StreamWriter(file4, True)
                    Dim data4 As Bitmap = Me.PictureBox1.Image
                    Dim yimage4, ximage4 As Integer

                    If data4.Width = 128 Then
                        ' creation du tableau 4
                        For yimage4 = 24 To 31
                            For ximage4 = 0 To 127
                                Dim Pixel As Color = data4.GetPixel(ximage4, yimage4)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau6(ximage4, yimage4) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau6(ximage4, yimage4) = 1

                                    End If
                                End If
                            Next
                        Next

                        ' Row 24 is bit 0. Example: rows 28 to 31 dark and 24 to 27 white give 16
                        ' + 32 + 64 + 128 = 240, which is Hex F0.
                        yimage4 = 24
                        For ximage4 = 0 To 127
                            Variable = tableau6(ximage4, yimage4) + tableau6(ximage4, yimage4 + 1) * 2 + tableau6(ximage4, yimage4 + 2) * 4 + tableau6(ximage4, yimage4 + 3) * 8 + tableau6(ximage4, yimage4 + 4) * 16 + tableau6(ximage4, yimage4 + 5) * 32 + tableau6(ximage4, yimage4 + 6) * 64 + tableau6(ximage4, yimage4 + 7) * 128
                            tableau7(ximage4) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux4.Write(Ligne)
                            Else
                                monflux4.Write("0" & Ligne)
                            End If
                        Next
                        monflux4.WriteLine()

                        monflux4.Close()
                    Else
                        ' cas des caractères plus étroits de format 96 pixels
                        ' creation du tableau 4
                        For yimage4 = 24 To 31
                            For ximage4 = 0 To 95
                                Dim Pixel As Color = data4.GetPixel(ximage4, yimage4)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau6(ximage4, yimage4) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau6(ximage4, yimage4) = 1

                                    End If
                                End If
                            Next
                        Next

                        ' The narrow variant of band 4 uses the same row 24 base and produces 96
                        ' pairs.
                        yimage4 = 24
                        For ximage4 = 0 To 95
                            Variable = tableau6(ximage4, yimage4) + tableau6(ximage4, yimage4 + 1) * 2 + tableau6(ximage4, yimage4 + 2) * 4 + tableau6(ximage4, yimage4 + 3) * 8 + tableau6(ximage4, yimage4 + 4) * 16 + tableau6(ximage4, yimage4 + 5) * 32 + tableau6(ximage4, yimage4 + 6) * 64 + tableau6(ximage4, yimage4 + 7) * 128
                            tableau7(ximage4) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux4.Write(Ligne)
                            Else
                                monflux4.Write("0" & Ligne)
                            End If
                        Next
                        monflux4.WriteLine()

                        monflux4.Close()
                    End If

                    ' The fifth band covers rows 32 to 39, using tableau8 for pixels, tableau9 for
                    ' text and tableau5.bin on disk. tableau9 feeds frame w50.
                    Dim tableau8(128, 64) As Integer
                    Dim tableau9(128) As String
                    Dim monflux5 As New StreamWriter(file5, True)
                    Dim data5 As Bitmap = Me.PictureBox1.Image
                    Dim yimage5, ximage5 As Integer
                    If data5.Width = 128 Then
                        ' creation du tableau 5
                        For yimage5 = 32 To 39
                            For ximage5 = 0 To 127
                                Dim Pixel As Color = data5.GetPixel(ximage5, yimage5)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau8(ximage5, yimage5) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau8(ximage5, yimage5) = 1

                                    End If
                                End If
                            Next
                        Next

                        ' Row 32 is bit 0. A fully dark column gives 255, Hex FF; a fully white
                        ' one gives 0, Hex 0, which is written as 00.
                        yimage5 = 32
                        For ximage5 = 0 To 127
                            Variable = tableau8(ximage5, yimage5) + tableau8(ximage5, yimage5 + 1) * 2 + tableau8(ximage5, yimage5 + 2) * 4 + tableau8(ximage5, yimage5 + 3) * 8 + tableau8(ximage5, yimage5 + 4) * 16 + tableau8(ximage5, yimage5 + 5) * 32 + tableau8(ximage5, yimage5 + 6) * 64 + tableau8(ximage5, yimage5 + 7) * 128
                            tableau9(ximage5) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux5.Write(Ligne)
                            Else
                                monflux5.Write("0" & Ligne)
                            End If
                        Next
                        monflux5.WriteLine()

                        monflux5.Close()
                    Else

                        ' cas des caractères plus étroits de format 96 pixels
                        ' creation du tableau 5
                        For yimage5 = 32 To 39
                            For ximage5 = 0 To 95
                                Dim Pixel As Color = data5.GetPixel(ximage5, yimage5)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau8(ximage5, yimage5) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau8(ximage5, yimage5) = 1

                                    End If
                                End If
                            Next
                        Next

                        ' The narrow variant of band 5 again packs only columns 0 to 95.
                        yimage5 = 32
                        For ximage5 = 0 To 95
                            Variable = tableau8(ximage5, yimage5) + tableau8(ximage5, yimage5 + 1) * 2 + tableau8(ximage5, yimage5 + 2) * 4 + tableau8(ximage5, yimage5 + 3) * 8 + tableau8(ximage5, yimage5 + 4) * 16 + tableau8(ximage5, yimage5 + 5) * 32 + tableau8(ximage5, yimage5 + 6) * 64 + tableau8(ximage5, yimage5 + 7) * 128
                            tableau9(ximage5) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux5.Write(Ligne)
                            Else
                                monflux5.Write("0" & Ligne)
                            End If
                        Next
                        monflux5.WriteLine()

                        monflux5.Close()
                    End If

                    ' The sixth band covers rows 40 to 47, using tableau10 for pixels, tableau11
                    ' for text and tableau6.bin on disk. tableau11 feeds frame w60.
                    Dim tableau10(128, 64) As Integer
                    Dim tableau11(128) As String
                    Dim monflux6 As New StreamWriter(file6, True)
                    Dim data6 As Bitmap = Me.PictureBox1.Image
                    Dim yimage6, ximage6 As Integer

                    If data6.Width = 128 Then
                        ' creation du tableau 6
                        For yimage6 = 40 To 47
                            For ximage6 = 0 To 127
                                Dim Pixel As Color = data6.GetPixel(ximage6, yimage6)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau10(ximage6, yimage6) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau10(ximage6, yimage6) = 1

                                    End If
                                End If
                            Next
                        Next


                        ' Row 40 is bit 0. Example: rows 41 and 43 dark give 2 + 8 = 10, Hex A,
                        ' which is written as 0A.
                        yimage6 = 40
                        For ximage6 = 0 To 127
                            Variable = tableau10(ximage6, yimage6) + tableau10(ximage6, yimage6 + 1) * 2 + tableau10(ximage6, yimage6 + 2) * 4 + tableau10(ximage6, yimage6 + 3) * 8 + tableau10(ximage6, yimage6 + 4) * 16 + tableau10(ximage6, yimage6 + 5) * 32 + tableau10(ximage6, yimage6 + 6) * 64 + tableau10(ximage6, yimage6 + 7) * 128
                            tableau11(ximage6) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux6.Write(Ligne)
                            Else
                                monflux6.Write("0" & Ligne)
                            End If
                        Next
                        monflux6.WriteLine()

                        monflux6.Close()
                    Else

                        ' cas des caractères plus étroits de format 96 pixels
                        ' creation du tableau 6
                        For yimage6 = 40 To 47
                            For ximage6 = 0 To 95
                                Dim Pixel As Color = data6.GetPixel(ximage6, yimage6)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau10(ximage6, yimage6) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau10(ximage6, yimage6) = 1

                                    End If
                                End If
                            Next
                        Next


                        ' The narrow variant of band 6 starts at row 40, with 96 columns.
                        yimage6 = 40
                        For ximage6 = 0 To 95
                            Variable = tableau10(ximage6, yimage6) + tableau10(ximage6, yimage6 + 1) * 2 + tableau10(ximage6, yimage6 + 2) * 4 + tableau10(ximage6, yimage6 + 3) * 8 + tableau10(ximage6, yimage6 + 4) * 16 + tableau10(ximage6, yimage6 + 5) * 32 + tableau10(ximage6, yimage6 + 6) * 64 + tableau10(ximage6, yimage6 + 7) * 128
                            tableau11(ximage6) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux6.Write(Ligne)
                            Else
                                monflux6.Write("0" & Ligne)
                            End If
                        Next
                        monflux6.WriteLine()

                        monflux6.Close()
                    End If

                    ' The seventh band covers rows 48 to 55, using tableau12 for pixels, tableau13
                    ' for text and tableau7.bin on disk. tableau13 feeds frame w70.
                    Dim tableau12(128, 64) As Integer
                    Dim tableau13(128) As String
                    Dim monflux7 As New StreamWriter(file7, True)
                    Dim data7 As Bitmap = Me.PictureBox1.Image
                    Dim yimage7, ximage7 As Integer

                    If data7.Width = 128 Then
                        ' creation du tableau 7
                        For yimage7 = 48 To 55
                            For ximage7 = 0 To 127
                                Dim Pixel As Color = data7.GetPixel(ximage7, yimage7)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau12(ximage7, yimage7) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau12(ximage7, yimage7) = 1

                                    End If
                                End If
                            Next
                        Next

                        ' Row 48 is bit 0. Example: row 50 alone dark gives 4, which is padded to
                        ' 04.
                        yimage7 = 48
                        For ximage7 = 0 To 127
                            Variable = tableau12(ximage7, yimage7) + tableau12(ximage7, yimage7 + 1) * 2 + tableau12(ximage7, yimage7 + 2) * 4 + tableau12(ximage7, yimage7 + 3) * 8 + tableau12(ximage7, yimage7 + 4) * 16 + tableau12(ximage7, yimage7 + 5) * 32 + tableau12(ximage7, yimage7 + 6) * 64 + tableau12(ximage7, yimage7 + 7) * 128
                            tableau13(ximage7) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux7.Write(Ligne)
                            Else
                                monflux7.Write("0" & Ligne)
                            End If
                        Next
                        monflux7.WriteLine()

                        monflux7.Close()
                    Else
                        ' cas des caractères plus étroits de format 96 pixels
                        ' creation du tableau 7
                        For yimage7 = 48 To 55
                            For ximage7 = 0 To 95
                                Dim Pixel As Color = data7.GetPixel(ximage7, yimage7)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau12(ximage7, yimage7) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau12(ximage7, yimage7) = 1

                                    End If
                                End If
                            Next
                        Next

                        ' The narrow variant of band 7 starts at row 48, with 96 columns.
                        yimage7 = 48
                        For ximage7 = 0 To 95
                            Variable = tableau12(ximage7, yimage7) + tableau12(ximage7, yimage7 + 1) * 2 + tableau12(ximage7, yimage7 + 2) * 4 + tableau12(ximage7, yimage7 + 3) * 8 + tableau12(ximage7, yimage7 + 4) * 16 + tableau12(ximage7, yimage7 + 5) * 32 + tableau12(ximage7, yimage7 + 6) * 64 + tableau12(ximage7, yimage7 + 7) * 128
                            tableau13(ximage7) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux7.Write(Ligne)
                            Else
                                monflux7.Write("0" & Ligne)
                            End If
                        Next
                        monflux7.WriteLine()

                        monflux7.Close()
                    End If


                    ' The eighth band covers rows 56 to 63, the last rows read. This is why the
                    ' bitmap must be at least 64 rows tall. It uses tableau14 for pixels,
                    ' tableau15 for text and tableau8.bin on disk, and tableau15 feeds frame w80.
                    Dim tableau14(128, 64) As Integer
                    Dim tableau15(128) As String
                    Dim monflux8 As New StreamWriter(file8, True)
                    Dim data8 As Bitmap = Me.PictureBox1.Image
                    Dim yimage8, ximage8 As Integer

                    If data8.Width = 128 Then
                        ' creation du tableau 8
                        For yimage8 = 56 To 63
                            For ximage8 = 0 To 127
                                Dim Pixel As Color = data8.GetPixel(ximage8, yimage8)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau14(ximage8, yimage8) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau14(ximage8, yimage8) = 1

                                    End If
                                End If
                            Next
                        Next

                        ' Row 56 is bit 0. Example: rows 56, 58, 60 and 62 dark give 1 + 4 + 16 +
                        ' 64 = 85, which is Hex 55.
                        yimage8 = 56
                        For ximage8 = 0 To 127
                            Variable = tableau14(ximage8, yimage8) + tableau14(ximage8, yimage8 + 1) * 2 + tableau14(ximage8, yimage8 + 2) * 4 + tableau14(ximage8, yimage8 + 3) * 8 + tableau14(ximage8, yimage8 + 4) * 16 + tableau14(ximage8, yimage8 + 5) * 32 + tableau14(ximage8, yimage8 + 6) * 64 + tableau14(ximage8, yimage8 + 7) * 128
                            tableau15(ximage8) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux8.Write(Ligne)
                            Else
                                monflux8.Write("0" & Ligne)
                            End If
                        Next
                        monflux8.WriteLine()

                        monflux8.Close()
                    Else
                        ' cas des caractères plus étroits de format 96 pixels
                        ' creation du tableau 8
                        For yimage8 = 56 To 63
                            For ximage8 = 0 To 95
                                Dim Pixel As Color = data8.GetPixel(ximage8, yimage8)
                                buffer = (Pixel.R & Pixel.G & Pixel.B)
                                If buffer = "255255255" Then
                                    tableau14(ximage8, yimage8) = 0
                                Else
                                    If buffer <> "255255255" Then
                                        tableau14(ximage8, yimage8) = 1

                                    End If
                                End If
                            Next
                        Next

                        ' The narrow variant of band 8 starts at row 56, with 96 columns. After
                        ' this all eight files and arrays are complete for this image.
                        yimage8 = 56
                        For ximage8 = 0 To 95
                            Variable = tableau14(ximage8, yimage8) + tableau14(ximage8, yimage8 + 1) * 2 + tableau14(ximage8, yimage8 + 2) * 4 + tableau14(ximage8, yimage8 + 3) * 8 + tableau14(ximage8, yimage8 + 4) * 16 + tableau14(ximage8, yimage8 + 5) * 32 + tableau14(ximage8, yimage8 + 6) * 64 + tableau14(ximage8, yimage8 + 7) * 128
                            tableau15(ximage8) = Hex(Variable)
                            Ligne = Hex(Variable)
                            If Ligne.Length = 2 Then
                                monflux8.Write(Ligne)
                            Else
                                monflux8.Write("0" & Ligne)
                            End If
                        Next
                        monflux8.WriteLine()

                        monflux8.Close()
                    End If


                    ' C'est ici que l'on fait la synchronisation avec l'afficheur sur le port sélectionné

                    'définition du port de communication
                    If port.Text = "COM1" Then
                        ' The port number is mapped again from the current combo text, once for
                        ' each image, with the same rule: text other than COM1 to COM4 keeps the
                        ' previous number.
                        PortSelectionné = 1
                    Else
                        If port.Text = "COM2" Then
                            PortSelectionné = 2
                        Else
                            If port.Text = "COM3" Then
                                PortSelectionné = 3
                            Else
                                If port.Text = "COM4" Then
                                    PortSelectionné = 4
                                End If
                            End If
                        End If
                    End If

                    ' The port is configured again just before it is opened for this image, with
                    ' the same settings. Any error raised here is again ignored.
                    Try

                        MSComm2.CommPort = PortSelectionné
                        MSComm2.Settings = "38400,N,8,1"
                        MSComm2.RThreshold = 1

                    Catch ex1 As Exception

                    End Try

                    ' ReceiveString and ReceiveString1 collect whatever bytes are drained from the
                    ' input buffer on the error and timeout paths.
                    Dim ReceiveString As String
                    ' Everything that talks to the open port sits inside this Try, including
                    ' opening it. An exception here, for instance when the port cannot be opened,
                    ' goes to the Catch below. That Catch restores the controls and ends the
                    ' handler without the completion message.
                    Try
                        MSComm2.PortOpen = True
                        ' The session starts with the literal text connect. The display must echo
                        ' connect followed by a carriage return before any frame is sent.
                        MSComm2.Output = "connect"
                        Dim Word As String = ""

                        ' Reply wait: the input buffer is polled and whatever Input returns is
                        ' appended, until a carriage return appears or chronometer exceeds 100.
                        ' DateDiff counts whole seconds, so the limit is reached after at least
                        ' 101 seconds. Replies may arrive in pieces, for example conn and then ect
                        ' plus CR; concatenating the pieces rebuilds the whole reply.
                        Dim chronometer As Integer
                        Dim t0 As Date
                        chronometer = 0
                        t0 = Now()
                        Do
                            System.Windows.Forms.Application.DoEvents()
                            chronometer = DateDiff(DateInterval.Second, t0, Now())
                            Word$ = Word$ + CStr(MSComm2.Input)

                        Loop Until InStr(Word$, vbCr) Or chronometer > 100
                        ' Timeout on connect: leftover input is drained, the port is closed, and
                        ' Exit For abandons all remaining images. Control then falls to the pause
                        ' and the completion message after the loop, so the run still reports that
                        ' it has finished.
                        If chronometer > 100 Then
                            MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                            While MSComm2.InBufferCount
                                ReceiveString = ReceiveString + CStr(MSComm2.Input)
                            End While
                            MSComm2.PortOpen = False
                            RVProc.Attente(100)
                            Exit For
                        End If
                        ' The echo must match exactly, with nothing before the carriage return and
                        ' nothing after it. If a single poll returned bytes past the CR, the
                        ' comparison fails and the cable message is shown.
                        If Word$ = "connect" & vbCr Then
                            ' Header frame w00 opens the transfer of image i and carries no data.
                            ' Numbers below 10 are padded to two digits: i = 7 sends trame__07w00,
                            ' and i = 23 sends trame__23w00.
                            If i < 10 Then
                                MSComm2.Output = "trame__0" & i & "w00"
                            Else
                                MSComm2.Output = "trame__" & i & "w00"
                            End If

                            ' From here on, Word1 collects each reply. It is emptied after every
                            ' band is sent; otherwise the next wait would find the previous
                            ' reply's carriage return and stop at once.
                            Dim Word1 As String = ""

                            Dim ReceiveString1 As String
                            Dim chronometer1 As Integer
                            Dim t01 As Date
                            chronometer1 = 0
                            t01 = Now()
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                chronometer1 = DateDiff(DateInterval.Second, t01, Now())
                                Word1$ = Word1$ + CStr(MSComm2.Input)

                            Loop Until InStr(Word1$, vbCr) Or chronometer1 > 100
                            ' Timeout waiting for the w00 echo: the port is closed and, as with
                            ' connect, the loop ends for every remaining image.
                            If chronometer1 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                While MSComm2.InBufferCount
                                    ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            End If

                            ' Both the padded and the unpadded echo are accepted. For i = 7 the
                            ' display may answer trame__7w00 or trame__07w00; for i = 23,
                            ' trame__23w00 or trame__023w00.
                            If Word1$ = "trame__" & i & "w00" & vbCr Or Word1$ = "trame__0" & i & "w00" & vbCr Then
                                ' RVProc.Attente(100) pauses between the accepted echo and the
                                ' first data frame.
                                RVProc.Attente(100)

                                ' A header of the form wK0 names band K. For i = 7, band 1 goes
                                ' out as trame__07w10, followed immediately by the band's hex text
                                ' with no separator.
                                If i < 10 Then
                                    MSComm2.Output = "trame__0" & i & "w" & 1 & "0"
                                Else
                                    MSComm2.Output = "trame__" & i & "w" & 1 & "0"
                                End If


                                ' The width test on data chooses 128 or 96 hex pairs, matching
                                ' what was packed into tableau1 for this image.
                                If data.Width = 128 Then
                                    ' cas des caractères normaux de format 128 pixels
                                    For j = 0 To 127
                                        ' Each byte is re-padded to two characters before it is
                                        ' sent, exactly as in the .bin file. For i = 7, if the
                                        ' first columns are 5 and 131 the frame starts
                                        ' trame__07w1005 83 without spaces, and CRLF closes it.
                                        If tableau1(j).Length = 2 Then
                                            MSComm2.Output = tableau1(j)
                                        Else
                                            MSComm2.Output = "0" & tableau1(j)
                                        End If
                                    Next
                                    ' The CRLF marks the end of the frame's data after 256 (or
                                    ' 192) hex characters.
                                    MSComm2.Output = vbCrLf
                                Else
                                    ' cas des caractères plus étroits de format 96 pixels
                                    For j = 0 To 95
                                        If tableau1(j).Length = 2 Then
                                            MSComm2.Output = tableau1(j)
                                        Else
                                            MSComm2.Output = "0" & tableau1(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                ' Wrong echo: the message is shown, leftover input is drained, the
                                ' port is closed, and Continue For moves on to the next image
                                ' number. This differs from a timeout, which stops the whole run.
                                MsgBox("problème de communication")
                                While MSComm2.InBufferCount
                                    ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Continue For


                            End If
                            ' Word1 is emptied so that the wait below only sees the reply to frame
                            ' w10.
                            Word1$ = ""


                            ' The display acknowledges a frame by echoing its header alone, with
                            ' no data. The next comparison expects the w10 header followed by a
                            ' carriage return.
                            Dim chronometer2 As Integer
                            Dim t02 As Date
                            chronometer2 = 0
                            t02 = Now()
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                chronometer2 = DateDiff(DateInterval.Second, t02, Now())
                                Word1$ = Word1$ + CStr(MSComm2.Input)

                            Loop Until InStr(Word1$, vbCr) Or chronometer2 > 100
                            ' Timeout after band 1: the port is closed and the remaining images
                            ' are abandoned.
                            If chronometer2 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                While MSComm2.InBufferCount
                                    ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            End If

                            ' Band 1 has been acknowledged. Band 2 (rows 8 to 15, from tableau3)
                            ' follows as frame w20, again accepted whether the display padded the
                            ' image number or not.
                            If Word1$ = "trame__" & i & "w10" & vbCr Or Word1$ = "trame__0" & i & "w10" & vbCr Then
                                RVProc.Attente(100)

                                If i < 10 Then
                                    MSComm2.Output = "trame__0" & i & "w" & 2 & "0"
                                Else
                                    MSComm2.Output = "trame__" & i & "w" & 2 & "0"
                                End If


                                ' The same width rule chooses 128 or 96 pairs from tableau3.
                                If data.Width = 128 Then
                                    ' cas des caractères normaux de format 128 pixels
                                    For j = 0 To 127
                                        ' Each entry of tableau3 is padded here the same way as in
                                        ' tableau2.bin, for example A becomes 0A.
                                        If tableau3(j).Length = 2 Then
                                            MSComm2.Output = tableau3(j)
                                        Else
                                            MSComm2.Output = "0" & tableau3(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                Else
                                    ' cas des caractères plus étroits de format 96 pixels
                                    For j = 0 To 95
                                        If tableau3(j).Length = 2 Then
                                            MSComm2.Output = tableau3(j)
                                        Else
                                            MSComm2.Output = "0" & tableau3(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                ' Wrong echo for band 1: the port is closed and the loop moves on
                                ' to the next image.
                                MsgBox("problème de communication")
                                While MSComm2.InBufferCount
                                    ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Continue For

                            End If
                            Word1$ = ""


                            ' Waits for the echo of the w20 header, using the same 100-second
                            ' limit and carriage-return test.
                            Dim chronometer3 As Integer
                            Dim t03 As Date
                            chronometer3 = 0
                            t03 = Now()
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                chronometer3 = DateDiff(DateInterval.Second, t03, Now())
                                Word1$ = Word1$ + CStr(MSComm2.Input)

                            Loop Until InStr(Word1$, vbCr) Or chronometer3 > 100
                            If chronometer3 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                While MSComm2.InBufferCount
                                    ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            End If

                            ' Band 2 has been acknowledged. Band 3 (rows 16 to 23, from tableau5)
                            ' follows as frame w30.
                            If Word1$ = "trame__" & i & "w20" & vbCr Or Word1$ = "trame__0" & i & "w20" & vbCr Then
                                RVProc.Attente(100)

                                If i < 10 Then
                                    MSComm2.Output = "trame__0" & i & "w" & 3 & "0"
                                Else
                                    MSComm2.Output = "trame__" & i & "w" & 3 & "0"
                                End If



                                If data.Width = 128 Then
                                    For j = 0 To 127
                                        ' tableau5 entries are padded to two characters, so 15 is
                                        ' sent as 0F.
                                        If tableau5(j).Length = 2 Then
                                            MSComm2.Output = tableau5(j)
                                        Else
                                            MSComm2.Output = "0" & tableau5(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                Else
                                    For j = 0 To 95
                                        If tableau5(j).Length = 2 Then
                                            MSComm2.Output = tableau5(j)
                                        Else
                                            MSComm2.Output = "0" & tableau5(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                ' Wrong echo for band 2: the port is closed and the loop moves on
                                ' to the next image.
                                MsgBox("problème de communication")
                                While MSComm2.InBufferCount
                                    ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Continue For

                            End If
                            Word1$ = ""


                            ' Waits for the echo of the w30 header.
                            Dim chronometer4 As Integer
                            Dim t04 As Date
                            chronometer4 = 0
                            t04 = Now()
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                chronometer4 = DateDiff(DateInterval.Second, t04, Now())
                                Word1$ = Word1$ + CStr(MSComm2.Input)

                            Loop Until InStr(Word1$, vbCr) Or chronometer4 > 100
                            If chronometer4 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                While MSComm2.InBufferCount
                                    ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            End If

                            ' Band 3 has been acknowledged. Band 4 (rows 24 to 31, from tableau7)
                            ' follows as frame w40.
                            If Word1$ = "trame__" & i & "w30" & vbCr Or Word1$ = "trame__0" & i & "w30" & vbCr Then
                                RVProc.Attente(100)

                                If i < 10 Then
                                    MSComm2.Output = "trame__0" & i & "w" & 4 & "0"
                                Else
                                    MSComm2.Output = "trame__" & i & "w" & 4 & "0"
                                End If

                                ' The width chosen when the image was loaded still decides between
                                ' 128 and 96 columns.
                                If data.Width = 128 Then
                                    ' cas des caractères normaux de format 128 pixels
                                    For j = 0 To 127
                                        If tableau7(j).Length = 2 Then
                                            MSComm2.Output = tableau7(j)
                                        Else
                                            MSComm2.Output = "0" & tableau7(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                Else
                                    ' cas des caractères plus étroits de format 96 pixels
                                    For j = 0 To 95
                                        If tableau7(j).Length = 2 Then
                                            MSComm2.Output = tableau7(j)
                                        Else
                                            MSComm2.Output = "0" & tableau7(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                End If

                            Else
                                ' Wrong echo for band 3: the port is closed and the loop moves on
                                ' to the next image.
                                MsgBox("problème de communication")
                                While MSComm2.InBufferCount
                                    ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Continue For

                            End If
                            Word1$ = ""


                            ' Waits for the echo of the w40 header.
                            Dim chronometer5 As Integer
                            Dim t05 As Date
                            chronometer5 = 0
                            t05 = Now()
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                chronometer5 = DateDiff(DateInterval.Second, t05, Now())
                                Word1$ = Word1$ + CStr(MSComm2.Input)

                            Loop Until InStr(Word1$, vbCr) Or chronometer5 > 100
                            If chronometer5 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                While MSComm2.InBufferCount
                                    ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            End If

                            ' Band 4 has been acknowledged. Band 5 (rows 32 to 39, from tableau9)
                            ' follows as frame w50.
                            If Word1$ = "trame__" & i & "w40" & vbCr Or Word1$ = "trame__0" & i & "w40" & vbCr Then
                                RVProc.Attente(100)

                                If i < 10 Then
                                    MSComm2.Output = "trame__0" & i & "w" & 5 & "0"
                                Else
                                    MSComm2.Output = "trame__" & i & "w" & 5 & "0"
                                End If

                                If data.Width = 128 Then
                                    ' cas des caractères normaux de format 128 pixels
                                    For j = 0 To 127
                                        If tableau9(j).Length = 2 Then
                                            MSComm2.Output = tableau9(j)
                                        Else
                                            MSComm2.Output = "0" & tableau9(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                Else
                                    ' cas des caractères plus étroits de format 96 pixels
                                    For j = 0 To 95
                                        If tableau9(j).Length = 2 Then
                                            MSComm2.Output = tableau9(j)
                                        Else
                                            MSComm2.Output = "0" & tableau9(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                End If

                            Else
                                ' Wrong echo for band 4: the port is closed and the loop moves on
                                ' to the next image.
                                MsgBox("problème de communication")
                                While MSComm2.InBufferCount
                                    ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Continue For

                            End If
                            Word1$ = ""


                            ' Waits for the echo of the w50 header.
                            Dim chronometer6 As Integer
                            Dim t06 As Date
                            chronometer6 = 0
                            t06 = Now()
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                chronometer6 = DateDiff(DateInterval.Second, t06, Now())
                                Word1$ = Word1$ + CStr(MSComm2.Input)

                            Loop Until InStr(Word1$, vbCr) Or chronometer6 > 100
                            If chronometer6 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                While MSComm2.InBufferCount
                                    ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            End If

                            ' Band 5 has been acknowledged. Band 6 (rows 40 to 47, from tableau11)
                            ' follows as frame w60.
                            If Word1$ = "trame__" & i & "w50" & vbCr Or Word1$ = "trame__0" & i & "w50" & vbCr Then
                                RVProc.Attente(100)

                                If i < 10 Then
                                    MSComm2.Output = "trame__0" & i & "w" & 6 & "0"
                                Else
                                    MSComm2.Output = "trame__" & i & "w" & 6 & "0"
                                End If


                                If data.Width = 128 Then
                                    ' cas des caractères normaux de format 128 pixels
                                    For j = 0 To 127
                                        If tableau11(j).Length = 2 Then
                                            MSComm2.Output = tableau11(j)
                                        Else
                                            MSComm2.Output = "0" & tableau11(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                Else
                                    ' cas des caractères plus étroits de format 96 pixels
                                    For j = 0 To 95
                                        If tableau11(j).Length = 2 Then
                                            MSComm2.Output = tableau11(j)
                                        Else
                                            MSComm2.Output = "0" & tableau11(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                End If

                            Else
                                MsgBox("problème de communication")
                                While MSComm2.InBufferCount
                                    ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Continue For

                            End If
                            Word1$ = ""


                            ' Waits for the echo of the w60 header.
                            Dim chronometer7 As Integer
                            Dim t07 As Date
                            chronometer7 = 0
                            t07 = Now()
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                chronometer7 = DateDiff(DateInterval.Second, t07, Now())
                                Word1$ = Word1$ + CStr(MSComm2.Input)

                            Loop Until InStr(Word1$, vbCr) Or chronometer7 > 100
                            If chronometer7 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                While MSComm2.InBufferCount
                                    ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            End If

                            ' Band 6 has been acknowledged. Band 7 (rows 48 to 55, from tableau13)
                            ' follows as frame w70.
                            If Word1$ = "trame__" & i & "w60" & vbCr Or Word1$ = "trame__0" & i & "w60" & vbCr Then
                                RVProc.Attente(100)

                                If i < 10 Then
                                    MSComm2.Output = "trame__0" & i & "w" & 7 & "0"
                                Else
                                    MSComm2.Output = "trame__" & i & "w" & 7 & "0"
                                End If

                                If data.Width = 128 Then
                                    ' cas des caractères normaux de format 128 pixels
                                    For j = 0 To 127
                                        If tableau13(j).Length = 2 Then
                                            MSComm2.Output = tableau13(j)
                                        Else
                                            MSComm2.Output = "0" & tableau13(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                Else
                                    ' cas des caractères plus étroits de format 96 pixels
                                    For j = 0 To 95
                                        If tableau13(j).Length = 2 Then
                                            MSComm2.Output = tableau13(j)
                                        Else
                                            MSComm2.Output = "0" & tableau13(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                End If


                            Else
                                MsgBox("problème de communication")
                                While MSComm2.InBufferCount
                                    ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Continue For

                            End If

                            Word1$ = ""


                            ' Waits for the echo of the w70 header.
                            Dim chronometer8 As Integer
                            Dim t08 As Date
                            chronometer8 = 0
                            t08 = Now()
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                chronometer8 = DateDiff(DateInterval.Second, t08, Now())
                                Word1$ = Word1$ + CStr(MSComm2.Input)

                            Loop Until InStr(Word1$, vbCr) Or chronometer8 > 100
                            If chronometer8 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                While MSComm2.InBufferCount
                                    ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            End If

                            ' Band 7 has been acknowledged. Band 8 (rows 56 to 63, from tableau15)
                            ' follows as frame w80, the last data frame. For i = 12 the header is
                            ' trame__12w80.
                            If Word1$ = "trame__" & i & "w70" & vbCr Or Word1$ = "trame__0" & i & "w70" & vbCr Then
                                RVProc.Attente(100)

                                If i < 10 Then
                                    MSComm2.Output = "trame__0" & i & "w" & 8 & "0"
                                Else
                                    MSComm2.Output = "trame__" & i & "w" & 8 & "0"
                                End If


                                ' The last band uses the same width rule as the other seven.
                                If data.Width = 128 Then
                                    ' cas des caractères normaux de format 128 pixels
                                    For j = 0 To 127
                                        If tableau15(j).Length = 2 Then
                                            MSComm2.Output = tableau15(j)
                                        Else
                                            MSComm2.Output = "0" & tableau15(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                Else
                                    ' cas des caractères plus étroits de format 96 pixels
                                    For j = 0 To 95
                                        If tableau15(j).Length = 2 Then
                                            MSComm2.Output = tableau15(j)
                                        Else
                                            MSComm2.Output = "0" & tableau15(j)
                                        End If
                                    Next
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                MsgBox("problème de communication")
                                While MSComm2.InBufferCount
                                    ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Continue For

                            End If
                            Word1$ = ""


                            ' Waits for the echo of the w80 header, after which no more band data
                            ' is sent for this image.
                            Dim chronometer9 As Integer
                            Dim t09 As Date
                            chronometer9 = 0
                            t09 = Now()
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                chronometer9 = DateDiff(DateInterval.Second, t09, Now())
                                Word1$ = Word1$ + CStr(MSComm2.Input)

                            Loop Until InStr(Word1$, vbCr) Or chronometer9 > 100
                            If chronometer9 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                While MSComm2.InBufferCount
                                    ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            End If

                            ' All eight bands have been acknowledged. The session is closed with
                            ' the literal text disconn, which the display must echo followed by a
                            ' carriage return.
                            If Word1$ = "trame__" & i & "w80" & vbCr Or Word1$ = "trame__0" & i & "w80" & vbCr Then
                                RVProc.Attente(100)

                                MSComm2.Output = "disconn"

                                Dim Word2 As String = ""

                                ' The disconnect reply is collected in its own string, Word2,
                                ' using the same polling wait.
                                Dim chronometer10 As Integer
                                Dim t010 As Date
                                chronometer10 = 0
                                t010 = Now()
                                Do
                                    System.Windows.Forms.Application.DoEvents()
                                    chronometer10 = DateDiff(DateInterval.Second, t010, Now())
                                    Word2$ = Word2$ + CStr(MSComm2.Input)

                                Loop Until InStr(Word2$, vbCr) Or chronometer10 > 100
                                ' A timeout here does not leave the loop; it only drains the
                                ' buffer. The comparison below then fails because no carriage
                                ' return arrived, so the else branch reports the disconnect
                                ' problem and closes the port before the next image.
                                If chronometer10 > 100 Then
                                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                    While MSComm2.InBufferCount
                                        ReceiveString1 = ReceiveString1 + CStr(MSComm2.Input)
                                    End While
                                End If
                                ' A matching echo is the normal end of one image: the port is
                                ' closed and, after the pause, the loop continues with the next
                                ' number.
                                If Word2$ = "disconn" & vbCr Then
                                    MSComm2.PortOpen = False
                                    RVProc.Attente(100)


                                Else
                                    ' Any other disconnect reply is reported, and the port is
                                    ' still closed, so the next image can open it again.
                                    MsgBox("Problème de déconnexion")
                                    While MSComm2.InBufferCount
                                        ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                    End While
                                    MSComm2.PortOpen = False
                                    RVProc.Attente(100)

                                End If

                            Else
                                ' The final band echo did not match: the port is closed and the
                                ' loop carries on with the next image, as with the other
                                ' mismatches.
                                MsgBox("problème de communication")
                                While MSComm2.InBufferCount
                                    ReceiveString = ReceiveString + CStr(MSComm2.Input)
                                End While
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                            End If
                        Else
                            ' The connect echo was wrong: the cable message is shown, leftover
                            ' input is drained, the port is closed, and the loop continues with
                            ' the next image.
                            MsgBox("Vérifier que le câble série soit bien branché")
                            While MSComm2.InBufferCount
                                ReceiveString = ReceiveString + CStr(MSComm2.Input)
                            End While
                            MSComm2.PortOpen = False
                            RVProc.Attente(100)

                        End If
                    Catch ex As Exception
                        ' Any exception inside the exchange lands here. The input buffer is
                        ' drained, the port message is shown and the controls are enabled again.
                        ' The handler then ends, skipping all remaining images, the final pause
                        ' and the completion message.
                        While MSComm2.InBufferCount

                            ReceiveString = ReceiveString + CStr(MSComm2.Input)
                        End While
                        MsgBox("Veuillez vérifier que le port sélectionné est disponible")
                        downloadbuton.Enabled = True
                        downloadbutontot.Enabled = True
                        uploadbuton.Enabled = True
                        uploadbutontot.Enabled = True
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
                        ' Exit Sub bypasses the shared restore block at the end of the handler,
                        ' which is why this Catch repeats it.
                        Exit Sub
                    End Try

                End If

            Next


            ' Reached when the loop ends normally or through Exit For after a timeout. A pause
            ' precedes the completion message, so a run that stopped on a timeout also reports
            ' that processing has finished.
            RVProc.Attente(800)
            MsgBox("Traitement terminé")


        Catch ex As Exception
            ' Catches errors raised outside the serial Try: a bitmap that cannot be loaded, a .bin
            ' folder that is missing or cannot be written, or GetPixel on an image smaller than
            ' the packing reads. The same port message is shown for each of them, and the controls
            ' are then restored below.
            MsgBox("Veuillez vérifier que le port sélectionné est disponible")


        End Try

        ' Reached after the completion message or after the outer Catch. This block enables the
        ' controls disabled at the start, together with MenuItem9, MenuItem10, MenuItem4,
        ' MenuItem5 and MenuItem11.
        downloadbuton.Enabled = True
        downloadbutontot.Enabled = True
        uploadbuton.Enabled = True
        uploadbutontot.Enabled = True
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


End Class
