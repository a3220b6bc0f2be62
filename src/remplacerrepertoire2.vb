' Replaces the image set in the folder typed into nomconfig2 with one read over a serial port from
' the display, then opens a new Menu_General window on that folder. The OK handler first deletes
' the folder's numbered .bmp pairs, its .ini file and 0.bmp. Then, for each of up to 55 screen
' numbers between 1 and 77, it requests eight bands of pixel data and appends each band as hex
' text to one of eight scratch .bin files. Those bands are decoded into a 128 x 64 bitmap,
' enlarged threefold to 384 x 192, and saved as i.bmp and i+.bmp. Afterwards the .ini file and
' 0.bmp, plus a default 1.bmp and 1+.bmp when screen 1 is missing, are copied from the install
' folder. Both handlers end the same way: load image 1 (or 0.bmp) into a new Menu_General, set its
' control states, hide this form and show that window.
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Each handler builds its own new Menu_General instance and shows it; this form keeps no fields of
''' its own between clicks, and everything it passes on goes through the text of nomconfig2.
''' </summary>
Public Class remplacerrepertoire2

    ''' <summary>
    ''' Leaves the folder's files as they are: it only points a new Menu_General at the folder named
    ''' in nomconfig2, shows image 1 from it and swaps this form for that window.
    ''' </summary>
    Private Sub Cancelbutton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancelbutton2.Click
        Dim resdir As String
        Dim resdir1 As String
        Dim resdir2 As String
        Dim menugeneralvar As New Menu_General

        ' 1.bmp is the 128 x 64 view and 1+.bmp its 384 x 192 enlargement, as the OK handler saves
        ' them; 0.bmp is the fallback that the OK handler copies from the install folder.
        resdir = nomconfig2.Text & "\1.bmp"
        resdir2 = nomconfig2.Text & "\1+.bmp"
        resdir1 = nomconfig2.Text & "\0.bmp"

        ' This handler leaves all eleven of these controls enabled, whereas the OK handler
        ' disables every one of them except newbuton again after showing its window.
        menugeneralvar.ascensdown.Enabled = True
        menugeneralvar.ascensup.Enabled = True
        menugeneralvar.ascenseur.Enabled = True
        menugeneralvar.newbuton.Enabled = True
        menugeneralvar.editbuton.Enabled = True
        menugeneralvar.downloadbuton.Enabled = True
        menugeneralvar.downloadbutontot.Enabled = True
        menugeneralvar.uploadbuton.Enabled = True
        menugeneralvar.uploadbutontot.Enabled = True
        menugeneralvar.importimage.Enabled = True
        menugeneralvar.settingsbuton.Enabled = True

        ' When 1.bmp and 1+.bmp exist they are loaded; Image.FromFile throws on an absent file,
        ' so when either is absent, 0.bmp is loaded into both boxes.
        If System.IO.File.Exists(resdir) And System.IO.File.Exists(resdir2) Then

            menugeneralvar.chemindossier.Text = nomconfig2.Text
            menugeneralvar.ImagePrincipale.Image = Nothing
            menugeneralvar.PictureBox1.Image = Nothing
            menugeneralvar.ImagePrincipale.Image = Image.FromFile(resdir2)
            menugeneralvar.PictureBox1.Image = Image.FromFile(resdir)
            menugeneralvar.CheckBox1.Checked = True
            menugeneralvar.Etage.Text = "Image 01"
        Else

            menugeneralvar.chemindossier.Text = nomconfig2.Text
            menugeneralvar.ImagePrincipale.Image = Nothing
            menugeneralvar.PictureBox1.Image = Nothing
            menugeneralvar.ImagePrincipale.Image = Image.FromFile(resdir1)
            menugeneralvar.PictureBox1.Image = Image.FromFile(resdir1)
            menugeneralvar.CheckBox1.Checked = True
            menugeneralvar.Etage.Text = "Image 01"

        End If

        ' Setting Visible to False only hides this form; it is not closed or disposed, so
        ' nomconfig2 keeps its text.
        Me.Visible = False
        menugeneralvar.Visible = True

        'réaffichage de la frame principale 'Image 01'
        menugeneralvar.Etage.Text = "Image 01"
    End Sub

    ''' <summary>
    ''' Runs the whole replacement in one blocking pass on the UI thread, kept responsive only by
    ''' the Application.DoEvents calls inside each wait loop. Order matters: the folder is emptied
    ''' first; each screen's scratch files are then cleared, filled from the port and decoded; the
    ''' .ini and 0.bmp copies come last because File.Copy without overwrite needs their destinations
    ''' gone. A timeout anywhere leaves the screen loop at once but still reaches those copies and
    ''' the final window setup.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles OkButton.Click


        'nouvelle variable
        Dim i As Integer
        'création de l'objet repertoireparam1
        Dim repertoireparam1 As String
        Dim comp_nom_prog As String
        Dim Repertoireprogfichier As String
        Dim Repertoireprogfichierxp As String


        '************************gestion dossiers fichiers programme*****************************************************

        'recherche du nom de directoire d'installation Windows dans C:\ 
        Repertoireprogfichierxp = "Program Files"
        ' Both names hold the same text, so whichever branch the OS test below takes,
        ' comp_nom_prog becomes Program Files, and every install path built from it starts with
        ' C:\Program Files\.
        Repertoireprogfichier = "Program Files"
        'recherche du type d'OS Windows nt 5.1 ou autre
        Dim langage As String
        ' Only the first 24 characters of OSVersion.ToString are compared, which is exactly the
        ' length of the literal, so any text that starts with that version, whatever follows it,
        ' matches the test.
        langage = Environment.OSVersion.ToString
        'recherche du nom de directoire d'imstallation Windows dans C:\ 
        If Mid(langage, 1, 24) = "Microsoft Windows NT 5.1" Then
            comp_nom_prog = Repertoireprogfichierxp
        Else
            comp_nom_prog = Repertoireprogfichier
        End If

        '**************************************************************************************************************

        'création de l'instance menugeneralvar de la classe Menu_General()
        Dim menugeneralvar As New Menu_General()


        'remplacer le répertoire, ça éfface la totalité et réinitialise avec image 1 et 1+

        'effacement image image 01-77 :

        OkButton.Enabled = False
        ' Both buttons stay disabled until the end of this handler because the wait loops call
        ' Application.DoEvents, which would otherwise let another click on OK or Cancel run a
        ' handler in the middle of the transfer.
        Cancelbutton2.Enabled = False

        i = 1
        ' This removes both sizes of every screen file 1-77 from the folder. SolriRen.ini and
        ' 0.bmp can only be found on the first pass; later passes find nothing to delete.
        Do While i <= 77


            ' Screen files are named without padding, so i = 7 gives 7.bmp and 7+.bmp, whereas the
            ' serial frames below pad the same number to two digits.
            If System.IO.File.Exists(nomconfig2.Text & "\" & i & ".bmp") = True Then
                System.IO.File.Delete(nomconfig2.Text & "\" & i & ".bmp")
            End If

            If System.IO.File.Exists(nomconfig2.Text & "\" & i & "+.bmp") = True Then
                System.IO.File.Delete(nomconfig2.Text & "\" & i & "+.bmp")
            End If

            If System.IO.File.Exists(nomconfig2.Text & "\" & "SolriRen.ini") = True Then
                System.IO.File.Delete(nomconfig2.Text & "\" & "SolriRen.ini")
            End If


            If System.IO.File.Exists(nomconfig2.Text & "\" & "0.bmp") = True Then
                System.IO.File.Delete(nomconfig2.Text & "\" & "0.bmp")
            End If

            i = i + 1
        Loop

        ' The second pass walks the screen numbers again, this time reading each one from the
        ' port; it ends when i becomes 78, with i advanced both by the skip tests at the top and
        ' by the increment at the bottom.
        i = 1

        Do Until i = 77 + 1

            ' These tests run in ascending order and each sees the value left by the one before,
            ' so a run of skipped numbers is passed in one go: i = 57 becomes 58, then 59, and so
            ' on until the test for 69 leaves 70. The skipped numbers are 20, 42-43, 49-50, 52-55
            ' and 57-69, 22 in all, which leaves 55 screens to read. Their files were deleted by
            ' the first loop and are not recreated. A new skip must be inserted in order, or a
            ' number reached through an earlier skip will not be caught.
            If i = 20 Then
                i = i + 1
            End If

            If i = 42 Then
                i = i + 1
            End If

            If i = 43 Then
                i = i + 1
            End If


            If i = 49 Then
                i = i + 1
            End If

            If i = 50 Then
                i = i + 1
            End If

            If i = 52 Then
                i = i + 1
            End If

            If i = 53 Then
                i = i + 1
            End If

            If i = 54 Then
                i = i + 1
            End If

            If i = 55 Then
                i = i + 1
            End If

            If i = 57 Then
                i = i + 1
            End If

            If i = 58 Then
                i = i + 1
            End If

            If i = 59 Then
                i = i + 1
            End If

            If i = 60 Then
                i = i + 1
            End If

            If i = 61 Then
                i = i + 1
            End If

            If i = 62 Then
                i = i + 1
            End If

            If i = 63 Then
                i = i + 1
            End If

            If i = 64 Then
                i = i + 1
            End If

            If i = 65 Then
                i = i + 1
            End If

            If i = 66 Then
                i = i + 1
            End If

            If i = 67 Then
                i = i + 1
            End If

            If i = 68 Then
                i = i + 1
            End If

            If i = 69 Then
                i = i + 1
            End If


            Dim objet2 As System.Drawing.Bitmap

            Dim rep1 As String
            Dim rep2 As String
            Dim rep3 As String
            Dim rep4 As String
            Dim rep5 As String
            Dim rep6 As String
            Dim rep7 As String
            Dim rep8 As String

            ' Eight scratch files in the install folder, one per band of eight pixel rows:
            ' tableaurecup k holds the reply to request digit k and feeds rows 8(k-1) to 8k-1, so
            ' tableaurecup3 feeds rows 16-23.
            rep1 = "C:\" & comp_nom_prog & "\MELBENOR\SolriRen\tableaurecup1.bin"
            rep2 = "C:\" & comp_nom_prog & "\MELBENOR\SolriRen\tableaurecup2.bin"
            rep3 = "C:\" & comp_nom_prog & "\MELBENOR\SolriRen\tableaurecup3.bin"
            rep4 = "C:\" & comp_nom_prog & "\MELBENOR\SolriRen\tableaurecup4.bin"
            rep5 = "C:\" & comp_nom_prog & "\MELBENOR\SolriRen\tableaurecup5.bin"
            rep6 = "C:\" & comp_nom_prog & "\MELBENOR\SolriRen\tableaurecup6.bin"
            rep7 = "C:\" & comp_nom_prog & "\MELBENOR\SolriRen\tableaurecup7.bin"
            rep8 = "C:\" & comp_nom_prog & "\MELBENOR\SolriRen\tableaurecup8.bin"

            ' The scratch files are deleted at the start of every screen and the StreamWriters
            ' below open them in append mode, so when a file is decoded it holds only the current
            ' screen's line. File.Delete does nothing when the file is already absent.
            System.IO.File.Delete(rep1)
            System.IO.File.Delete(rep2)
            System.IO.File.Delete(rep3)
            System.IO.File.Delete(rep4)
            System.IO.File.Delete(rep5)
            System.IO.File.Delete(rep6)
            System.IO.File.Delete(rep7)
            System.IO.File.Delete(rep8)


            Dim repertoireparam2 As String
            Dim repertoireparam3 As String
            Dim chemind As String


            ' Target paths for this screen: the decoded 128 x 64 image is saved to i.bmp and its
            ' enlargement to i+.bmp at the end of the iteration.
            repertoireparam1 = nomconfig2.Text & "\" & i & ".bmp"
            repertoireparam2 = nomconfig2.Text & "\" & i & "+.bmp"
            repertoireparam3 = nomconfig2.Text & "\" & "0.bmp"


            '***** principe de base du soft sauvegarde déchargement télechargement  ******
            chemind = System.IO.Directory.GetCurrentDirectory()


            Dim ValStr(128) As String


            'Initialisation de menugeneralvar.MSComm2.portselectionné
            If menugeneralvar.port.Text = "COM1" Then
                menugeneralvar.PortSelectionné = 1
            ElseIf menugeneralvar.port.Text = "COM2" Then
                menugeneralvar.PortSelectionné = 2
            ElseIf menugeneralvar.port.Text = "COM3" Then
                menugeneralvar.PortSelectionné = 3
            ElseIf menugeneralvar.port.Text = "COM4" Then
                menugeneralvar.PortSelectionné = 4
            End If

            Try
                ' Any error while configuring the port is ignored here, and the transfer goes on
                ' to the next Try, which opens the port.
                menugeneralvar.MSComm2.CommPort = menugeneralvar.PortSelectionné
                ' MSComm settings string: 38400 baud, no parity, 8 data bits, 1 stop bit. The wait
                ' loops below poll Input directly rather than waiting for a receive event.
                menugeneralvar.MSComm2.Settings = "38400,N,8,1"
                menugeneralvar.MSComm2.RThreshold = 1

            Catch ex As Exception
            End Try

            ' One Try covers the whole exchange, from opening the port to the disconnect reply, so
            ' any exception skips the rest of that exchange for this screen.
            Try
                're_ouverture du CI

                ' envoi de la commande de connexion
                menugeneralvar.MSComm2.PortOpen = True
                ' The device must answer with connect followed by a carriage return; only that
                ' exact text passes the check after this wait.
                menugeneralvar.MSComm2.Output = "connect"


                ' initialisation de la chaîne de lecture
                Dim reading As Object
                Dim datatoread As Object
                Dim datato As Object
                ' lecture de la chaine reading   
                reading = ""
                Dim debut As Object
                Dim secondes As Object
                secondes = 0


                ' debut is taken once before the wait starts. Every later wait resets secondes and
                ' debut in the same way, so each reply gets its own 100-second budget.
                debut = Now

                ' Each wait polls the port in a busy loop and appends whatever Input returns. It
                ' stops once a carriage return appears anywhere in the text, or once more than 100
                ' seconds have passed. InStr returns the 1-based position of Chr(13), which is
                ' nonzero only when it is found, and the Or with the Boolean timeout test is
                ' nonzero when either condition holds.
                Do

                    'Pour les entrées : permet à Windows de gérer les
                    'évènements : saisie clavier par exemple
                    Application.DoEvents()

                    ' DateDiff with DateInterval.Second counts whole-second boundaries between
                    ' debut and now, so the timeout condition becomes true once that count reaches
                    ' 101.
                    secondes = DateDiff(DateInterval.Second, debut, Now())
                    reading = reading + menugeneralvar.MSComm2.Input


                Loop Until VB.InStr(reading, Chr(13)) Or (secondes > 100)

                ' The timeout is tested separately after the loop because the loop condition alone
                ' does not tell which reason ended it; on a timeout, any text already read is
                ' discarded.
                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    menugeneralvar.MSComm2.PortOpen = False
                    ' A timeout here leaves the outer screen loop, not only the wait. Every
                    ' remaining screen is abandoned and execution goes straight to copying
                    ' SolriRen.ini and 0.bmp. Each timeout check below behaves the same way.
                    Exit Do
                End If


                ' The echo must match exactly, with nothing before or after the carriage return.
                ' If it does not, the r00 and r10 exchanges are skipped without any message, but
                ' the r20 to r80 requests further down are still sent.
                If reading = "connect" + Chr(13) Then
                    ' Frames are trame__ followed by the two-digit screen number, r, the request
                    ' digit and 0: i = 7 gives trame__07r00 and i = 12 gives trame__12r00, 12
                    ' characters in both cases.
                    If i < 10 Then
                        menugeneralvar.MSComm2.Output = "trame__" + "0" + CStr(i) + "r" + "0" + "0"
                    Else
                        menugeneralvar.MSComm2.Output = "trame__" + CStr(i) + "r" + "0" + "0"
                    End If


                    ' lecture de la chaine reading2   
                    Dim reading2 As Object
                    ' lecture de la chaine reading   
                    reading2 = ""
                    secondes = 0

                    debut = Now


                    Do

                        'Pour les entrées : permet à Windows de gérer les
                        'évènements : saisie clavier par exemple
                        Application.DoEvents()
                        secondes = DateDiff(DateInterval.Second, debut, Now())

                        reading2 = reading2 + menugeneralvar.MSComm2.Input

                    Loop Until VB.InStr(reading2, Chr(13)) Or (secondes > 100)

                    If secondes > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        menugeneralvar.MSComm2.PortOpen = False
                        Exit Do
                    End If

                    ' Both padded and unpadded numbers are accepted in the echo, so for i = 7
                    ' either trame__07r00 or trame__7r00 followed by a carriage return passes; for
                    ' i of 10 or more the two forms are identical.
                    If reading2 = "trame__" + CStr(i) + "r" + "0" + "0" + Chr(13) Or reading2 = "trame__" + "0" + CStr(i) + "r" + "0" + "0" + Chr(13) Then
                        ' ON Wait tempo

                        Attente(100)

                        ' After the call to Attente, request digit 1 asks for the first band,
                        ' which is appended to tableaurecup1 and later decoded into rows 0-7.
                        If i < 10 Then
                            menugeneralvar.MSComm2.Output = "trame__" + "0" + CStr(i) + "r" + "1" + "0"
                        Else
                            menugeneralvar.MSComm2.Output = "trame__" + CStr(i) + "r" + "1" + "0"
                        End If

                        ' lecture de la chaine datatoread   
                        datatoread = ""
                        secondes = 0

                        debut = Now

                        Do

                            'Pour les entrées : permet à Windows de gérer les
                            'évènements : saisie clavier par exemple
                            Application.DoEvents()

                            secondes = DateDiff(DateInterval.Second, debut, Now())
                            datatoread = datatoread + menugeneralvar.MSComm2.Input

                        Loop Until VB.InStr(datatoread, Chr(13)) Or (secondes > 100)

                        If secondes > 100 Then
                            MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                            menugeneralvar.MSComm2.PortOpen = False
                            Exit Do
                        End If


                        ' on decoupe la sous-chaine de datatoread comprise entre 13 et 256
                        datato = Mid(datatoread, 13, 256)

                        '**********************creation du fichier txt valeurs 0-7 hexadecimales***************************

                        Dim FileLW As New System.IO.StreamWriter(rep1, True)
                        ' datato keeps the reply from its 13th character onwards, at most 256
                        ' characters, which is 128 two-digit hex pairs, one per pixel column; 12
                        ' is also the length of a request frame such as trame__07r10. Write
                        ' followed by WriteLine stores the pairs as one line.
                        FileLW.Write(datato)
                        FileLW.WriteLine()
                        ' Closing after each write flushes the line, so the decoding step further
                        ' down, which opens the same file, finds the complete line on disk.
                        FileLW.Close()

                    Else
                        ' On an echo mismatch the port is closed and nothing is written to
                        ' tableaurecup1 for this screen, so that file stays absent and its
                        ' decoding block is skipped.
                        MsgBox("problème de communication")
                        menugeneralvar.MSComm2.PortOpen = False
                    End If

                End If


                ' envoi de la commande de lecture des données pixels 8-15 sur l'afficheur LCD

                If i < 10 Then
                    ' This request and the later ones follow the same pattern with request digits
                    ' 2 to 8: send, wait for a carriage return, trim to 256 characters, append to
                    ' the next scratch file. They run whether or not the connect echo matched.
                    menugeneralvar.MSComm2.Output = "trame__" + "0" + CStr(i) + "r" + "2" + "0"
                Else
                    menugeneralvar.MSComm2.Output = "trame__" + CStr(i) + "r" + "2" + "0"
                End If


                ' lecture de la chaine datatoread   
                datatoread = ""
                secondes = 0

                debut = Now


                Do

                    'Pour les entrées : permet à Windows de gérer les
                    'évènements : saisie clavier par exemple
                    Application.DoEvents()

                    secondes = DateDiff(DateInterval.Second, debut, Now())
                    datatoread = datatoread + menugeneralvar.MSComm2.Input

                Loop Until VB.InStr(datatoread, Chr(13)) Or (secondes > 100)

                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    menugeneralvar.MSComm2.PortOpen = False
                    Exit Do
                End If


                ' on decoupe la sous-chaine de datatoread comprise entre 13 et 256
                datato = Mid(datatoread, 13, 256)

                '**********************creation du fichier txt valeurs 8-15 hexadecimales***************************

                Dim FileLW2 As New System.IO.StreamWriter(rep2, True)
                ' Band 2 goes to tableaurecup2 and will fill rows 8-15.
                FileLW2.Write(datato)
                FileLW2.WriteLine()
                FileLW2.Close()


                ' envoi de la commande de lecture des données pixels 16-23 sur l'afficheur LCD

                If i < 10 Then
                    menugeneralvar.MSComm2.Output = "trame__" + "0" + CStr(i) + "r" + "3" + "0"
                Else
                    menugeneralvar.MSComm2.Output = "trame__" + CStr(i) + "r" + "3" + "0"
                End If


                ' lecture de la chaine datatoread   
                datatoread = ""
                secondes = 0

                debut = Now


                Do

                    'Pour les entrées : permet à Windows de gérer les
                    'évènements : saisie clavier par exemple
                    Application.DoEvents()

                    secondes = DateDiff(DateInterval.Second, debut, Now())
                    datatoread = datatoread + menugeneralvar.MSComm2.Input
                Loop Until VB.InStr(datatoread, Chr(13)) Or (secondes > 100)

                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    menugeneralvar.MSComm2.PortOpen = False
                    Exit Do
                End If


                ' on decoupe la sous-chaine de datatoread comprise entre 13 et 256
                datato = Mid(datatoread, 13, 256)

                '**********************creation du fichier txt valeurs 16-23 hexadecimales***************************

                Dim FileLW3 As New System.IO.StreamWriter(rep3, True)
                ' Band 3 goes to tableaurecup3 and will fill rows 16-23.
                FileLW3.Write(datato)
                FileLW3.WriteLine()
                FileLW3.Close()


                ' envoi de la commande de lecture des données pixels 24-31 sur l'afficheur LCD

                If i < 10 Then
                    menugeneralvar.MSComm2.Output = "trame__" + "0" + CStr(i) + "r" + "4" + "0"
                Else
                    menugeneralvar.MSComm2.Output = "trame__" + CStr(i) + "r" + "4" + "0"
                End If

                ' lecture de la chaine datatoread   
                datatoread = ""
                secondes = 0
                debut = Now

                Do


                    'Pour les entrées : permet à Windows de gérer les
                    'évènements : saisie clavier par exemple
                    Application.DoEvents()

                    secondes = DateDiff(DateInterval.Second, debut, Now())
                    datatoread = datatoread + menugeneralvar.MSComm2.Input

                Loop Until VB.InStr(datatoread, Chr(13)) Or (secondes > 100)

                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    menugeneralvar.MSComm2.PortOpen = False
                    Exit Do
                End If


                ' on decoupe la sous-chaine de datatoread comprise entre 13 et 256
                datato = Mid(datatoread, 13, 256)

                '**********************creation du fichier txt valeurs 24-31 hexadecimales***************************

                Dim FileLW4 As New System.IO.StreamWriter(rep4, True)
                ' Band 4 goes to tableaurecup4 and will fill rows 24-31.
                FileLW4.Write(datato)
                FileLW4.WriteLine()
                FileLW4.Close()

                ' envoi de la commande de lecture des données pixels 32-39 sur l'afficheur LCD

                If i < 10 Then
                    menugeneralvar.MSComm2.Output = "trame__" + "0" + CStr(i) + "r" + "5" + "0"
                Else
                    menugeneralvar.MSComm2.Output = "trame__" + CStr(i) + "r" + "5" + "0"
                End If


                ' lecture de la chaine datatoread   
                datatoread = ""
                secondes = 0
                debut = Now


                Do

                    'Pour les entrées : permet à Windows de gérer les
                    'évènements : saisie clavier par exemple
                    Application.DoEvents()

                    secondes = DateDiff(DateInterval.Second, debut, Now())
                    datatoread = datatoread + menugeneralvar.MSComm2.Input

                Loop Until VB.InStr(datatoread, Chr(13)) Or (secondes > 100)

                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    menugeneralvar.MSComm2.PortOpen = False
                    Exit Do
                End If


                ' on decoupe la sous-chaine de datatoread comprise entre 13 et 256
                datato = Mid(datatoread, 13, 256)

                '**********************creation du fichier txt valeurs 32-39 hexadecimales***************************

                Dim FileLW5 As New System.IO.StreamWriter(rep5, True)
                ' Band 5 goes to tableaurecup5 and will fill rows 32-39.
                FileLW5.Write(datato)
                FileLW5.WriteLine()
                FileLW5.Close()

                ' envoi de la commande de lecture des données pixels 40-47 sur l'afficheur LCD

                If i < 10 Then
                    menugeneralvar.MSComm2.Output = "trame__" + "0" + CStr(i) + "r" + "6" + "0"
                Else
                    menugeneralvar.MSComm2.Output = "trame__" + CStr(i) + "r" + "6" + "0"
                End If


                ' lecture de la chaine datatoread   
                datatoread = ""
                secondes = 0
                debut = Now


                Do

                    'Pour les entrées : permet à Windows de gérer les
                    'évènements : saisie clavier par exemple
                    Application.DoEvents()


                    secondes = DateDiff(DateInterval.Second, debut, Now())
                    datatoread = datatoread + menugeneralvar.MSComm2.Input

                Loop Until VB.InStr(datatoread, Chr(13)) Or (secondes > 100)

                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    menugeneralvar.MSComm2.PortOpen = False
                    Exit Do
                End If


                ' on decoupe la sous-chaine de datatoread comprise entre 13 et 256
                datato = Mid(datatoread, 13, 256)

                '**********************creation du fichier txt valeurs 40-47 hexadecimales***************************

                Dim FileLW6 As New System.IO.StreamWriter(rep6, True)
                ' Band 6 goes to tableaurecup6 and will fill rows 40-47.
                FileLW6.Write(datato)
                FileLW6.WriteLine()
                FileLW6.Close()

                ' envoi de la commande de lecture des données pixels 48-55 sur l'afficheur LCD

                If i < 10 Then
                    menugeneralvar.MSComm2.Output = "trame__" + "0" + CStr(i) + "r" + "7" + "0"
                Else
                    menugeneralvar.MSComm2.Output = "trame__" + CStr(i) + "r" + "7" + "0"
                End If

                ' lecture de la chaine datatoread   
                datatoread = ""
                secondes = 0
                debut = Now


                Do

                    'Pour les entrées : permet à Windows de gérer les
                    'évènements : saisie clavier par exemple
                    Application.DoEvents()

                    secondes = DateDiff(DateInterval.Second, debut, Now())
                    datatoread = datatoread + menugeneralvar.MSComm2.Input

                Loop Until VB.InStr(datatoread, Chr(13)) Or (secondes > 100)

                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    menugeneralvar.MSComm2.PortOpen = False
                    Exit Do
                End If

                ' on decoupe la sous-chaine de datatoread comprise entre 13 et 256
                datato = Mid(datatoread, 13, 256)

                '**********************creation du fichier txt valeurs 48-55 hexadecimales***************************

                Dim FileLW7 As New System.IO.StreamWriter(rep7, True)
                ' Band 7 goes to tableaurecup7 and will fill rows 48-55.
                FileLW7.Write(datato)
                FileLW7.WriteLine()
                FileLW7.Close()

                ' envoi de la commande de lecture des données pixels 56-63 sur l'afficheur LCD

                If i < 10 Then
                    menugeneralvar.MSComm2.Output = "trame__" + "0" + CStr(i) + "r" + "8" + "0"
                Else
                    menugeneralvar.MSComm2.Output = "trame__" + CStr(i) + "r" + "8" + "0"
                End If

                ' lecture de la chaine datatoread   
                datatoread = ""
                secondes = 0

                debut = Now

                Do


                    'Pour les entrées : permet à Windows de gérer les
                    'évènements : saisie clavier par exemple
                    Application.DoEvents()

                    secondes = DateDiff(DateInterval.Second, debut, Now())
                    datatoread = datatoread + menugeneralvar.MSComm2.Input

                Loop Until VB.InStr(datatoread, Chr(13)) Or (secondes > 100)

                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    menugeneralvar.MSComm2.PortOpen = False
                    Exit Do
                End If

                ' on decoupe la sous-chaine de datatoread comprise entre 13 et 256
                datato = Mid(datatoread, 13, 256)

                '**********************creation du fichier txt valeurs 56-64 hexadecimales***************************

                Dim FileLW8 As New System.IO.StreamWriter(rep8, True)
                ' Band 8, the last, fills rows 56-63; eight bands of eight rows cover the 64-row
                ' height of the bitmap exactly.
                FileLW8.Write(datato)
                FileLW8.WriteLine()
                FileLW8.Close()

                ' fin de lecture

                ' envoi de la commande de déconnexion
                menugeneralvar.MSComm2.Output = "disconn"

                ' lecture de la chaine reading   
                reading = ""
                ' The disconn reply is checked like the connect reply. A timeout here still ends
                ' the screen loop even though all eight bands are already stored, so this screen
                ' is never decoded or saved as .bmp files.
                secondes = 0

                debut = Now

                Do

                    'Pour les entrées : permet à Windows de gérer les
                    'évènements : saisie clavier par exemple
                    Application.DoEvents()

                    secondes = DateDiff(DateInterval.Second, debut, Now())
                    reading = reading + menugeneralvar.MSComm2.Input

                Loop Until VB.InStr(reading, Chr(13)) Or (secondes > 100)

                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    menugeneralvar.MSComm2.PortOpen = False
                    Exit Do
                End If

                ' The port is closed in both branches; a mismatched reply only adds a message, and
                ' the screen is still decoded and saved.
                If reading = "disconn" + Chr(13) Then
                    menugeneralvar.MSComm2.PortOpen = False

                Else
                    menugeneralvar.MSComm2.PortOpen = False
                    MsgBox("Problème de déconnexion")

                End If

            Catch ex As Exception
                ' Any exception in the exchange lands here. The screen is then still decoded from
                ' whichever scratch files exist, so a partly failed transfer gives a partly drawn
                ' image.
                MsgBox("Veuillez vérifier que le mg.port sélectionné est disponible")
            End Try

            'creation d'objet bitmapblack (image noir des points noirs pixels)
            Dim bitmapblack As New System.Drawing.Bitmap(128, 64, Imaging.PixelFormat.Format32bppArgb)

            ' bitmapblack is created fresh for each screen, so no pixels carry over from the
            ' previous screen. Pixels never set keep their initial zero value, which the
            ' enlargement test below reads as not white, so a band whose file is missing comes out
            ' black.
            If System.IO.File.Exists(rep1) Then

                'creation de l'image noire 
                Dim compteur As Integer = -1
                Dim compteurtot As Integer
                compteurtot = 1
                ' The line holds 128 hex pairs: compteurtot steps through 1, 3, 5, ..., 255 while
                ' compteur counts pixel columns 0 to 127. The loop ends when compteurtot reaches
                ' 257.
                Do Until compteurtot > 255

                    compteur = compteur + 1

                    ' A new reader is opened for every pair, so each pass reads the file's first
                    ' line again; that is its only line, since the file was emptied for this
                    ' screen.
                    Dim LRV As New System.IO.StreamReader(rep1, True)
                    Dim chaine1 As String
                    ' Mid takes the two characters at compteurtot: for column 5, compteurtot is
                    ' 11, so characters 11-12 of the line are used.
                    chaine1 = Mid((LRV.ReadLine()), compteurtot, 2)
                    Dim chainereconvertiebinaire1 As String
                    ' The result of HexStrToInt is kept in a String variable and turned back into
                    ' a number with CLng before the bit test.
                    chainereconvertiebinaire1 = HexStrToInt(chaine1)
                    Dim tablo1(8) As Integer


                    Dim W1 As Integer = 0


                    Do While W1 <= 7

                        Dim BitTo1 As Integer = W1
                        ' Idx1 is the mask 2^W1, converted with CInt because ^ yields a Double,
                        ' giving 1, 2, 4, ..., 128 for W1 = 0 to 7.
                        Dim Idx1 As Integer = CInt(2 ^ W1)

                        ' Bit W1 of the byte sets row W1 of this column: the pair 05 gives 5, so
                        ' rows 0 and 2 turn black and rows 1 and 3-7 turn white. tablo1 records
                        ' the same bits at indexes 1 to 8.
                        If (CLng(chainereconvertiebinaire1) And Idx1) <> 0 Then
                            tablo1(W1 + 1) = 1
                            bitmapblack.SetPixel(compteur, BitTo1, Color.Black)
                        Else
                            tablo1(W1 + 1) = 0
                            bitmapblack.SetPixel(compteur, BitTo1, Color.White)
                        End If

                        LRV.Close()
                        W1 = W1 + 1

                    Loop


                    ' Each column uses two hex characters, so the character position advances by 2
                    ' while the column advances by 1.
                    compteurtot = compteurtot + 2

                Loop
                ' PictureBox1 now holds this same bitmap object, which the later bands keep
                ' drawing into.
                menugeneralvar.PictureBox1.Image = bitmapblack
            End If


            ' The With block only shortens .PictureBox1; everything inside it still draws into
            ' bitmapblack and works on the new Menu_General instance.
            With menugeneralvar

                ' The remaining seven bands repeat the decoding above with their own scratch file
                ' and a row offset that grows by 8 per band.
                If System.IO.File.Exists(rep2) Then

                    ' construction de la boucle de lecture reading16_23 de rep2
                    Dim compteur As Integer = -1
                    Dim compteurtot As Integer
                    compteurtot = 1
                    Do Until compteurtot > 255

                        compteur = compteur + 1

                        Dim RP2 As New System.IO.StreamReader(rep2, True)
                        Dim chaine2 As String
                        chaine2 = Mid((RP2.ReadLine()), compteurtot, 2)
                        Dim chainereconvertiebinaire2 As String
                        chainereconvertiebinaire2 = HexStrToInt(chaine2)
                        Dim tablo2(8) As Integer

                        Dim W2 As Integer = 0

                        Do While W2 <= 7
                            ' Row offset 8: bit W2 of column compteur lands at y = W2 + 8, so band
                            ' 2 covers rows 8-15.
                            Dim BitTo2 As Integer = W2 + 8
                            Dim Idx2 As Integer = CInt(2 ^ W2)
                            If (CLng(chainereconvertiebinaire2) And Idx2) <> 0 Then
                                tablo2(W2 + 1) = 1
                                bitmapblack.SetPixel(compteur, BitTo2, Color.Black)
                            Else
                                tablo2(W2 + 1) = 0
                                bitmapblack.SetPixel(compteur, BitTo2, Color.White)
                            End If

                            RP2.Close()
                            W2 = W2 + 1

                        Loop


                        compteurtot = compteurtot + 2

                    Loop
                    .PictureBox1.Image = bitmapblack
                End If

                If System.IO.File.Exists(rep3) Then

                    ' construction de la boucle de lecture reading3 de rep3
                    Dim compteur As Integer = -1
                    Dim compteurtot As Integer
                    compteurtot = 1
                    Do Until compteurtot > 255

                        compteur = compteur + 1

                        Dim RP3 As New System.IO.StreamReader(rep3, True)
                        Dim chaine3 As String
                        chaine3 = Mid((RP3.ReadLine()), compteurtot, 2)
                        Dim chainereconvertiebinaire3 As String
                        chainereconvertiebinaire3 = HexStrToInt(chaine3)
                        Dim tablo3(8) As Integer


                        Dim W3 As Integer = 0

                        Do While W3 <= 7
                            ' Row offset 16: band 3 covers rows 16-23.
                            Dim BitTo3 As Integer = W3 + 16
                            Dim Idx3 As Integer = CInt(2 ^ W3)
                            If (CLng(chainereconvertiebinaire3) And Idx3) <> 0 Then
                                tablo3(W3 + 1) = 1
                                bitmapblack.SetPixel(compteur, BitTo3, Color.Black)
                            Else
                                tablo3(W3 + 1) = 0
                                bitmapblack.SetPixel(compteur, BitTo3, Color.White)
                            End If
                            RP3.Close()
                            W3 = W3 + 1
                        Loop
                        compteurtot = compteurtot + 2
                    Loop
                    .PictureBox1.Image = bitmapblack
                End If

                If System.IO.File.Exists(rep4) Then

                    ' construction de la boucle de lecture reading4 de rep4
                    Dim compteur As Integer = -1
                    Dim compteurtot As Integer
                    compteurtot = 1
                    Do Until compteurtot > 255

                        compteur = compteur + 1

                        Dim RP4 As New System.IO.StreamReader(rep4, True)
                        Dim chaine4 As String
                        chaine4 = Mid((RP4.ReadLine()), compteurtot, 2)
                        Dim chainereconvertiebinaire4 As String
                        chainereconvertiebinaire4 = HexStrToInt(chaine4)
                        Dim tablo4(8) As Integer


                        Dim W4 As Integer = 0

                        Do While W4 <= 7
                            ' Row offset 24: band 4 covers rows 24-31.
                            Dim BitTo4 As Integer = W4 + 24
                            Dim Idx4 As Integer = CInt(2 ^ W4)
                            If (CLng(chainereconvertiebinaire4) And Idx4) <> 0 Then
                                tablo4(W4 + 1) = 1
                                bitmapblack.SetPixel(compteur, BitTo4, Color.Black)
                            Else
                                tablo4(W4 + 1) = 0
                                bitmapblack.SetPixel(compteur, BitTo4, Color.White)
                            End If
                            RP4.Close()
                            W4 = W4 + 1
                        Loop
                        compteurtot = compteurtot + 2
                    Loop
                    .PictureBox1.Image = bitmapblack
                End If

                If System.IO.File.Exists(rep5) Then

                    ' construction de la boucle de lecture reading5 de rep5
                    Dim compteur As Integer = -1
                    Dim compteurtot As Integer
                    compteurtot = 1
                    Do Until compteurtot > 255

                        compteur = compteur + 1

                        Dim RP5 As New System.IO.StreamReader(rep5, True)
                        Dim chaine5 As String

                        chaine5 = Mid((RP5.ReadLine()), compteurtot, 2)
                        Dim chainereconvertiebinaire5 As String
                        chainereconvertiebinaire5 = HexStrToInt(chaine5)
                        Dim tablo5(8) As Integer


                        Dim W5 As Integer = 0

                        Do While W5 <= 7
                            ' Row offset 32: band 5 covers rows 32-39.
                            Dim BitTo5 As Integer = W5 + 32
                            Dim Idx5 As Integer = CInt(2 ^ W5)
                            If (CLng(chainereconvertiebinaire5) And Idx5) <> 0 Then
                                tablo5(W5 + 1) = 1
                                bitmapblack.SetPixel(compteur, BitTo5, Color.Black)
                            Else
                                tablo5(W5 + 1) = 0
                                bitmapblack.SetPixel(compteur, BitTo5, Color.White)
                            End If
                            RP5.Close()
                            W5 = W5 + 1

                        Loop


                        compteurtot = compteurtot + 2
                    Loop
                    .PictureBox1.Image = bitmapblack
                End If

                If System.IO.File.Exists(rep6) Then

                    ' construction de la boucle de lecture reading6 de rep6
                    Dim compteur As Integer = -1
                    Dim compteurtot As Integer
                    compteurtot = 1
                    Do Until compteurtot > 255

                        compteur = compteur + 1

                        Dim RP6 As New System.IO.StreamReader(rep6, True)
                        Dim chaine6 As String

                        chaine6 = Mid((RP6.ReadLine()), compteurtot, 2)
                        Dim chainereconvertiebinaire6 As String
                        chainereconvertiebinaire6 = HexStrToInt(chaine6)
                        Dim tablo6(8) As Integer

                        Dim W6 As Integer = 0

                        Do While W6 <= 7

                            ' Row offset 40: band 6 covers rows 40-47.
                            Dim BitTo6 As Integer = W6 + 40
                            Dim Idx6 As Integer = CInt(2 ^ W6)
                            If (CLng(chainereconvertiebinaire6) And Idx6) <> 0 Then
                                tablo6(W6 + 1) = 1
                                bitmapblack.SetPixel(compteur, BitTo6, Color.Black)
                            Else
                                tablo6(W6 + 1) = 0
                                bitmapblack.SetPixel(compteur, BitTo6, Color.White)
                            End If
                            RP6.Close()
                            W6 = W6 + 1
                        Loop

                        compteurtot = compteurtot + 2

                    Loop
                    .PictureBox1.Image = bitmapblack
                End If

                If System.IO.File.Exists(rep7) Then

                    ' construction de la boucle de lecture reading7 de rep7
                    Dim compteur As Integer = -1
                    Dim compteurtot As Integer
                    compteurtot = 1
                    Do Until compteurtot > 255

                        compteur = compteur + 1

                        Dim RP7 As New System.IO.StreamReader(rep7, True)
                        Dim chaine7 As String
                        chaine7 = Mid((RP7.ReadLine()), compteurtot, 2)
                        Dim chainereconvertiebinaire7 As String
                        chainereconvertiebinaire7 = HexStrToInt(chaine7)
                        Dim tablo7(8) As Integer
                        Dim W7 As Integer = 0


                        Do While W7 <= 7
                            ' Row offset 48: band 7 covers rows 48-55.
                            Dim BitTo7 As Integer = W7 + 48
                            Dim Idx7 As Integer = CInt(2 ^ W7)
                            If (CLng(chainereconvertiebinaire7) And Idx7) <> 0 Then
                                tablo7(W7 + 1) = 1
                                bitmapblack.SetPixel(compteur, BitTo7, Color.Black)
                            Else
                                tablo7(W7 + 1) = 0
                                bitmapblack.SetPixel(compteur, BitTo7, Color.White)
                            End If
                            RP7.Close()
                            W7 = W7 + 1

                        Loop
                        compteurtot = compteurtot + 2
                    Loop
                    .PictureBox1.Image = bitmapblack
                End If

                If System.IO.File.Exists(rep8) Then

                    ' construction de la boucle de lecture reading8 de rep8
                    Dim compteur As Integer = -1
                    Dim compteurtot As Integer
                    compteurtot = 1
                    ' Unlike the bands before it, this block does not reassign PictureBox1; rows
                    ' 56-63 reach that box only through the bitmap object an earlier band already
                    ' assigned to it.
                    Do Until compteurtot > 255
                        compteur = compteur + 1

                        Dim RP8 As New System.IO.StreamReader(rep8, True)
                        Dim chaine8 As String
                        chaine8 = Mid((RP8.ReadLine()), compteurtot, 2)
                        Dim chainereconvertiebinaire8 As String
                        chainereconvertiebinaire8 = HexStrToInt(chaine8)


                        Dim tablo8(8) As Integer


                        Dim W8 As Integer = 0

                        Do While W8 <= 7
                            ' Row offset 56: band 8 covers rows 56-63, the bottom of the 64-row
                            ' bitmap.
                            Dim BitTo8 As Integer = W8 + 56
                            Dim Idx8 As Integer = CInt(2 ^ W8)
                            If (CLng(chainereconvertiebinaire8) And Idx8) <> 0 Then
                                tablo8(W8 + 1) = 1
                                bitmapblack.SetPixel(compteur, BitTo8, Color.Black)
                            Else
                                tablo8(W8 + 1) = 0
                                bitmapblack.SetPixel(compteur, BitTo8, Color.White)
                            End If

                            RP8.Close()
                            W8 = W8 + 1
                        Loop

                        compteurtot = compteurtot + 2

                    Loop

                End If


                ' biométrisation des images

                '******************************************

                'réaffichage de l'image bityped sous forme de l'image image-principale tracéecolor

                objet2 = New System.Drawing.Bitmap(384, 192)

                ' Enlarges bitmapblack threefold: source pixel (x, y) becomes the 3 x 3 block from
                ' (3x, 3y) to (3x+2, 3y+2) in objet2, so (10, 5) fills columns 30-32 and rows
                ' 15-17. compt2 runs over x from 0 to 127 and compt3 over y from 0 to 63, which
                ' fills all 384 x 192 pixels.
                Dim compt2 As Integer = 0
                Do
                    Dim compt3 As Integer = 0
                    Do
                        Dim pixelcolor2 As Color

                        pixelcolor2 = bitmapblack.GetPixel(compt2, compt3)

                        ' Only pure white counts as white. Black pixels, and any left at their
                        ' initial zero value, become black blocks, so the enlarged image holds
                        ' just two colours.
                        If pixelcolor2.R = 255 And pixelcolor2.G = 255 And pixelcolor2.B = 255 Then


                            objet2.SetPixel(3 * compt2, 3 * compt3, Color.White)
                            objet2.SetPixel(3 * compt2 + 1, 3 * compt3, Color.White)
                            objet2.SetPixel(3 * compt2 + 2, 3 * compt3, Color.White)
                            objet2.SetPixel(3 * compt2, 3 * compt3 + 1, Color.White)
                            objet2.SetPixel(3 * compt2 + 1, 3 * compt3 + 1, Color.White)
                            objet2.SetPixel(3 * compt2 + 2, 3 * compt3 + 1, Color.White)
                            objet2.SetPixel(3 * compt2, 3 * compt3 + 2, Color.White)
                            objet2.SetPixel(3 * compt2 + 1, 3 * compt3 + 2, Color.White)
                            objet2.SetPixel(3 * compt2 + 2, 3 * compt3 + 2, Color.White)
                        Else
                            objet2.SetPixel(3 * compt2, 3 * compt3, Color.Black)
                            objet2.SetPixel(3 * compt2 + 1, 3 * compt3, Color.Black)
                            objet2.SetPixel(3 * compt2 + 2, 3 * compt3, Color.Black)
                            objet2.SetPixel(3 * compt2, 3 * compt3 + 1, Color.Black)
                            objet2.SetPixel(3 * compt2 + 1, 3 * compt3 + 1, Color.Black)
                            objet2.SetPixel(3 * compt2 + 2, 3 * compt3 + 1, Color.Black)
                            objet2.SetPixel(3 * compt2, 3 * compt3 + 2, Color.Black)
                            objet2.SetPixel(3 * compt2 + 1, 3 * compt3 + 2, Color.Black)
                            objet2.SetPixel(3 * compt2 + 2, 3 * compt3 + 2, Color.Black)
                        End If


                        compt3 = compt3 + 1

                    Loop Until compt3 > 63

                    ' The inner loop covers one whole column of 64 rows before compt2 moves to the
                    ' next column; the outer loop stops after column 127.
                    compt2 = compt2 + 1

                Loop Until compt2 > 127

                ' construction de l'image biométrée principale de 384 x 192
                menugeneralvar.ImagePrincipale.Image = objet2

            End With

            ' PictureBox1 is saved as i.bmp and ImagePrincipale as i+.bmp, so each saved pair is
            ' the 128 x 64 image and its 384 x 192 enlargement.
            menugeneralvar.PictureBox1.Image.Save(repertoireparam1)
            menugeneralvar.ImagePrincipale.Image.Save(repertoireparam2)

            ' This is the only regular increment; together with the skip tests at the top, i = 19
            ' becomes 20 here and then 21 at the top of the next pass.
            i = i + 1
        Loop

        ' The .ini file and 0.bmp are copied only now, after all screens: the first loop deleted
        ' them, and File.Copy without overwrite throws when the destination exists. A timeout's
        ' Exit Do also lands on this line, so the copies are made even after a cut-short transfer.
        repertoireparam1 = nomconfig2.Text & "\" & "SolriRen.ini"
        'copie du SolriRen du directoire source vers le directoire destination
        System.IO.File.Copy("C:\" & comp_nom_prog & "\MELBENOR\SolriRen\SolriRen.ini", repertoireparam1)
        'copie du 0.bmp dans le nouveau répertoire
        System.IO.File.Copy("C:\" & comp_nom_prog & "\MELBENOR\SolriRen\New\0.bmp", nomconfig2.Text & "\0.bmp")

        ' Only 1.bmp is tested. When screen 1 was not saved, both 1.bmp and 1+.bmp come from the
        ' New subfolder of the install folder, so the window below has a pair of images to load.
        If System.IO.File.Exists(nomconfig2.Text & "\1.bmp") = False Then
            'copie du 1.bmp dans le nouveau répertoire pour avoir une image de sécurité sur ecran utilisateur
            System.IO.File.Copy("C:\" & comp_nom_prog & "\MELBENOR\SolriRen\New\1.bmp", nomconfig2.Text & "\1.bmp")
            'copie du 1+.bmp dans le nouveau répertoire pour avoir une image de sécurité sur ecran developpeur
            System.IO.File.Copy("C:\" & comp_nom_prog & "\MELBENOR\SolriRen\New\1+.bmp", nomconfig2.Text & "\1+.bmp")
        End If

        ' This message appears even when a timeout or a port error cut the transfer short.
        MsgBox("Traitement terminé")

        '****************************************************************************
        'affichage de l'image 01 dans la fenêtre de travail suite à nouveauté
        '****************************************************************************
        Dim resdir1 As String
        Dim resdir2 As String
        Dim resdir3 As String

        ' Same choice of files as in the other handler: the freshly saved or copied 1.bmp and
        ' 1+.bmp, otherwise 0.bmp in both boxes.
        resdir1 = nomconfig2.Text & "\1.bmp"
        resdir2 = nomconfig2.Text & "\1+.bmp"
        resdir3 = nomconfig2.Text & "\0.bmp"


        ' These controls are enabled only while the images load; all of them except newbuton are
        ' disabled again once the window is visible.
        menugeneralvar.ascensdown.Enabled = True
        menugeneralvar.ascensup.Enabled = True
        menugeneralvar.ascenseur.Enabled = True
        menugeneralvar.newbuton.Enabled = True
        menugeneralvar.editbuton.Enabled = True
        menugeneralvar.downloadbuton.Enabled = True
        menugeneralvar.downloadbutontot.Enabled = True
        menugeneralvar.uploadbuton.Enabled = True
        menugeneralvar.uploadbutontot.Enabled = True
        menugeneralvar.importimage.Enabled = True
        menugeneralvar.settingsbuton.Enabled = True

        ' When 1.bmp and 1+.bmp exist they are loaded; Image.FromFile throws on an absent file,
        ' so otherwise 0.bmp is loaded into both boxes.
        If System.IO.File.Exists(resdir1) And System.IO.File.Exists(resdir2) Then

            ' chemindossier receives the folder path typed into this form; both boxes are cleared
            ' before the new images are loaded.
            menugeneralvar.chemindossier.Text = nomconfig2.Text
            menugeneralvar.ImagePrincipale.Image = Nothing
            menugeneralvar.PictureBox1.Image = Nothing
            menugeneralvar.ImagePrincipale.Image = Image.FromFile(resdir2)
            menugeneralvar.PictureBox1.Image = Image.FromFile(resdir1)
            menugeneralvar.CheckBox1.Checked = True
            menugeneralvar.Etage.Text = "Image 01"
        Else

            menugeneralvar.chemindossier.Text = nomconfig2.Text
            menugeneralvar.ImagePrincipale.Image = Nothing
            menugeneralvar.PictureBox1.Image = Nothing
            menugeneralvar.ImagePrincipale.Image = Image.FromFile(resdir3)
            menugeneralvar.PictureBox1.Image = Image.FromFile(resdir3)
            menugeneralvar.CheckBox1.Checked = True
            menugeneralvar.Etage.Text = "Image 01"

        End If

        ' This form's buttons are enabled again before it is hidden, so they respond if the form
        ' is shown again.
        OkButton.Enabled = True
        Cancelbutton2.Enabled = True

        ' As in the other handler, this form is hidden rather than closed before the new window is
        ' shown.
        Me.Visible = False
        menugeneralvar.Visible = True

        ' After the window is shown, every control enabled above except newbuton is switched off
        ' again, together with policebutton, three menu items and echange.
        menugeneralvar.downloadbuton.Enabled = False
        menugeneralvar.downloadbutontot.Enabled = False
        menugeneralvar.uploadbuton.Enabled = False
        menugeneralvar.uploadbutontot.Enabled = False
        menugeneralvar.importimage.Enabled = False
        menugeneralvar.importimage.Enabled = False
        menugeneralvar.editbuton.Enabled = False
        menugeneralvar.settingsbuton.Enabled = False
        menugeneralvar.policebutton.Enabled = False

        menugeneralvar.MenuItem1.Enabled = False
        menugeneralvar.MenuItem8.Enabled = False
        menugeneralvar.MenuItem13.Enabled = False

        menugeneralvar.echange.Enabled = False
        menugeneralvar.ascenseur.Enabled = False
        menugeneralvar.ascensup.Enabled = False
        menugeneralvar.ascensdown.Enabled = False


        ' The editing tools are hidden, and CheckBox1 is unchecked again after being checked while
        ' the images loaded.
        menugeneralvar.editsave.Visible = False
        menugeneralvar.editerase1.Visible = False
        menugeneralvar.editfilling1.Visible = False
        menugeneralvar.editblack1.Visible = False
        menugeneralvar.editwhite1.Visible = False
        menugeneralvar.editpencil1.Visible = False
        menugeneralvar.editline1.Visible = False
        menugeneralvar.editemptyrectangle1.Visible = False
        menugeneralvar.editfullrectangle1.Visible = False
        menugeneralvar.editemptycircle1.Visible = False
        menugeneralvar.editfullcircle1.Visible = False
        menugeneralvar.CheckBox1.Checked = False
        ' Clearing ImagePrincipale drops the 1+.bmp (or 0.bmp) loaded above, so only PictureBox1
        ' still shows image 1 when this handler ends.
        menugeneralvar.ImagePrincipale.Image = Nothing

        '******************************************************************************

    End Sub


End Class
