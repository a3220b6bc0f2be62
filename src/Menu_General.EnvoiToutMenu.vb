Option Strict Off
Option Explicit On
Imports System.IO
Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the LCD menu entry. For each image number it loads the matching bitmap from the
    ''' folder in chemindossier and cuts its top 64 rows into eight bands of eight rows. Each band
    ''' becomes one hex byte per column, is written to its own tableau file, and is then sent over
    ''' MSComm2 in a fixed handshake: connect, header, pages 1 to 8, then disconnect. Controls are
    ''' locked at the start and unlocked at the end, whichever way the transfer finished.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        'LCD
        Dim ImageType As String
        Dim CheminImage As String

        'desactive tous les boutons de la ihm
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
        'desactive tous les menus de la ihm
        MenuItem1.Enabled = False
        MenuItem8.Enabled = False
        MenuItem13.Enabled = False
        'desactive tous les boutons de la barre de commande dans le rdc
        echange.Enabled = False
        ascenseur.Enabled = False
        ascensup.Enabled = False
        ascensdown.Enabled = False
        'desactive tous les boutons de la barre dans l'edition d'une image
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


        'telechargement LCD

        'LCD
        Dim Exception As Exception
        'LCD
        Dim Image As Bitmap
        Dim CouleurPixel As Color
        Dim PlateformeVersion As String
        Dim PlateformeNom As String
        Dim Plateforme As String
        ' CheminFichierbin1 to CheminFichierbin8 name the eight tableau files, one per band of
        ' eight rows. EcritureTableau1 to EcritureTableau8 are their writers, and each is opened
        ' and closed within the conversion of a single image.
        Dim CheminFichierbin1 As String
        Dim CheminFichierbin2 As String
        Dim CheminFichierbin3 As String
        Dim CheminFichierbin4 As String
        Dim CheminFichierbin5 As String
        Dim CheminFichierbin6 As String
        Dim CheminFichierbin7 As String
        Dim CheminFichierbin8 As String
        Dim EcritureTableau1 As StreamWriter
        Dim EcritureTableau2 As StreamWriter
        Dim EcritureTableau3 As StreamWriter
        Dim EcritureTableau4 As StreamWriter
        Dim EcritureTableau5 As StreamWriter
        Dim EcritureTableau6 As StreamWriter
        Dim EcritureTableau7 As StreamWriter
        Dim EcritureTableau8 As StreamWriter
        ' Each band N has a pair of arrays. ligneN holds 0 or 1 for every pixel of that band, and
        ' ChaineN holds the Hex text of each column byte. The row index is the absolute bitmap
        ' row, so ligne3 only uses rows 16 to 23 and leaves its other rows at 0.
        Dim ligne1(,) As Integer
        Dim Chaine1() As String
        Dim ligne2(,) As Integer
        Dim Chaine2() As String
        Dim ligne3(,) As Integer
        Dim Chaine3() As String
        Dim ligne4(,) As Integer
        Dim Chaine4() As String
        Dim ligne5(,) As Integer
        Dim Chaine5() As String
        Dim ligne6(,) As Integer
        Dim Chaine6() As String
        Dim ligne7(,) As Integer
        Dim Chaine7() As String
        Dim ligne8(,) As Integer
        Dim Chaine8() As String
        Dim Couleur As String
        ' Poids is the byte built from one column of eight pixels, always between 0 and 255
        ' because each of the eight terms is 0 or its power of two. Hexa is its Hex text before
        ' padding.
        Dim Poids As Integer
        Dim Hexa As String
        ' K walks the columns when a band is sent over the port, while X and Y walk the pixels
        ' while a band is converted.
        Dim K As Integer
        Dim Y As Integer
        Dim X As Integer
        ' Purge only collects the bytes read while the receive buffer is emptied and is not
        ' compared with anything. Reception collects the reply currently being waited for.
        Dim Purge As String
        Dim Reception As String
        ' TimeOutVariable and HeureDebut are Object, so the DateDiff result, the CDate call and
        ' the comparisons with 100 are resolved at run time, which Option Strict Off allows.
        Dim TimeOutVariable As Object
        Dim HeureDebut As Object
        Dim I As Integer

        ' Anything thrown here that no inner Try catches jumps straight to the final Catch. That
        ' includes a missing tableau folder, a non-Bitmap image or a bitmap smaller than the band
        ' being read. The remaining images are then skipped, the port message is shown, and the
        ' controls below are still turned back on.
        Try
            ' Only COM1 to COM4 are recognised. Any other text leaves PortSelectionné with the
            ' value it already had, so the previously selected port number is used.
            If port.Text = "COM1" Then
                PortSelectionné = 1
            ElseIf port.Text = "COM2" Then
                PortSelectionné = 2
            ElseIf port.Text = "COM3" Then
                PortSelectionné = 3
            ElseIf port.Text = "COM4" Then
                PortSelectionné = 4
            End If
            ' Catch Exception below catches into the local variable named Exception declared
            ' above. So every exception type raised by these three assignments is caught and
            ' ignored.
            Try
                ' Errors while setting up the port are swallowed here and only show up when the
                ' port is opened later. The settings are 38400 baud, no parity, 8 data bits, 1
                ' stop bit.
                MSComm2.CommPort = PortSelectionné
                MSComm2.Settings = "38400,N,8,1"
                ' RThreshold 1 asks the control to raise its receive event for every character.
                ' The replies here are still read by polling Input in the wait loops further down.
                MSComm2.RThreshold = 1
            Catch Exception

            End Try

            For I = 1 To 77 Step 1
                If I = 20 Then
                    I += 1
                End If
                ' The chaining depends on this order. If the test for 43 came before the test for
                ' 42, then 42 would only become 43, and image 43 would be processed in that pass
                ' instead of 44.
                If I = 42 Then
                    I += 1
                End If
                If I = 43 Then
                    I += 1
                End If
                If I = 49 Then
                    I += 1
                End If
                If I = 50 Then
                    I += 1
                End If
                If I = 52 Then
                    I += 1
                End If
                If I = 53 Then
                    I += 1
                End If
                If I = 54 Then
                    I += 1
                End If
                If I = 55 Then
                    I += 1
                End If
                ' The five tests from 65 to 69 chain together, so I = 65 ends as 70 and image 70
                ' is the one handled in that pass. The highest value any test produces is 70, so
                ' the loop still reaches 71 to 77 normally.
                If I = 65 Then
                    I += 1
                End If
                If I = 66 Then
                    I += 1
                End If
                If I = 67 Then
                    I += 1
                End If
                If I = 68 Then
                    I += 1
                End If
                If I = 69 Then
                    I += 1
                End If

                ' Str puts a leading space before a positive number, so Trim is needed to build
                ' the section name "Image5" rather than "Image 5".
                Call Get_Private_Profile_String("Image" + Trim(Str(I)), "ImageType", "T", ImageType, chemindossier.Text + "\SolriRen.ini")
                ' An image whose section has no ImageType key gets the default "T" and is looked
                ' up as "TexteN.bmp"; only "B" selects "N.bmp". Trim lets a value padded with
                ' spaces still match.
                If Trim(ImageType) = "B" Then
                    ' CStr gives the number with no leading space, unlike Str above. With F as the
                    ' text of chemindossier, image 5 uses F\5.bmp for type B and F\Texte5.bmp
                    ' otherwise. The INI file is read from the same folder F.
                    CheminImage = chemindossier.Text + "\" + CStr(I) + ".bmp"
                Else
                    CheminImage = chemindossier.Text + "\Texte" + CStr(I) + ".bmp"
                End If

                ' When the selected bitmap does not exist, that number is skipped with no message
                ' and nothing is sent for it.
                If System.IO.File.Exists(CheminImage) Then

                    ' FromFile keeps the bitmap file open for as long as the image is alive, and
                    ' the image stays in PictureBox1 after this iteration. Conversion and sending
                    ' both read the bitmap through PictureBox1.Image, so this assignment must come
                    ' before them.
                    PictureBox1.Image = System.Drawing.Bitmap.FromFile(CheminImage)

                    ' Both branches of the version test below store the same folder name. So the
                    ' tableau files are always built under C:\Program Files, whatever OSVersion
                    ' returns.
                    PlateformeVersion = System.Environment.OSVersion.ToString
                    PlateformeNom = "Program Files"

                    If Mid(PlateformeVersion, 1, 24) = "Microsoft Windows NT 5.1" Then

                        Plateforme = PlateformeNom
                    Else

                        Plateforme = PlateformeNom
                    End If
                    '1
                    CheminFichierbin1 = "C:\" + Plateforme + "\MELBENOR\SolriRen\tableau1" + ".bin"
                    '2
                    CheminFichierbin2 = "C:\" + Plateforme + "\MELBENOR\SolriRen\tableau2" + ".bin"
                    '3
                    CheminFichierbin3 = "C:\" + Plateforme + "\MELBENOR\SolriRen\tableau3" + ".bin"
                    '4
                    CheminFichierbin4 = "C:\" + Plateforme + "\MELBENOR\SolriRen\tableau4" + ".bin"
                    '5
                    CheminFichierbin5 = "C:\" + Plateforme + "\MELBENOR\SolriRen\tableau5" + ".bin"
                    '6
                    CheminFichierbin6 = "C:\" + Plateforme + "\MELBENOR\SolriRen\tableau6" + ".bin"
                    '7
                    CheminFichierbin7 = "C:\" + Plateforme + "\MELBENOR\SolriRen\tableau7" + ".bin"
                    '8
                    CheminFichierbin8 = "C:\" + Plateforme + "\MELBENOR\SolriRen\tableau8" + ".bin"

                    ' The writers below open these files in append mode, so deleting them first is
                    ' what leaves each file holding only the current image. File.Delete does not
                    ' fail when the file is missing, but it throws if the folder does not exist.
                    ' That exception is caught only by the outer Try, which ends all remaining
                    ' images with the port message.
                    System.IO.File.Delete(CheminFichierbin1)
                    System.IO.File.Delete(CheminFichierbin2)
                    System.IO.File.Delete(CheminFichierbin3)
                    System.IO.File.Delete(CheminFichierbin4)
                    System.IO.File.Delete(CheminFichierbin5)
                    System.IO.File.Delete(CheminFichierbin6)
                    System.IO.File.Delete(CheminFichierbin7)
                    System.IO.File.Delete(CheminFichierbin8)
                    'convertion de la bmp en binaire
                    '1
                    ReDim ligne1(128, 64)
                    ' ReDim without Preserve makes new arrays for each image, so nothing carries
                    ' over from the previous bitmap. ligne1(128, 64) has indexes 0 to 128 by 0 to
                    ' 64, which is room for X up to 127 and Y up to 63. Chaine1(128) has 129
                    ' slots, of which 128 or 96 are filled.
                    ReDim Chaine1(128)
                    ' With the delete above, this file ends up holding one line: the 128 or 96 hex
                    ' pairs of this page followed by a line break. After the loop, each tableau
                    ' file holds the page of the last image that was converted.
                    EcritureTableau1 = New StreamWriter(CheminFichierbin1, True)
                    ' GetPixel needs a Bitmap, so the loaded Image is cast. DirectCast throws if
                    ' FromFile returned another kind of Image, and that exception ends the loop
                    ' through the outer Catch.
                    Image = DirectCast(PictureBox1.Image, Bitmap)
                    ' Only a width of exactly 128 takes the 128-column path; every other width is
                    ' read as 96 columns. The bitmap must be at least 96 wide and 64 high, or
                    ' GetPixel throws and the outer Catch stops the remaining images.
                    If PictureBox1.Image.Width = 128 Then
                        ' Each band is built in two passes. First every pixel of rows 0 to 7 is
                        ' classed as 0 or 1 into ligne1. Then each column of that band is packed
                        ' into one byte.
                        For Y = 0 To 7
                            For X = 0 To 127
                                ' GetPixel returns the colour with its alpha channel, but only R,
                                ' G and B are used. Transparency therefore has no effect on
                                ' whether a pixel counts as lit.
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                ' A pixel is off only when it is pure white. The three colour
                                ' bytes are joined as decimal text. "255255255" can only come from
                                ' 255, 255, 255, because no component has more than three digits.
                                ' Any other colour, even 254,255,255, becomes a lit pixel.
                                If Couleur = "255255255" Then
                                    ligne1(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne1(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 0
                        ' One byte is made per column, left to right. So the line in tableau1 and
                        ' the page sent later both run from column 0 to column 127 in the same
                        ' order.
                        For X = 0 To 127

                            ' The eight pixels of one column in this band form one byte, with the
                            ' top row as bit 0 and the bottom row as bit 7. Example: a column dark
                            ' only on rows 0 and 7 gives 1 + 128 = 129, written "81". A column
                            ' dark only on row 0 gives 1, which Hex returns as "1".
                            Poids = ligne1(X, 0) + ligne1(X, 1) * 2 + ligne1(X, 2) * 4 + ligne1(X, 3) * 8 + ligne1(X, 4) * 16 + ligne1(X, 5) * 32 + ligne1(X, 6) * 64 + ligne1(X, 7) * 128
                            ' Hex gives upper-case digits. For example, a column lit on rows 0 to
                            ' 3 gives 1 + 2 + 4 + 8 = 15, Hex returns "F", and the file gets "0F".
                            Hexa = Hex(Poids)
                            Chaine1(X) = Hexa
                            ' Hex returns one or two digits for 0 to 255, so the leading "0" keeps
                            ' every column at exactly two characters. A full line is 256
                            ' characters for a 128-pixel image and 192 for any other width.
                            ' Chaine1 keeps the unpadded value and is padded again when sent.
                            If Hexa.Length = 2 Then
                                EcritureTableau1.Write(Hexa)
                            Else
                                EcritureTableau1.Write("0" + Hexa)
                            End If
                        Next X
                        ' WriteLine adds CR LF after the pairs. With one byte per ASCII character,
                        ' the file is 258 bytes for a 128-wide image and 194 for the 96-column
                        ' path. Close flushes the text and releases the file, which lets the next
                        ' image delete it again.
                        EcritureTableau1.WriteLine()
                        EcritureTableau1.Close()
                    Else
                        ' This path reads only columns 0 to 95. A bitmap 100 wide is converted
                        ' from its first 96 columns and the last four are ignored. A bitmap
                        ' exactly 128 wide never reaches here.
                        For Y = 0 To 7
                            For X = 0 To 95
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne1(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne1(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 0
                        For X = 0 To 95

                            ' This uses the same packing as the 128-column path, with row 0 as bit
                            ' 0 and row 7 as bit 7, for columns 0 to 95 only.
                            Poids = ligne1(X, 0) + ligne1(X, 1) * 2 + ligne1(X, 2) * 4 + ligne1(X, 3) * 8 + ligne1(X, 4) * 16 + ligne1(X, 5) * 32 + ligne1(X, 6) * 64 + ligne1(X, 7) * 128
                            Hexa = Hex(Poids)
                            Chaine1(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau1.Write(Hexa)
                            Else
                                EcritureTableau1.Write("0" + Hexa)
                            End If
                        Next X
                        ' Both width paths end the line and close the writer the same way, so
                        ' tableau1 holds one line whichever width was read.
                        EcritureTableau1.WriteLine()
                        EcritureTableau1.Close()
                    End If


                    '2
                    ReDim ligne2(128, 64)
                    ' Page 2 is rows 8 to 15. ligne2 is indexed by the absolute row, which is why
                    ' the packing below reads rows 8 to 15 while rows 0 to 7 of ligne2 stay at 0.
                    ReDim Chaine2(128)
                    EcritureTableau2 = New StreamWriter(CheminFichierbin2, True)
                    Image = DirectCast(PictureBox1.Image, Bitmap)
                    If PictureBox1.Image.Width = 128 Then
                        For Y = 8 To 15
                            For X = 0 To 127
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne2(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne2(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 0
                        For X = 0 To 127
                            ' Row 8 is bit 0 and row 15 is bit 7 of this band's byte. Example: a
                            ' column lit only on row 10 gives 4, Hex returns "4", and "04" is
                            ' written. A column lit on rows 8 and 15 gives 129, written "81".
                            Poids = ligne2(X, 8) + ligne2(X, 9) * 2 + ligne2(X, 10) * 4 + ligne2(X, 11) * 8 + ligne2(X, 12) * 16 + ligne2(X, 13) * 32 + ligne2(X, 14) * 64 + ligne2(X, 15) * 128
                            Hexa = Hex(Poids)
                            Chaine2(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau2.Write(Hexa)
                            Else
                                EcritureTableau2.Write("0" + Hexa)
                            End If

                        Next X

                        EcritureTableau2.WriteLine()
                        ' The writer is closed before the next band opens its own file. Each band
                        ' has its own file and writer, so no two are open at once.
                        EcritureTableau2.Close()
                    Else
                        For Y = 8 To 15
                            For X = 0 To 95
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne2(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne2(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 0
                        For X = 0 To 95
                            Poids = ligne2(X, 8) + ligne2(X, 9) * 2 + ligne2(X, 10) * 4 + ligne2(X, 11) * 8 + ligne2(X, 12) * 16 + ligne2(X, 13) * 32 + ligne2(X, 14) * 64 + ligne2(X, 15) * 128
                            Hexa = Hex(Poids)
                            Chaine2(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau2.Write(Hexa)
                            Else
                                EcritureTableau2.Write("0" + Hexa)
                            End If
                        Next X

                        EcritureTableau2.WriteLine()
                        EcritureTableau2.Close()
                    End If


                    '3
                    ReDim ligne3(128, 64)
                    ' Page 3 is rows 16 to 23, with row 16 as bit 0 and row 23 as bit 7 of each
                    ' column byte.
                    ReDim Chaine3(128)
                    EcritureTableau3 = New StreamWriter(CheminFichierbin3, True)
                    Image = DirectCast(PictureBox1.Image, Bitmap)
                    If PictureBox1.Image.Width = 128 Then
                        For Y = 16 To 23
                            For X = 0 To 127
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne3(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne3(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 16
                        For X = 0 To 127
                            ' Example: a column lit on rows 16 to 19 and nowhere else in the band
                            ' gives 1 + 2 + 4 + 8 = 15, written "0F". A column lit only on row 20
                            ' gives 16, written "10".
                            Poids = ligne3(X, 16) + ligne3(X, 17) * 2 + ligne3(X, 18) * 4 + ligne3(X, 19) * 8 + ligne3(X, 20) * 16 + ligne3(X, 21) * 32 + ligne3(X, 22) * 64 + ligne3(X, 23) * 128
                            Hexa = Hex(Poids)
                            Chaine3(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau3.Write(Hexa)
                            Else
                                EcritureTableau3.Write("0" + Hexa)
                            End If
                        Next X
                        EcritureTableau3.WriteLine()
                        EcritureTableau3.Close()
                    Else
                        For Y = 16 To 23
                            For X = 0 To 95
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne3(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne3(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 16
                        For X = 0 To 95
                            Poids = ligne3(X, 16) + ligne3(X, 17) * 2 + ligne3(X, 18) * 4 + ligne3(X, 19) * 8 + ligne3(X, 20) * 16 + ligne3(X, 21) * 32 + ligne3(X, 22) * 64 + ligne3(X, 23) * 128
                            Hexa = Hex(Poids)
                            Chaine3(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau3.Write(Hexa)
                            Else
                                EcritureTableau3.Write("0" + Hexa)
                            End If
                        Next X
                        EcritureTableau3.WriteLine()
                        EcritureTableau3.Close()
                    End If


                    '4
                    ReDim ligne4(128, 64)
                    ' Page 4 is rows 24 to 31, packed with row 24 as the lowest bit and row 31 as
                    ' the highest.
                    ReDim Chaine4(128)
                    EcritureTableau4 = New StreamWriter(CheminFichierbin4, True)
                    Image = DirectCast(PictureBox1.Image, Bitmap)
                    If PictureBox1.Image.Width = 128 Then
                        For Y = 24 To 31
                            For X = 0 To 127
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne4(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne4(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 24
                        For X = 0 To 127
                            Poids = ligne4(X, 24) + ligne4(X, 25) * 2 + ligne4(X, 26) * 4 + ligne4(X, 27) * 8 + ligne4(X, 28) * 16 + ligne4(X, 29) * 32 + ligne4(X, 30) * 64 + ligne4(X, 31) * 128
                            Hexa = Hex(Poids)
                            Chaine4(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau4.Write(Hexa)
                            Else
                                EcritureTableau4.Write("0" + Hexa)
                            End If
                        Next X
                        EcritureTableau4.WriteLine()
                        EcritureTableau4.Close()
                    Else
                        For Y = 24 To 31
                            For X = 0 To 95
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne4(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne4(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 24
                        For X = 0 To 95
                            Poids = ligne4(X, 24) + ligne4(X, 25) * 2 + ligne4(X, 26) * 4 + ligne4(X, 27) * 8 + ligne4(X, 28) * 16 + ligne4(X, 29) * 32 + ligne4(X, 30) * 64 + ligne4(X, 31) * 128
                            Hexa = Hex(Poids)
                            Chaine4(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau4.Write(Hexa)
                            Else
                                EcritureTableau4.Write("0" + Hexa)
                            End If
                        Next X
                        EcritureTableau4.WriteLine()
                        EcritureTableau4.Close()
                    End If


                    '5
                    ReDim ligne5(128, 64)
                    ' Page 5 is rows 32 to 39. From here on the bitmap must reach at least row 39,
                    ' or GetPixel throws and the outer Catch ends the run.
                    ReDim Chaine5(128)
                    EcritureTableau5 = New StreamWriter(CheminFichierbin5, True)
                    Image = DirectCast(PictureBox1.Image, Bitmap)
                    If PictureBox1.Image.Width = 128 Then
                        For Y = 32 To 39
                            For X = 0 To 127
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne5(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne5(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 32
                        For X = 0 To 127
                            Poids = ligne5(X, 32) + ligne5(X, 33) * 2 + ligne5(X, 34) * 4 + ligne5(X, 35) * 8 + ligne5(X, 36) * 16 + ligne5(X, 37) * 32 + ligne5(X, 38) * 64 + ligne5(X, 39) * 128
                            Hexa = Hex(Poids)
                            Chaine5(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau5.Write(Hexa)
                            Else
                                EcritureTableau5.Write("0" + Hexa)
                            End If
                        Next X

                        EcritureTableau5.WriteLine()
                        EcritureTableau5.Close()
                    Else
                        For Y = 32 To 39
                            For X = 0 To 95
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne5(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne5(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 32
                        For X = 0 To 95
                            Poids = ligne5(X, 32) + ligne5(X, 33) * 2 + ligne5(X, 34) * 4 + ligne5(X, 35) * 8 + ligne5(X, 36) * 16 + ligne5(X, 37) * 32 + ligne5(X, 38) * 64 + ligne5(X, 39) * 128
                            Hexa = Hex(Poids)
                            Chaine5(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau5.Write(Hexa)
                            Else
                                EcritureTableau5.Write("0" + Hexa)
                            End If
                        Next X

                        EcritureTableau5.WriteLine()
                        EcritureTableau5.Close()
                    End If


                    '6
                    ReDim ligne6(128, 64)
                    ' Page 6 is rows 40 to 47, packed with row 40 as bit 0 and row 47 as bit 7.
                    ReDim Chaine6(128)
                    EcritureTableau6 = New StreamWriter(CheminFichierbin6, True)
                    Image = DirectCast(PictureBox1.Image, Bitmap)
                    If PictureBox1.Image.Width = 128 Then
                        For Y = 40 To 47
                            For X = 0 To 127
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne6(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne6(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 40
                        For X = 0 To 127
                            Poids = ligne6(X, 40) + ligne6(X, 41) * 2 + ligne6(X, 42) * 4 + ligne6(X, 43) * 8 + ligne6(X, 44) * 16 + ligne6(X, 45) * 32 + ligne6(X, 46) * 64 + ligne6(X, 47) * 128
                            Hexa = Hex(Poids)
                            Chaine6(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau6.Write(Hexa)
                            Else
                                EcritureTableau6.Write("0" + Hexa)
                            End If
                        Next X

                        EcritureTableau6.WriteLine()
                        EcritureTableau6.Close()
                    Else
                        For Y = 40 To 47
                            For X = 0 To 95
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne6(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne6(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 40
                        For X = 0 To 95
                            Poids = ligne6(X, 40) + ligne6(X, 41) * 2 + ligne6(X, 42) * 4 + ligne6(X, 43) * 8 + ligne6(X, 44) * 16 + ligne6(X, 45) * 32 + ligne6(X, 46) * 64 + ligne6(X, 47) * 128
                            Hexa = Hex(Poids)
                            Chaine6(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau6.Write(Hexa)
                            Else
                                EcritureTableau6.Write("0" + Hexa)
                            End If
                        Next X

                        EcritureTableau6.WriteLine()
                        EcritureTableau6.Close()
                    End If


                    '7
                    ReDim ligne7(128, 64)
                    ' Page 7 is rows 48 to 55, packed with row 48 as bit 0 and row 55 as bit 7.
                    ReDim Chaine7(128)
                    EcritureTableau7 = New StreamWriter(CheminFichierbin7, True)
                    Image = DirectCast(PictureBox1.Image, Bitmap)
                    If PictureBox1.Image.Width = 128 Then
                        For Y = 48 To 55
                            For X = 0 To 127
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne7(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne7(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 48
                        For X = 0 To 127
                            Poids = ligne7(X, 48) + ligne7(X, 49) * 2 + ligne7(X, 50) * 4 + ligne7(X, 51) * 8 + ligne7(X, 52) * 16 + ligne7(X, 53) * 32 + ligne7(X, 54) * 64 + ligne7(X, 55) * 128
                            Hexa = Hex(Poids)
                            Chaine7(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau7.Write(Hexa)
                            Else
                                EcritureTableau7.Write("0" + Hexa)
                            End If
                        Next X

                        EcritureTableau7.WriteLine()
                        EcritureTableau7.Close()
                    Else
                        For Y = 48 To 55
                            For X = 0 To 95
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne7(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne7(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 48
                        For X = 0 To 95
                            Poids = ligne7(X, 48) + ligne7(X, 49) * 2 + ligne7(X, 50) * 4 + ligne7(X, 51) * 8 + ligne7(X, 52) * 16 + ligne7(X, 53) * 32 + ligne7(X, 54) * 64 + ligne7(X, 55) * 128
                            Hexa = Hex(Poids)
                            Chaine7(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau7.Write(Hexa)
                            Else
                                EcritureTableau7.Write("0" + Hexa)
                            End If
                        Next X

                        EcritureTableau7.WriteLine()
                        EcritureTableau7.Close()
                    End If


                    '8
                    ReDim ligne8(128, 64)
                    ' Page 8 is rows 56 to 63, the last band. Rows from 64 down are never read, so
                    ' a taller bitmap is cut off after row 63.
                    ReDim Chaine8(128)
                    EcritureTableau8 = New StreamWriter(CheminFichierbin8, True)
                    Image = DirectCast(PictureBox1.Image, Bitmap)
                    If PictureBox1.Image.Width = 128 Then
                        For Y = 56 To 63
                            For X = 0 To 127
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne8(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne8(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 56
                        For X = 0 To 127
                            ' Example: a column lit on all eight rows 56 to 63 gives 255, written
                            ' "FF". A column with none of them lit gives 0, written "00".
                            Poids = ligne8(X, 56) + ligne8(X, 57) * 2 + ligne8(X, 58) * 4 + ligne8(X, 59) * 8 + ligne8(X, 60) * 16 + ligne8(X, 61) * 32 + ligne8(X, 62) * 64 + ligne8(X, 63) * 128
                            Hexa = Hex(Poids)
                            Chaine8(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau8.Write(Hexa)
                            Else
                                EcritureTableau8.Write("0" + Hexa)
                            End If
                        Next X
                        EcritureTableau8.WriteLine()
                        EcritureTableau8.Close()
                    Else
                        For Y = 56 To 63
                            For X = 0 To 95
                                CouleurPixel = Image.GetPixel(X, Y)
                                Couleur = CouleurPixel.R & CouleurPixel.G & CouleurPixel.B
                                If Couleur = "255255255" Then
                                    ligne8(X, Y) = 0
                                ElseIf Couleur <> "255255255" Then
                                    ligne8(X, Y) = 1
                                End If
                            Next X
                        Next Y
                        Y = 56
                        For X = 0 To 95
                            Poids = ligne8(X, 56) + ligne8(X, 57) * 2 + ligne8(X, 58) * 4 + ligne8(X, 59) * 8 + ligne8(X, 60) * 16 + ligne8(X, 61) * 32 + ligne8(X, 62) * 64 + ligne8(X, 63) * 128
                            Hexa = Hex(Poids)
                            Chaine8(X) = Hexa
                            If Hexa.Length = 2 Then
                                EcritureTableau8.Write(Hexa)
                            Else
                                EcritureTableau8.Write("0" + Hexa)
                            End If
                        Next X
                        EcritureTableau8.WriteLine()
                        ' At this point all eight tableau files hold this image's bands, and
                        ' Chaine1 to Chaine8 hold the same values in memory. The sending below
                        ' reads only the arrays, not the files.
                        EcritureTableau8.Close()
                    End If


                    ' The port is set up again before each image, with the same rules as at the
                    ' start.
                    If port.Text = "COM1" Then
                        PortSelectionné = 1
                    ElseIf port.Text = "COM2" Then
                        PortSelectionné = 2
                    ElseIf port.Text = "COM3" Then
                        PortSelectionné = 3
                    ElseIf port.Text = "COM4" Then
                        PortSelectionné = 4
                    End If
                    Try
                        MSComm2.CommPort = PortSelectionné
                        MSComm2.Settings = "38400,N,8,1"
                        MSComm2.RThreshold = 1
                    Catch Exception

                    End Try


                    ' Errors inside this Try, such as a port that cannot be opened, are handled by
                    ' its own Catch. That Catch shows a message and does not leave the image loop.
                    Try

                        ' Each image opens the port, runs its own connect, header, eight pages and
                        ' disconnect, then closes the port again. The display must echo "connect"
                        ' followed by a carriage return before anything else is sent.
                        MSComm2.PortOpen = True
                        ' "connect" is sent with no line end, while the reply must end with a
                        ' carriage return. The comparison further down needs the reply to be
                        ' exactly "connect" followed by CR.
                        MSComm2.Output = "connect"
                        ' Reception is cleared before each wait, so a reply can only match when it
                        ' holds the answer to the last command alone. HeureDebut marks the start
                        ' of this wait for the timeout.
                        Reception = ""
                        TimeOutVariable = 0
                        HeureDebut = Now
                        ' InStr returns 0 until a CR arrives and its position after that. Or is
                        ' applied bitwise to that number and to the Boolean from the timeout test.
                        ' The result is zero only when no CR has arrived and the timeout has not
                        ' passed; anything else ends the loop.
                        Do
                            ' The wait polls Input repeatedly, and DoEvents lets the form repaint
                            ' and handle events in the meantime.
                            System.Windows.Forms.Application.DoEvents()
                            ' DateDiff in seconds counts whole second boundaries crossed since
                            ' HeureDebut. So the test against 100 gives up after roughly 101
                            ' seconds without a CR.
                            TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                            ' Input returns whatever has arrived since the last read, so the reply
                            ' is built up piece by piece. Any bytes that come after the CR in the
                            ' same read stay in Reception and make the exact comparisons below
                            ' fail.
                            Reception = Reception + MSComm2.Input
                        Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                        ' The timeout is checked before the reply is compared, because at this
                        ' point Reception may hold a partial reply with no CR.
                        If TimeOutVariable > 100 Then
                            MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                            ' Reading until InBufferCount is 0 empties the receive buffer before
                            ' the port is closed.
                            Do While Not MSComm2.InBufferCount = 0
                                Purge = Purge + MSComm2.Input
                            Loop
                            MSComm2.PortOpen = False
                            Attente(100)
                            ' A timeout leaves the image loop with Exit For, so no later image is
                            ' sent. Control goes on to the final pause and the "Traitement
                            ' terminé" message.
                            Exit For
                        ElseIf Reception = "connect" + vbCr Then

                            ' The frame number is always two digits: image 7 sends "trame__07w00",
                            ' image 12 sends "trame__12w00".
                            If I < 10 Then
                                ' The header ends in "w00" and carries no line end, unlike the
                                ' page frames, which end with CR LF.
                                MSComm2.Output = "trame__0" + CStr(I) + "w00"
                            Else
                                MSComm2.Output = "trame__" + CStr(I) + "w00"
                            End If
                            ' The same wait is repeated for the header echo, with a fresh timer
                            ' and an empty Reception.
                            Reception = ""
                            TimeOutVariable = 0
                            HeureDebut = Now
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                Reception = Reception + MSComm2.Input
                            Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                            ' A timeout on the header echo stops all remaining images through Exit
                            ' For, just like a timeout on connect.
                            If TimeOutVariable > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Exit For
                            ElseIf Reception = "trame__" + CStr(I) + "w00" + vbCr Or Reception = "trame__0" + CStr(I) + "w00" + vbCr Then
                                ' Attente(100) is called between the accepted echo and the next
                                ' frame. The same call follows each page echo below and the last
                                ' one before disconnect.
                                Attente(100)
                                'envoi du tableau 1
                                If I < 10 Then
                                    ' A page frame is the header, the column pairs and CR LF. For
                                    ' image 7 at 128 columns, "trame__07w10" plus 256 hex
                                    ' characters plus CR LF makes 12 + 256 + 2 = 270 characters;
                                    ' at 96 columns it is 206.
                                    MSComm2.Output = "trame__0" + CStr(I) + "w" + "1" + "0"
                                Else
                                    MSComm2.Output = "trame__" + CStr(I) + "w" + "1" + "0"
                                End If

                                ' The column count sent follows the same width test as the
                                ' conversion, so the page carries 128 or 96 pairs.
                                If PictureBox1.Image.Width = 128 Then
                                    For K = 0 To 127
                                        ' Chaine1 holds the unpadded Hex text, so a single digit
                                        ' is padded here. The bytes sent match the line written to
                                        ' tableau1.
                                        If Chaine1(K).Length = 2 Then
                                            ' Each pair goes out through its own Output
                                            ' assignment, so a page takes 128 or 96 writes before
                                            ' the closing CR LF.
                                            MSComm2.Output = Chaine1(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine1(K)
                                        End If
                                    Next K
                                    ' CR LF closes the page frame after the last pair.
                                    MSComm2.Output = vbCrLf
                                Else
                                    For K = 0 To 95
                                        If Chaine1(K).Length = 2 Then
                                            MSComm2.Output = Chaine1(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine1(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                ' Any reply other than the two accepted echoes ends this image.
                                ' Pages not yet sent are dropped, the port is closed, and Continue
                                ' For moves to the next image number, which starts again with
                                ' connect.
                                MsgBox("problème de communication")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Continue For
                            End If

                            ' The display confirms a page by echoing its header, "w10" for page 1
                            ' up to "w80" for page 8. Only that echo lets the next page go out, so
                            ' pages reach the display in order 1 to 8.
                            Reception = ""
                            TimeOutVariable = 0
                            HeureDebut = Now
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                Reception = Reception + MSComm2.Input
                            Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                            ' A timeout while waiting for a page echo ends the whole loop through
                            ' Exit For, even though earlier pages of this image were already sent.
                            If TimeOutVariable > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Exit For
                            ElseIf Reception = "trame__" + CStr(I) + "w10" + vbCr Or Reception = "trame__0" + CStr(I) + "w10" + vbCr Then
                                Attente(100)
                                'envoi le tableau2
                                If I < 10 Then
                                    ' Page 2 goes out with header "w20" only after the "w10" echo
                                    ' of page 1. Its own echo must then be "w20".
                                    MSComm2.Output = "trame__0" + CStr(I) + "w" + "2" + "0"
                                Else
                                    MSComm2.Output = "trame__" + CStr(I) + "w" + "2" + "0"
                                End If

                                If PictureBox1.Image.Width = 128 Then
                                    For K = 0 To 127
                                        ' The same padding as for page 1 keeps every column at two
                                        ' characters on the wire.
                                        If Chaine2(K).Length = 2 Then
                                            MSComm2.Output = Chaine2(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine2(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                Else
                                    For K = 0 To 95
                                        If Chaine2(K).Length = 2 Then
                                            MSComm2.Output = Chaine2(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine2(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                ' After a wrong echo the port is closed before moving on, so the
                                ' next image opens it afresh with its own connect.
                                MsgBox("problème de communication")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Continue For
                            End If

                            Reception = ""
                            TimeOutVariable = 0
                            HeureDebut = Now
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                Reception = Reception + MSComm2.Input
                            Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                            If TimeOutVariable > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Exit For
                            ElseIf Reception = "trame__" + CStr(I) + "w20" + vbCr Or Reception = "trame__0" + CStr(I) + "w20" + vbCr Then
                                Attente(100)
                                'envoie du tableau3
                                If I < 10 Then
                                    ' The page 3 header is "w30". It is sent only after the
                                    ' display echoed "w20".
                                    MSComm2.Output = "trame__0" + CStr(I) + "w" + "3" + "0"
                                Else
                                    MSComm2.Output = "trame__" + CStr(I) + "w" + "3" + "0"
                                End If

                                If PictureBox1.Image.Width = 128 Then
                                    For K = 0 To 127
                                        If Chaine3(K).Length = 2 Then
                                            MSComm2.Output = Chaine3(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine3(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                Else
                                    For K = 0 To 95
                                        If Chaine3(K).Length = 2 Then
                                            MSComm2.Output = Chaine3(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine3(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                MsgBox("problème de communication")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Continue For
                            End If

                            Reception = ""
                            TimeOutVariable = 0
                            HeureDebut = Now
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                Reception = Reception + MSComm2.Input
                            Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                            If TimeOutVariable > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Exit For
                            ElseIf Reception = "trame__" + CStr(I) + "w30" + vbCr Or Reception = "trame__0" + CStr(I) + "w30" + vbCr Then
                                Attente(100)
                                'envoie du tableau4
                                If I < 10 Then
                                    ' The page 4 header is "w40", sent after the "w30" echo.
                                    MSComm2.Output = "trame__0" + CStr(I) + "w" + "4" + "0"
                                Else
                                    MSComm2.Output = "trame__" + CStr(I) + "w" + "4" + "0"
                                End If

                                If PictureBox1.Image.Width = 128 Then
                                    For K = 0 To 127
                                        If Chaine4(K).Length = 2 Then
                                            MSComm2.Output = Chaine4(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine4(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                Else
                                    For K = 0 To 95
                                        If Chaine4(K).Length = 2 Then
                                            MSComm2.Output = Chaine4(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine4(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                MsgBox("problème de communication")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Continue For
                            End If

                            Reception = ""
                            TimeOutVariable = 0
                            HeureDebut = Now
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                Reception = Reception + MSComm2.Input
                            Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                            If TimeOutVariable > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Exit For
                            ElseIf Reception = "trame__" + CStr(I) + "w40" + vbCr Or Reception = "trame__0" + CStr(I) + "w40" + vbCr Then
                                Attente(100)
                                'envoie du tableau5
                                If I < 10 Then
                                    ' The page 5 header is "w50", sent after the "w40" echo.
                                    MSComm2.Output = "trame__0" + CStr(I) + "w" + "5" + "0"
                                Else
                                    MSComm2.Output = "trame__" + CStr(I) + "w" + "5" + "0"
                                End If

                                If PictureBox1.Image.Width = 128 Then
                                    For K = 0 To 127
                                        If Chaine5(K).Length = 2 Then
                                            MSComm2.Output = Chaine5(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine5(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                Else
                                    For K = 0 To 95
                                        If Chaine5(K).Length = 2 Then
                                            MSComm2.Output = Chaine5(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine5(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                MsgBox("problème de communication")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Continue For
                            End If

                            Reception = ""
                            TimeOutVariable = 0
                            HeureDebut = Now
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                Reception = Reception + MSComm2.Input
                            Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                            If TimeOutVariable > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Exit For
                            ElseIf Reception = "trame__" + CStr(I) + "w50" + vbCr Or Reception = "trame__0" + CStr(I) + "w50" + vbCr Then
                                Attente(100)
                                If I < 10 Then
                                    ' The page 6 header is "w60", sent after the "w50" echo.
                                    MSComm2.Output = "trame__0" + CStr(I) + "w" + "6" + "0"
                                Else
                                    MSComm2.Output = "trame__" + CStr(I) + "w" + "6" + "0"
                                End If

                                If PictureBox1.Image.Width = 128 Then
                                    For K = 0 To 127
                                        If Chaine6(K).Length = 2 Then
                                            MSComm2.Output = Chaine6(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine6(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                Else
                                    For K = 0 To 95
                                        If Chaine6(K).Length = 2 Then
                                            MSComm2.Output = Chaine6(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine6(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                MsgBox("problème de communication")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Continue For
                            End If

                            Reception = ""
                            TimeOutVariable = 0
                            HeureDebut = Now
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                Reception = Reception + MSComm2.Input
                            Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                            If TimeOutVariable > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Exit For
                            ElseIf Reception = "trame__" + CStr(I) + "w60" + vbCr Or Reception = "trame__0" + CStr(I) + "w60" + vbCr Then
                                Attente(100)
                                If I < 10 Then
                                    ' The page 7 header is "w70", sent after the "w60" echo.
                                    MSComm2.Output = "trame__0" + CStr(I) + "w" + "7" + "0"
                                Else
                                    MSComm2.Output = "trame__" + CStr(I) + "w" + "7" + "0"
                                End If

                                If PictureBox1.Image.Width = 128 Then
                                    For K = 0 To 127
                                        If Chaine7(K).Length = 2 Then
                                            MSComm2.Output = Chaine7(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine7(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                Else
                                    For K = 0 To 95
                                        If Chaine7(K).Length = 2 Then
                                            MSComm2.Output = Chaine7(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine7(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                MsgBox("problème de communication")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Continue For
                            End If

                            Reception = ""
                            TimeOutVariable = 0
                            HeureDebut = Now
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                Reception = Reception + MSComm2.Input
                            Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                            If TimeOutVariable > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Exit For
                            ElseIf Reception = "trame__" + CStr(I) + "w70" + vbCr Or Reception = "trame__0" + CStr(I) + "w70" + vbCr Then
                                Attente(100)
                                If I < 10 Then
                                    ' The page 8 header is "w80". It is the last page and is sent
                                    ' after the "w70" echo.
                                    MSComm2.Output = "trame__0" + CStr(I) + "w" + "8" + "0"
                                Else
                                    MSComm2.Output = "trame__" + CStr(I) + "w" + "8" + "0"
                                End If

                                If PictureBox1.Image.Width = 128 Then
                                    For K = 0 To 127
                                        If Chaine8(K).Length = 2 Then
                                            MSComm2.Output = Chaine8(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine8(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                Else
                                    For K = 0 To 95
                                        If Chaine8(K).Length = 2 Then
                                            MSComm2.Output = Chaine8(K)
                                        Else
                                            MSComm2.Output = "0" + Chaine8(K)
                                        End If
                                    Next K
                                    MSComm2.Output = vbCrLf
                                End If
                            Else
                                MsgBox("problème de communication")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Continue For
                            End If


                            ' This wait is for the echo of page 8. Only after "w80" comes back is
                            ' the display asked to disconnect.
                            Reception = ""
                            TimeOutVariable = 0
                            HeureDebut = Now
                            Do
                                System.Windows.Forms.Application.DoEvents()
                                TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                Reception = Reception + MSComm2.Input
                            Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                            If TimeOutVariable > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                                Exit For
                            ElseIf Reception = "trame__" + CStr(I) + "w80" + vbCr Or Reception = "trame__0" + CStr(I) + "w80" + vbCr Then
                                ' The pause separates the last page echo from the disconnect
                                ' command, as it does before every page.
                                Attente(100)
                                'deconnect la connection
                                MSComm2.Output = "disconn"
                                ' The disconnect reply is awaited with the same roughly 101-second
                                ' limit as the other steps.
                                Reception = ""
                                TimeOutVariable = 0
                                HeureDebut = Now
                                Do
                                    System.Windows.Forms.Application.DoEvents()
                                    TimeOutVariable = DateDiff(DateInterval.Second, CDate(HeureDebut), Now)
                                    Reception = Reception + MSComm2.Input
                                Loop Until InStr(Reception, vbCr) Or TimeOutVariable > 100
                                ' A timeout here does not leave the loop. The message is shown,
                                ' the answer then fails the comparison below, the port is closed
                                ' with a second message, and the next image is tried.
                                If TimeOutVariable > 100 Then
                                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                End If

                                ' Only an exact "disconn" plus carriage return counts as a clean
                                ' end. The port is closed in both branches before the next image
                                ' starts.
                                If Reception = "disconn" + vbCr Then
                                    ' After a clean disconnect the receive buffer is emptied and
                                    ' the port closed before the next image number is tried.
                                    Do Until MSComm2.InBufferCount = 0
                                        Purge = Purge + MSComm2.Input
                                    Loop
                                    MSComm2.PortOpen = False
                                    Attente(100)
                                Else
                                    Do While Not MSComm2.InBufferCount = 0
                                        Purge = Purge + MSComm2.Input
                                    Loop
                                    MSComm2.PortOpen = False
                                    Attente(100)
                                    ' The message is shown only after the port is closed, so the
                                    ' port is already released while the user reads it.
                                    MsgBox("Problème de déconnexion")
                                End If
                            Else
                                ' A wrong echo for page 8 also closes the port. No Continue For is
                                ' needed here because nothing else for this image follows.
                                MsgBox("problème de communication")
                                Do While Not MSComm2.InBufferCount = 0
                                    Purge = Purge + MSComm2.Input
                                Loop
                                MSComm2.PortOpen = False
                                Attente(100)
                            End If
                        Else
                            ' The display did not echo "connect". The port is closed and the loop
                            ' carries on with the next image instead of stopping.
                            Do While Not MSComm2.InBufferCount = 0
                                Purge = Purge + MSComm2.Input
                            Loop
                            MSComm2.PortOpen = False
                            Attente(100)
                            ' As with the disconnect message, this appears only after the port is
                            ' closed and Attente has run.
                            MsgBox("Vérifier que le câble série soit bien branché")
                        End If
                    Catch ex As Exception
                        Do While Not MSComm2.InBufferCount = 0
                            Purge = Purge + MSComm2.Input
                        Loop
                        MsgBox("Veuillez vérifier que le port sélectionné est disponible")
                    End Try
                End If
            Next I
            ' This runs whether every image was sent or the loop stopped early on a timeout, so
            ' "Traitement terminé" does not mean every image reached the display.
            Attente(800)
            ' The receive buffer is emptied once more, so no late reply is left behind in the
            ' control after the run.
            Do While Not MSComm2.InBufferCount = 0
                Purge = Purge + MSComm2.Input
            Loop
            Attente(100)
            MsgBox("Traitement terminé")
        Catch ex As Exception
            ' No more images are converted or sent after this Catch. Its message is followed by
            ' the re-enabling below, just like the normal path.
            Do While Not MSComm2.InBufferCount = 0
                Purge = Purge + MSComm2.Input
            Loop
            MsgBox("Veuillez vérifier que le port sélectionné est disponible")
        End Try
        ' Controls are re-enabled after both the normal path and the outer Catch, so the form
        ' becomes usable again after a failure.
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
        'reactive tous les menus de la ihm
        MenuItem1.Enabled = True
        MenuItem8.Enabled = True
        MenuItem13.Enabled = True
        ' MenuItem9, MenuItem10, MenuItem4, MenuItem5 and MenuItem11 were not changed at the start
        ' of this handler. Setting them here leaves them enabled, whatever state they had before.
        MenuItem9.Enabled = True
        MenuItem10.Enabled = True
        MenuItem4.Enabled = True
        MenuItem5.Enabled = True
        MenuItem11.Enabled = True
        'reactive tous les boutons de la barre de commande dans le rdc
        echange.Enabled = True
        ' The command bar buttons turned off at the start are turned back on last.
        ascenseur.Enabled = True
        ascensup.Enabled = True
        ascensdown.Enabled = True
    End Sub

End Class
