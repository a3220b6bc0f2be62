' Reads pages from an LCD display over a serial port into a newly named configuration folder, then
' rebuilds the first-page view on a fresh Menu_General. For each page number it runs a text
' handshake and appends eight bands of hex text, 128 bytes each, to band files in the shared
' SolriRen folder. It decodes those bands into a 128×64 black-and-white bitmap and saves it
' together with a threefold enlargement. After the page loop it copies SolriRen.ini and default
' bitmaps into the folder. The form's buttons and menus are disabled while this runs and
' re-enabled after each page and after the reload.
Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Control reaches the reload at exit0 from the end of either branch, from a failed folder
    ''' creation and from a timeout on the first connect wait. Only an already existing folder
    ''' returns before it. Inside the page loop, Exit For ends the reading early but still runs the
    ''' file copies after Next, while the GoTo exit0 paths skip them.
    ''' </summary>
    Private Sub uploadbutontot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uploadbutontot.Click
        Dim nouveaudossier As Object
        Dim i As Integer
        ' In VB.NET one As clause types every name in the list, so j and the tableaurecup paths
        ' are all Strings. j later receives the port text read from the reloaded folder's
        ' SolriRen.ini.
        Dim j, cheminfich, tableaurecup1, tableaurecup2, tableaurecup3, tableaurecup4 As String
        Dim tableaurecup5, tableaurecup6, tableaurecup7, tableaurecup8, cheminfichimage As String
        Dim cheminfichierreg As String
        Dim typetrame As String
        Dim os As String
        Dim os1 As String
        Dim os2 As String
        Dim nom1 As String
        ' Both names are "Program Files", so every path here is rooted at C:\Program
        ' Files\MELBENOR\SolriRen whatever OSVersion reports.
        os1 = "Program Files"
        os2 = "Program Files"
        ' The first 24 characters of the OSVersion text are compared with "Microsoft Windows NT
        ' 5.1". Whichever branch runs, nom1 gets the same folder name.
        os = Environment.OSVersion.ToString()
        If Mid(os, 1, 24) = "Microsoft Windows NT 5.1" Then
            nom1 = os1
        Else
            nom1 = os2
        End If
        ' The wait loops below call Application.DoEvents, which processes clicks while the device
        ' is being read. Switching these controls off keeps such a click from starting another
        ' transfer, an edit or a file operation in the middle of this one.
        downloadbuton.Enabled = False
        downloadbutontot.Enabled = False
        uploadbuton.Enabled = False
        uploadbutontot.Enabled = False
        importimage.Enabled = False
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
        ' The drawing tools are hidden here and again at exit0, and nothing in this method makes
        ' them visible again.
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
        ' InputBox returns an empty string both for an empty entry and for Cancel. Either one
        ' takes the Else branch, which only rebuilds the first-page view.
        nouveaudossier = InputBox("Veuillez saisir le nom du dossier à créer SVP", , "")
        If nouveaudossier <> "" Then
            Dim copieparameterfich As New Menu_General
            Dim copieparameterfich1 As New remplacerrepertoire2
            Try
                ' An existing folder is never overwritten. Its path is put in the nomconfig2 box
                ' of a remplacerrepertoire2 window, the two image boxes are cleared and Exit Sub
                ' leaves before exit0, so neither the reload nor the re-enabling of the controls
                ' runs on this path.
                If System.IO.Directory.Exists("C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\") = True Then
                    MsgBox("C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\ Existe Déjà")
                    Dim montext As String
                    montext = "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier
                    copieparameterfich1.Visible = True
                    copieparameterfich1.nomconfig2.Text = montext
                    ImagePrincipale.Image = Nothing
                    PictureBox1.Image = Nothing
                    Exit Sub
                Else
                    System.IO.Directory.CreateDirectory("C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier)
                End If
            Catch exp As Exception
                ' The folder could not be created: nothing is read into it.
                MsgBox("Impossible de créer le dossier " & nouveaudossier)
                GoTo exit0
            End Try
            ' FOR TEMPORAIRE
            For i = 1 To 77
                ' The If chain skips page numbers 20, 42, 43, 49, 50, 52 to 55 and 65 to 69. The
                ' checks run in order and each adds one, so a run of numbers is crossed in a
                ' single pass: i = 52 becomes 53, 54, 55 and finally 56, which is the page read.
                ' Because the For counter itself is changed, Next carries on from the bumped
                ' value, 56 to 57. That leaves 63 of the 77 numbers to be read.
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

                ' The band files sit in the shared SolriRen folder, not in the new
                ' configuration folder. tableaurecup1 holds rows 0–7, tableaurecup2 rows 8–15, and
                ' so on up to tableaurecup8 for rows 56–63.
                tableaurecup1 = "C:\" + nom1 + "\MELBENOR\SolriRen\tableaurecup1.bin"
                tableaurecup2 = "C:\" + nom1 + "\MELBENOR\SolriRen\tableaurecup2.bin"
                tableaurecup3 = "C:\" + nom1 + "\MELBENOR\SolriRen\tableaurecup3.bin"
                tableaurecup4 = "C:\" + nom1 + "\MELBENOR\SolriRen\tableaurecup4.bin"
                tableaurecup5 = "C:\" + nom1 + "\MELBENOR\SolriRen\tableaurecup5.bin"
                tableaurecup6 = "C:\" + nom1 + "\MELBENOR\SolriRen\tableaurecup6.bin"
                tableaurecup7 = "C:\" + nom1 + "\MELBENOR\SolriRen\tableaurecup7.bin"
                tableaurecup8 = "C:\" + nom1 + "\MELBENOR\SolriRen\tableaurecup8.bin"
                ' The band writers below open these files in append mode, and the decoding reads
                ' only their first line. Deleting them here keeps a previous page's data from
                ' being decoded again for this page. File.Delete raises no error when a file does
                ' not exist.
                System.IO.File.Delete(tableaurecup1)
                System.IO.File.Delete(tableaurecup2)
                System.IO.File.Delete(tableaurecup3)
                System.IO.File.Delete(tableaurecup4)
                System.IO.File.Delete(tableaurecup5)
                System.IO.File.Delete(tableaurecup6)
                System.IO.File.Delete(tableaurecup7)
                System.IO.File.Delete(tableaurecup8)
                ' Str(i) puts a leading space before a positive number and Trim removes it, so
                ' page 5 is looked up in section "Image5". "T" is passed as the fallback argument.
                ' Only a trimmed "B" gives number-named files, and every other value gives Texte
                ' names.
                RVProc.Get_Private_Profile_String("Image" & Trim(Str(i)), "ImageType", "T", typetrame, "C:\" + nom1 + "\MELBENOR\SolriRen\SolriRen.ini")
                ' For page 7 in a folder named Config, type "B" gives Config\7.bmp for the 128×64
                ' image and Config\7+.bmp for the enlarged one. Any other type gives Texte7.bmp
                ' and Texte7+.bmp.
                If Trim(typetrame) = "B" Then
                    cheminfich = "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\" & i & ".bmp"
                    cheminfichimage = "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\" & i & "+.bmp"
                Else
                    cheminfich = "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\Texte" & i & ".bmp"
                    cheminfichimage = "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\Texte" & i & "+.bmp"
                End If
                cheminfichierreg = "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\0.bmp"

                Dim chemin As String
                chemin = System.IO.Directory.GetCurrentDirectory()
                Dim trameenvoi(128) As String
                Dim varcontrol As String, varcontrol1 As Object
                '-----------------COM SELECT----
                If port.Text = "COM1" Then
                    PortSelectionné = 1
                ElseIf port.Text = "COM2" Then
                    PortSelectionné = 2
                ElseIf port.Text = "COM3" Then
                    PortSelectionné = 3
                ElseIf port.Text = "COM4" Then
                    PortSelectionné = 4

                End If
                ' The settings string means 38400 baud, no parity, 8 data bits and 1 stop bit. The
                ' replies below are gathered by polling Input in loops. Any error here is
                ' swallowed, and the Try below still opens the port with whatever settings it has.
                Try
                    MSComm2.CommPort = PortSelectionné
                    MSComm2.Settings = "38400,N,8,1"
                    MSComm2.RThreshold = 1
                Catch MSCexp As Exception
                End Try

                ' Any exception raised in this Try, including one from opening the port, lands in
                ' the Catch at its end, which speaks only on page 1. The decoding after it still
                ' runs on whatever band files this page managed to write.
                Try
                    downloadbuton.Enabled = False
                    downloadbutontot.Enabled = False
                    uploadbuton.Enabled = False
                    uploadbutontot.Enabled = False
                    importimage.Enabled = False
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

                    ' Each page is one session on a freshly opened port. It sends "connect", then
                    ' "r00", the eight data requests "r10" to "r80", and finally "disconn", and
                    ' each step waits for a reply that ends in a carriage return.
                    MSComm2.PortOpen = True
                    MSComm2.Output = "connect"
                    Dim reponse1 As Object
                    ' reponse1 is an Object that starts as an empty string, so + joins the text
                    ' pieces read from Input instead of adding numbers.
                    reponse1 = ""
                    Dim timeoutajout1 As Object
                    Dim timeout1 As Object
                    Dim reponse2 As Object
                    Dim reponse3 As Object
                    timeout1 = 0
                    timeoutajout1 = Now()
                    Do
                        Application.DoEvents()
                        ' DateDiff in seconds counts the second boundaries crossed since
                        ' timeoutajout1. The test timeout1 > 10 therefore ends the wait between 10
                        ' and 11 seconds after the request, and the later > 100 tests between 100
                        ' and 101 seconds. The wait also ends as soon as a carriage return appears
                        ' anywhere in the collected text.
                        timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                        ' Each read of MSComm2.Input is appended, so a reply that arrives in
                        ' several pieces is joined before the carriage-return test. Any text that
                        ' came in after the carriage return in the same piece stays in reponse1
                        ' too.
                        reponse1 = reponse1 + MSComm2.Input
                    Loop Until InStr(reponse1, vbCr) Or timeout1 > 10
                    ' Only the first page shows the port message, and on later pages the same
                    ' timeout leaves silently. The port is closed, then the GoTo leaves the page
                    ' loop at once. It skips copying SolriRen.ini and 0.bmp into the new folder
                    ' and goes straight to the reload at exit0.
                    If timeout1 > 10 Then
                        If i = 1 Then
                            MsgBox("Veuillez vérifier que le port sélectionné est disponible")

                        End If
                        MSComm2.PortOpen = False
                        GoTo exit0
                    ElseIf timeout1 > 10 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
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
                        MenuItem1.Enabled = True
                        MenuItem8.Enabled = True
                        MenuItem13.Enabled = True
                        echange.Enabled = True
                        ascenseur.Enabled = True
                        ascensup.Enabled = True
                        ascensdown.Enabled = True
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
                        MenuItem1.Enabled = True
                        MenuItem8.Enabled = True
                        MenuItem13.Enabled = True
                        echange.Enabled = True
                        ascenseur.Enabled = True
                        ascensup.Enabled = True
                        ascensdown.Enabled = True
                        Exit For
                    End If
                    ' Band data is requested only when the reply is exactly "connect" plus a
                    ' carriage return. Any other reply skips the r00 and r10 exchanges, and the
                    ' code goes on to the r20 request with nothing written to tableaurecup1 for
                    ' this page.
                    If reponse1 = "connect" & vbCr Then
                        ' Page numbers go out as two digits, so page 7 sends "trame__07r00" and
                        ' page 21 sends "trame__21r00". Both requests are 12 characters long,
                        ' which is the prefix cut off the data replies below.
                        If i < 10 Then
                            MSComm2.Output = "trame__0" + CStr(i) + "r00"
                        Else
                            MSComm2.Output = "trame__" + CStr(i) + "r00"
                        End If
                        reponse2 = ""
                        timeout1 = 0
                        timeoutajout1 = Now()
                        Do
                            Application.DoEvents()
                            timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                            reponse2 = reponse2 + MSComm2.Input
                        Loop Until InStr(reponse2, vbCr) Or timeout1 > 100

                        ' A timeout here ends the whole page loop through Exit For. The current
                        ' page is not saved and later pages are not read, but the new folder stays
                        ' and the copies after Next still run.
                        If timeout1 > 100 Then
                            MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                            Do While MSComm2.InBufferCount <> 0
                                varcontrol = varcontrol + (MSComm2.Input)
                            Loop
                            MSComm2.PortOpen = False
                            RVProc.Attente(100)
                            Exit For
                        ElseIf reponse2 = "trame__" + CStr(i) + "r00" & vbCr Or reponse2 = "trame__0" + CStr(i) + "r00" & vbCr Then
                            RVProc.Attente(100)
                            ' After the r00 echo comes r10, since CStr(1) + "0" gives "10" and
                            ' page 7 sends "trame__07r10". Its data goes to tableaurecup1 and
                            ' becomes rows 0 to 7. The requests r20 through r80 below fill
                            ' tableaurecup2 through tableaurecup8 in the same order.
                            If i < 10 Then
                                MSComm2.Output = "trame__0" & CStr(i) & "r" & CStr(1) + "0"
                            Else
                                MSComm2.Output = "trame__" & CStr(i) & "r" & CStr(1) + "0"
                            End If
                            reponse3 = ""
                            timeout1 = 0
                            timeoutajout1 = Now()
                            Do
                                Application.DoEvents()
                                timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                                reponse3 = reponse3 + MSComm2.Input
                            Loop Until InStr(reponse3, vbCr) Or timeout1 > 100

                            If timeout1 > 100 Then
                                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                                Do While MSComm2.InBufferCount <> 0
                                    varcontrol = varcontrol + (MSComm2.Input)
                                Loop
                                MSComm2.PortOpen = False
                                RVProc.Attente(100)
                                Exit For
                            Else
                                ' Mid drops the first 12 characters, the length of a request such
                                ' as "trame__07r10", and keeps at most 256, which is 128 columns
                                ' at two hex characters each. A 269-character reply (12 + 256 +
                                ' the carriage return) keeps characters 13 to 268 and leaves out
                                ' the carriage return.
                                varcontrol1 = Mid(reponse3, 13, 256)

                                ' WriteLine after Write ends the line, so ReadLine in the decoding
                                ' returns the hex text without the line break.
                                Dim objWriter As New System.IO.StreamWriter(tableaurecup1, True)
                                ' Write a line of text.
                                objWriter.Write(varcontrol1)
                                objWriter.WriteLine()
                                ' Close the file.
                                objWriter.Close()
                            End If
                            '------------------------------------------------------------------------------
                        Else
                            ' On any other reply the port is closed here. Control still falls
                            ' through to the r20 request below rather than leaving the page.
                            MsgBox("problème de communication")
                            Do While MSComm2.InBufferCount <> 0
                                varcontrol = varcontrol + (MSComm2.Input)
                            Loop

                            MSComm2.PortOpen = False

                            RVProc.Attente(100)
                        End If
                    End If

                    ' Bands 2 to 8 repeat the request, wait and store steps, but their replies are
                    ' not compared with the request. Whatever was collected when the wait ended is
                    ' cut with Mid and appended. A timeout on any of them leaves the page loop
                    ' through Exit For.
                    If i < 10 Then
                        MSComm2.Output = "trame__0" + CStr(i) + "r20"
                    Else
                        MSComm2.Output = "trame__" + CStr(i) + "r20"
                    End If
                    reponse2 = ""
                    timeout1 = 0
                    timeoutajout1 = Now()
                    Do
                        Application.DoEvents()
                        timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                        reponse2 = reponse2 + MSComm2.Input
                    Loop Until InStr(reponse2, vbCr) Or timeout1 > 100
                    If timeout1 > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                        Exit For
                    End If
                    reponse3 = Mid(reponse2, 13, 256)
                    Dim objWriter2 As New System.IO.StreamWriter(tableaurecup2, True)
                    objWriter2.Write(reponse3)
                    objWriter2.WriteLine()
                    objWriter2.Close()

                    If i < 10 Then
                        MSComm2.Output = "trame__0" + CStr(i) + "r30"
                    Else
                        MSComm2.Output = "trame__" + CStr(i) + "r30"
                    End If
                    reponse2 = ""
                    timeout1 = 0
                    timeoutajout1 = Now()
                    Do
                        Application.DoEvents()
                        timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                        reponse2 = reponse2 + MSComm2.Input
                    Loop Until InStr(reponse2, vbCr) Or timeout1 > 100
                    If timeout1 > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                        Exit For
                    End If
                    reponse3 = Mid(reponse2, 13, 256)
                    Dim objWriter3 As New System.IO.StreamWriter(tableaurecup3, True)
                    objWriter3.Write(reponse3)
                    objWriter3.WriteLine()
                    objWriter3.Close()

                    If i < 10 Then
                        MSComm2.Output = "trame__0" + CStr(i) + "r40"
                    Else
                        MSComm2.Output = "trame__" + CStr(i) + "r40"
                    End If
                    reponse2 = ""
                    timeout1 = 0
                    timeoutajout1 = Now()
                    Do
                        Application.DoEvents()
                        timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                        reponse2 = reponse2 + MSComm2.Input
                    Loop Until InStr(reponse2, vbCr) Or timeout1 > 100
                    If timeout1 > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                        Exit For
                    End If
                    reponse3 = Mid(reponse2, 13, 256)
                    Dim objWriter4 As New System.IO.StreamWriter(tableaurecup4, True)
                    objWriter4.Write(reponse3)
                    objWriter4.WriteLine()
                    objWriter4.Close()

                    If i < 10 Then
                        MSComm2.Output = "trame__0" + CStr(i) + "r50"
                    Else
                        MSComm2.Output = "trame__" + CStr(i) + "r50"
                    End If
                    reponse2 = ""
                    timeout1 = 0
                    timeoutajout1 = Now()
                    Do
                        Application.DoEvents()
                        timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                        reponse2 = reponse2 + MSComm2.Input
                    Loop Until InStr(reponse2, vbCr) Or timeout1 > 100
                    If timeout1 > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                        Exit For
                    End If
                    reponse3 = Mid(reponse2, 13, 256)
                    Dim objWriter5 As New System.IO.StreamWriter(tableaurecup5, True)
                    objWriter5.Write(reponse3)
                    objWriter5.WriteLine()
                    objWriter5.Close()

                    If i < 10 Then
                        MSComm2.Output = "trame__0" + CStr(i) + "r60"
                    Else
                        MSComm2.Output = "trame__" + CStr(i) + "r60"
                    End If
                    reponse2 = ""
                    timeout1 = 0
                    timeoutajout1 = Now()
                    Do
                        Application.DoEvents()
                        timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                        reponse2 = reponse2 + MSComm2.Input
                    Loop Until InStr(reponse2, vbCr) Or timeout1 > 100
                    If timeout1 > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                        Exit For
                    End If
                    reponse3 = Mid(reponse2, 13, 256)
                    Dim objWriter6 As New System.IO.StreamWriter(tableaurecup6, True)
                    objWriter6.Write(reponse3)
                    objWriter6.WriteLine()
                    objWriter6.Close()

                    If i < 10 Then
                        MSComm2.Output = "trame__0" + CStr(i) + "r70"
                    Else
                        MSComm2.Output = "trame__" + CStr(i) + "r70"
                    End If
                    reponse2 = ""
                    timeout1 = 0
                    timeoutajout1 = Now()
                    Do
                        Application.DoEvents()
                        timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                        reponse2 = reponse2 + MSComm2.Input
                    Loop Until InStr(reponse2, vbCr) Or timeout1 > 100
                    If timeout1 > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                        Exit For
                    End If
                    reponse3 = Mid(reponse2, 13, 256)
                    Dim objWriter7 As New System.IO.StreamWriter(tableaurecup7, True)
                    objWriter7.Write(reponse3)
                    objWriter7.WriteLine()
                    objWriter7.Close()

                    If i < 10 Then
                        MSComm2.Output = "trame__0" + CStr(i) + "r80"
                    Else
                        MSComm2.Output = "trame__" + CStr(i) + "r80"
                    End If
                    reponse2 = ""
                    timeout1 = 0
                    timeoutajout1 = Now()
                    Do
                        Application.DoEvents()
                        timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                        reponse2 = reponse2 + MSComm2.Input
                    Loop Until InStr(reponse2, vbCr) Or timeout1 > 100
                    If timeout1 > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                        Exit For
                    End If
                    reponse3 = Mid(reponse2, 13, 256)
                    Dim objWriter8 As New System.IO.StreamWriter(tableaurecup8, True)
                    objWriter8.Write(reponse3)
                    objWriter8.WriteLine()
                    objWriter8.Close()

                    ' "disconn" closes the session for this page, and the port is closed whatever
                    ' the reply. A reply other than "disconn" with a carriage return only raises a
                    ' message, so the page is still decoded and saved below.
                    MSComm2.Output = "disconn"
                    reponse2 = ""
                    timeout1 = 0
                    timeoutajout1 = Now()
                    Do
                        Application.DoEvents()
                        timeout1 = (DateDiff(DateInterval.Second, timeoutajout1, Now))
                        reponse2 = reponse2 + MSComm2.Input
                    Loop Until InStr(reponse2, vbCr) Or timeout1 > 100
                    If timeout1 > 100 Then
                        MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                        Exit For
                    End If
                    If reponse2 = "disconn" & vbCr Then
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        ' On the expected reply, anything still in the receive buffer is drained
                        ' into varcontrol before the port closes.
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                    Else
                        MSComm2.PortOpen = False
                        RVProc.Attente(100)
                        Do While MSComm2.InBufferCount <> 0
                            varcontrol = varcontrol + (MSComm2.Input)
                        Loop
                        MsgBox("Problème de déconnexion")
                    End If
                Catch exp As Exception
                    If i = 1 Then
                        MsgBox("Veuillez vérifier que le port sélectionné est disponible")

                    End If
                End Try


                ' petite is rebuilt for each page from the band files alone. A new bitmap per page
                ' means no pixels carry over from the previous page. Rows whose band file is
                ' missing keep the new bitmap's initial pixels.
                Dim petite As New Bitmap(128, 64, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                '--------------------- PREMIERE PARTIE DECOMPO LOG -> BBIN 
                If i = 1 Then
                    MsgBox("VEUILLEZ PATIENTER SVP")
                End If
                'LECTURE DU TABLEAU 1 aprés l'envoi d'une trame
                If System.IO.File.Exists(tableaurecup1) Then

                    Dim hexa, octet As String
                    Dim bit As Integer
                    Dim bit_set As Boolean
                    ' Ouvrir le fichier
                    Dim lecteur As System.IO.StreamReader
                    Dim position As Integer
                    Dim colonne As Integer
                    Dim ligne As Integer

                    colonne = -1
                    ' Each of the 128 columns is one byte written as two hex characters. position = 1,
                    ' 3, …, 255 picks the pair and colonne = 0 … 127 is the column, so position = 5 gives
                    ' column 2. Bit k of the byte sets row k of the band, with bit 0 at the top.
                    ' The value 0x81 (129) blackens rows 0 and 7 and whitens rows 1 to 6.
                    For position = 1 To 255 Step 2
                        colonne = colonne + 1
                        ' The reader is reopened for every column and only its first line is read.
                        ' All 128 columns therefore take their pair from that one line at a moving
                        ' position.
                        lecteur = New System.IO.StreamReader(tableaurecup1, True)
                        hexa = Mid(lecteur.ReadLine(), position, 2) ' lecture 1 ligne
                        ' octet is declared as a String, so the number from HexStrToInt is held as
                        ' text here. CType(octet, Long) turns it back into a number before the bit
                        ' test.
                        octet = RVProc.HexStrToInt(hexa)
                        Dim tabtrames11(8) As Integer
                        Dim masque As Integer
                        For bit = 0 To 7 Step 1
                            ligne = bit
                            ' 2 ^ bit is a Double in VB, so CInt turns it into an Integer mask: 1,
                            ' 2, 4 and so on up to 128 for bit 7.
                            masque = CInt(2 ^ bit)
                            bit_set = (CType(octet, Long) And masque) <> 0 ' instruction logique vérifiant la valeur binaire de la lettre analysée
                            If bit_set Then
                                tabtrames11(bit + 1) = 1
                                petite.SetPixel(colonne, ligne, Color.Black)
                            Else
                                tabtrames11(bit + 1) = 0
                                petite.SetPixel(colonne, ligne, Color.White)
                            End If
                            lecteur.Close()
                        Next
                    Next
                    ' PictureBox1 holds petite itself, not a snapshot. The bands drawn after this
                    ' line therefore also appear in the image saved from PictureBox1 at the end of
                    ' the page.
                    PictureBox1.Image = petite
                End If
                'EXIT 1
                If System.IO.File.Exists(tableaurecup2) Then

                    Dim hexa, octet As String
                    Dim bit As Integer
                    Dim bit_set As Boolean
                    ' Ouvrir le fichier
                    Dim lecteur As System.IO.StreamReader
                    Dim position As Integer
                    Dim colonne As Integer
                    Dim ligne As Integer

                    colonne = -1
                    For position = 1 To 255 Step 2
                        colonne = colonne + 1
                        lecteur = New System.IO.StreamReader(tableaurecup2, True)
                        hexa = Mid(lecteur.ReadLine(), position, 2) ' lecture 1 ligne
                        octet = RVProc.HexStrToInt(hexa)
                        Dim tabtrames11(8) As Integer
                        Dim masque As Integer
                        For bit = 0 To 7 Step 1
                            ' With the offset of 8, bit 3 of the byte in column 0 sets pixel (0,
                            ' 11).
                            ligne = bit + 8
                            masque = CInt(2 ^ bit)
                            bit_set = (CType(octet, Long) And masque) <> 0 ' instruction logique vérifiant la valeur binaire de la lettre analysée
                            If bit_set Then
                                tabtrames11(bit + 1) = 1
                                petite.SetPixel(colonne, ligne, Color.Black)
                            Else
                                tabtrames11(bit + 1) = 0
                                petite.SetPixel(colonne, ligne, Color.White)
                            End If
                            lecteur.Close()

                        Next
                    Next
                    PictureBox1.Image = petite

                End If
                'EXIT 2
                If System.IO.File.Exists(tableaurecup3) Then

                    Dim hexa, octet As String
                    Dim bit As Integer
                    Dim bit_set As Boolean
                    ' Ouvrir le fichier
                    Dim lecteur As System.IO.StreamReader
                    Dim position As Integer
                    Dim colonne As Integer
                    Dim ligne As Integer

                    colonne = -1
                    For position = 1 To 255 Step 2
                        colonne = colonne + 1
                        lecteur = New System.IO.StreamReader(tableaurecup3, True)
                        hexa = Mid(lecteur.ReadLine(), position, 2) ' lecture 1 ligne
                        octet = RVProc.HexStrToInt(hexa)
                        Dim tabtrames11(8) As Integer
                        Dim masque As Integer
                        For bit = 0 To 7 Step 1
                            ligne = bit + 16
                            masque = CInt(2 ^ bit)
                            bit_set = (CType(octet, Long) And masque) <> 0 ' instruction logique vérifiant la valeur binaire de la lettre analysée
                            If bit_set Then
                                tabtrames11(bit + 1) = 1
                                petite.SetPixel(colonne, ligne, Color.Black)
                            Else
                                tabtrames11(bit + 1) = 0
                                petite.SetPixel(colonne, ligne, Color.White)
                            End If
                            lecteur.Close()

                        Next


                    Next

                    PictureBox1.Image = petite

                End If
                'EXIT 3
                If System.IO.File.Exists(tableaurecup4) Then

                    Dim hexa, octet As String
                    Dim bit As Integer
                    Dim bit_set As Boolean
                    ' Ouvrir le fichier
                    Dim lecteur As System.IO.StreamReader
                    Dim position As Integer
                    Dim colonne As Integer
                    Dim ligne As Integer

                    colonne = -1
                    For position = 1 To 255 Step 2
                        colonne = colonne + 1
                        lecteur = New System.IO.StreamReader(tableaurecup4, True)
                        hexa = Mid(lecteur.ReadLine(), position, 2) ' lecture 1 ligne
                        octet = RVProc.HexStrToInt(hexa)
                        Dim tabtrames11(8) As Integer
                        Dim masque As Integer
                        For bit = 0 To 7 Step 1
                            ligne = bit + 24
                            masque = CInt(2 ^ bit)
                            bit_set = (CType(octet, Long) And masque) <> 0 ' instruction logique vérifiant la valeur binaire de la lettre analysée
                            If bit_set Then
                                tabtrames11(bit + 1) = 1
                                petite.SetPixel(colonne, ligne, Color.Black)
                            Else
                                tabtrames11(bit + 1) = 0
                                petite.SetPixel(colonne, ligne, Color.White)
                            End If
                            lecteur.Close()
                        Next
                    Next

                    PictureBox1.Image = petite
                End If
                'EXIT 4
                If System.IO.File.Exists(tableaurecup5) Then
                    Dim hexa, octet As String
                    Dim bit As Integer
                    Dim bit_set As Boolean
                    ' Ouvrir le fichier
                    Dim lecteur As System.IO.StreamReader
                    Dim position As Integer
                    Dim colonne As Integer
                    Dim ligne As Integer
                    colonne = -1
                    For position = 1 To 255 Step 2
                        colonne = colonne + 1
                        lecteur = New System.IO.StreamReader(tableaurecup5, True)
                        hexa = Mid(lecteur.ReadLine(), position, 2) ' lecture 1 ligne
                        octet = RVProc.HexStrToInt(hexa)
                        Dim tabtrames11(8) As Integer
                        Dim masque As Integer
                        For bit = 0 To 7 Step 1
                            ligne = bit + 32
                            masque = CInt(2 ^ bit)
                            bit_set = (CType(octet, Long) And masque) <> 0 ' instruction logique vérifiant la valeur binaire de la lettre analysée
                            If bit_set Then
                                tabtrames11(bit + 1) = 1
                                petite.SetPixel(colonne, ligne, Color.Black)
                            Else
                                tabtrames11(bit + 1) = 0
                                petite.SetPixel(colonne, ligne, Color.White)
                            End If


                            lecteur.Close()
                        Next


                    Next

                    PictureBox1.Image = petite

                End If

                ' tableaurecup6 holds the r60 reply, which fills rows 40 to 47.
                If System.IO.File.Exists(tableaurecup6) Then
                    Dim hexa, octet As String
                    Dim bit As Integer
                    Dim bit_set As Boolean
                    ' Ouvrir le fichier
                    Dim lecteur As System.IO.StreamReader
                    Dim position As Integer
                    Dim colonne As Integer
                    Dim ligne As Integer

                    colonne = -1
                    For position = 1 To 255 Step 2
                        colonne = colonne + 1
                        lecteur = New System.IO.StreamReader(tableaurecup6, True)
                        hexa = Mid(lecteur.ReadLine(), position, 2) ' lecture 1 ligne
                        octet = RVProc.HexStrToInt(hexa)
                        Dim tabtrames11(8) As Integer
                        Dim masque As Integer
                        For bit = 0 To 7 Step 1
                            ligne = bit + 40
                            masque = CInt(2 ^ bit)
                            bit_set = (CType(octet, Long) And masque) <> 0 ' instruction logique vérifiant la valeur binaire de la lettre analysée
                            If bit_set Then
                                tabtrames11(bit + 1) = 1
                                petite.SetPixel(colonne, ligne, Color.Black)
                            Else
                                tabtrames11(bit + 1) = 0
                                petite.SetPixel(colonne, ligne, Color.White)
                            End If

                            lecteur.Close()
                        Next

                    Next

                    PictureBox1.Image = petite
                End If
                'EXIT 6
                If System.IO.File.Exists(tableaurecup7) Then
                    Dim hexa, octet As String
                    Dim bit As Integer
                    Dim bit_set As Boolean
                    ' Ouvrir le fichier
                    Dim lecteur As System.IO.StreamReader
                    Dim position As Integer
                    Dim colonne As Integer
                    Dim ligne As Integer
                    colonne = -1
                    For position = 1 To 255 Step 2
                        colonne = colonne + 1
                        lecteur = New System.IO.StreamReader(tableaurecup7, True)
                        hexa = Mid(lecteur.ReadLine(), position, 2) ' lecture 1 ligne
                        octet = RVProc.HexStrToInt(hexa)
                        Dim tabtrames11(8) As Integer
                        Dim masque As Integer
                        For bit = 0 To 7 Step 1
                            ligne = bit + 48
                            masque = CInt(2 ^ bit)
                            bit_set = (CType(octet, Long) And masque) <> 0 ' instruction logique vérifiant la valeur binaire de la lettre analysée
                            If bit_set Then
                                tabtrames11(bit + 1) = 1
                                petite.SetPixel(colonne, ligne, Color.Black)
                            Else
                                tabtrames11(bit + 1) = 0
                                petite.SetPixel(colonne, ligne, Color.White)
                            End If
                            lecteur.Close()
                        Next
                    Next

                    PictureBox1.Image = petite
                End If
                'EXIT 7
                If System.IO.File.Exists(tableaurecup8) Then
                    Dim hexa, octet As String
                    Dim bit As Integer
                    Dim bit_set As Boolean
                    ' Ouvrir le fichier
                    Dim lecteur As System.IO.StreamReader
                    Dim position As Integer
                    Dim colonne As Integer
                    Dim ligne As Integer
                    colonne = -1
                    For position = 1 To 255 Step 2
                        colonne = colonne + 1
                        lecteur = New System.IO.StreamReader(tableaurecup8, True)
                        hexa = Mid(lecteur.ReadLine(), position, 2) ' lecture 1 ligne
                        octet = RVProc.HexStrToInt(hexa)
                        Dim tabtrames11(8) As Integer
                        Dim masque As Integer
                        For bit = 0 To 7 Step 1
                            ' Bit 7 with the offset of 56 lands on row 63, the last row of the
                            ' 64-row bitmap, so this band completes the page.
                            ligne = bit + 56
                            masque = CInt(2 ^ bit)
                            bit_set = (CType(octet, Long) And masque) <> 0 ' instruction logique vérifiant la valeur binaire de la lettre analysée
                            If bit_set Then
                                tabtrames11(bit + 1) = 1
                                petite.SetPixel(colonne, ligne, Color.Black)
                            Else
                                tabtrames11(bit + 1) = 0
                                petite.SetPixel(colonne, ligne, Color.White)
                            End If
                            lecteur.Close()
                        Next
                    Next

                End If

                ' grande is petite enlarged three times in each direction: pixel (x, y) becomes
                ' the 3×3 block from (3x, 3y) to (3x + 2, 3y + 2). Pixel (10, 5), for example,
                ' fills columns 30 to 32 of rows 15 to 17. Pixel (127, 63) ends at (383, 191), the
                ' last pixel of the 384×192 bitmap.
                Dim grande As New Bitmap(384, 192)
                Dim x As Integer
                Dim couleur As Color
                For x = 0 To 127
                    Dim y As Integer
                    For y = 0 To 63
                        couleur = petite.GetPixel(x, y)
                        ' Only pure white, with R, G and B all 255, is copied as white. Every
                        ' other color petite may hold is written as black.
                        If couleur.R = 255 And couleur.G = 255 And couleur.B = 255 Then
                            grande.SetPixel(3 * x, 3 * y, Color.White)
                            grande.SetPixel(3 * x + 1, 3 * y, Color.White)
                            grande.SetPixel(3 * x + 2, 3 * y, Color.White)
                            grande.SetPixel(3 * x, 3 * y + 1, Color.White)
                            grande.SetPixel(3 * x + 1, 3 * y + 1, Color.White)
                            grande.SetPixel(3 * x + 2, 3 * y + 1, Color.White)
                            grande.SetPixel(3 * x, 3 * y + 2, Color.White)
                            grande.SetPixel(3 * x + 1, 3 * y + 2, Color.White)
                            grande.SetPixel(3 * x + 2, 3 * y + 2, Color.White)
                        Else
                            grande.SetPixel(3 * x, 3 * y, Color.Black)
                            grande.SetPixel(3 * x + 1, 3 * y, Color.Black)
                            grande.SetPixel(3 * x + 2, 3 * y, Color.Black)
                            grande.SetPixel(3 * x, 3 * y + 1, Color.Black)
                            grande.SetPixel(3 * x + 1, 3 * y + 1, Color.Black)
                            grande.SetPixel(3 * x + 2, 3 * y + 1, Color.Black)
                            grande.SetPixel(3 * x, 3 * y + 2, Color.Black)
                            grande.SetPixel(3 * x + 1, 3 * y + 2, Color.Black)
                            grande.SetPixel(3 * x + 2, 3 * y + 2, Color.Black)
                        End If
                    Next
                Next
                ImagePrincipale.Image = Nothing
                ImagePrincipale.Image = grande
                ' The small image is saved under cheminfich and the enlarged one under
                ' cheminfichimage, and both names were chosen from this page's ImageType. A page
                ' left by Exit For never reaches these saves.
                PictureBox1.Image.Save(cheminfich)
                ImagePrincipale.Image.Save(cheminfichimage)

                copieparameterfich.Close()
                ' The controls are re-enabled after every page, and the next page disables them
                ' again at the start of its Try.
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
            Next
            copieparameterfich.Close()
            ' Whether the loop ran to 77 or left through Exit For, the folder now receives the
            ' configuration file and the default 0.bmp from the New subfolder.
            cheminfichierreg = "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\SolriRen.ini"
            ' File.Copy without an overwrite flag raises an error if the target exists. The folder
            ' was created empty above, so SolriRen.ini and 0.bmp are not yet in it.
            System.IO.File.Copy("C:\" + nom1 + "\MELBENOR\SolriRen\SolriRen.ini", cheminfichierreg)
            System.IO.File.Copy("C:\" + nom1 + "\MELBENOR\SolriRen\New\0.bmp", "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\0.bmp")
            ' Texte1.bmp is absent when page 1 had ImageType "B" and was saved as 1.bmp, or when
            ' page 1 was never saved. In that case the New subfolder's Texte1.bmp and Texte1+.bmp
            ' are copied in, so the folder ends with a Texte1 pair.
            If Not System.IO.File.Exists("C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\Texte1.bmp") Then
                System.IO.File.Copy("C:\" + nom1 + "\MELBENOR\SolriRen\New\Texte1.bmp", "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\Texte1.bmp")
                System.IO.File.Copy("C:\" + nom1 + "\MELBENOR\SolriRen\New\Texte1+.bmp", "C:\" + nom1 + "\MELBENOR\SolriRen\" & nouveaudossier & "\Texte1+.bmp")
            End If
            '-----------------------------
            If i > 77 Then
                MsgBox("Dossier de configuration créé")
                MsgBox("Traitement terminé")
            End If
        Else
            Dim reaffichage, reaffichage2 As String
            Dim chainestr0 As String
            MsgBox("Veuillez saisir un Nom de Configuration SVP !")
            Dim copieparameterfich As New Menu_General
            ' With no folder name given, the first page of the folder currently shown is prepared
            ' on a separate Menu_General instance. That is Texte1.bmp and its "+" copy when
            ' both exist, otherwise 0.bmp for both views.
            chainestr0 = chemindossier.Text + "\Texte1.bmp"
            reaffichage = chemindossier.Text + "\Texte1+.bmp"
            reaffichage2 = chemindossier.Text + "\0.bmp"
            ' The new instance's buttons are enabled one by one here. This form's own controls,
            ' disabled at the top, are restored at exit0 instead.
            copieparameterfich.ascensdown.Enabled = True
            copieparameterfich.ascensup.Enabled = True
            copieparameterfich.ascenseur.Enabled = True
            copieparameterfich.newbuton.Enabled = True
            copieparameterfich.editbuton.Enabled = True
            copieparameterfich.downloadbuton.Enabled = True
            copieparameterfich.downloadbutontot.Enabled = True
            copieparameterfich.uploadbuton.Enabled = True
            copieparameterfich.uploadbutontot.Enabled = True
            copieparameterfich.importimage.Enabled = True
            copieparameterfich.settingsbuton.Enabled = True

            ' When the Texte1 pair is not complete, 0.bmp has to exist in the folder.
            ' Image.FromFile raises an error for a missing file, and no Try surrounds these calls.
            If System.IO.File.Exists(chainestr0) And System.IO.File.Exists(reaffichage) Then
                copieparameterfich.chemindossier.Text = chemindossier.Text
                copieparameterfich.ImagePrincipale.Image = Nothing
                copieparameterfich.PictureBox1.Image = Nothing
                copieparameterfich.ImagePrincipale.Image = Image.FromFile(reaffichage)
                copieparameterfich.PictureBox1.Image = Image.FromFile(chainestr0)
                copieparameterfich.CheckBox1.Checked = True
                copieparameterfich.Etage.Text = "Image 01"

            Else
                copieparameterfich.chemindossier.Text = chemindossier.Text
                copieparameterfich.ImagePrincipale.Image = Nothing
                copieparameterfich.PictureBox1.Image = Nothing
                copieparameterfich.ImagePrincipale.Image = Image.FromFile(reaffichage2)
                copieparameterfich.PictureBox1.Image = Image.FromFile(reaffichage2)
                copieparameterfich.CheckBox1.Checked = True
                copieparameterfich.Etage.Text = "Image 01"


            End If

            copieparameterfich.Etage.Text = "Image 01"

        End If
exit0:
        ' solriren1 is a separate Menu_General. This form's own image boxes keep whatever they
        ' held when control reached exit0.
        Dim solriren1 As New Menu_General
        solriren1.Etage.Text = "Image 01"
        'reload----------------------------------------
        Dim reaffichage0, reaffichage10, reaffichage20 As String
        ' The reload uses chemindossier.Text, the folder this form already shows. It loads
        ' Texte1.bmp and Texte1+.bmp when both are present, and 0.bmp otherwise.
        reaffichage0 = chemindossier.Text + "\Texte1.bmp"
        reaffichage10 = chemindossier.Text + "\Texte1+.bmp"
        reaffichage20 = chemindossier.Text + "\0.bmp"
        ' The same controls are disabled again while solriren1 is filled, then enabled below just
        ' before the final message.
        downloadbuton.Enabled = False
        downloadbutontot.Enabled = False
        uploadbuton.Enabled = False
        uploadbutontot.Enabled = False
        importimage.Enabled = False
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

        ' And evaluates both File.Exists calls, and the Texte1 pair is loaded only when both files
        ' are present. A folder with just Texte1.bmp falls back to 0.bmp for both views.
        If System.IO.File.Exists(reaffichage0) And System.IO.File.Exists(reaffichage10) Then
            solriren1.chemindossier.Text = chemindossier.Text
            solriren1.fleche3.Visible = (False)
            solriren1.ImagePrincipale.Image = Nothing
            solriren1.PictureBox1.Image = Nothing
            ' Image.FromFile keeps each file open for as long as the image is alive. These files
            ' cannot be replaced or deleted while solriren1 holds them.
            solriren1.ImagePrincipale.Image = Image.FromFile(reaffichage10)
            solriren1.PictureBox1.Image = Image.FromFile(reaffichage0)
            solriren1.CheckBox1.Checked = True
            solriren1.Etage.Text = "Image 01"
            ' The port for the reloaded form is read from the [communication] section, key "port",
            ' of that folder's SolriRen.ini, with "COM1" passed as the fallback argument.
            RVProc.Get_Private_Profile_String("communication", "port", "COM1", j, solriren1.chemindossier.Text + "\SolriRen.ini")
            solriren1.port.Text = j

        Else
            solriren1.chemindossier.Text = chemindossier.Text
            solriren1.fleche3.Visible = (False)
            solriren1.ImagePrincipale.Image = Nothing
            solriren1.PictureBox1.Image = Nothing
            solriren1.ImagePrincipale.Image = Image.FromFile(reaffichage20)
            solriren1.PictureBox1.Image = Image.FromFile(reaffichage20)
            solriren1.CheckBox1.Checked = True
            solriren1.Etage.Text = "Image 01"
            RVProc.Get_Private_Profile_String("communication", "port", "COM1", j, solriren1.chemindossier.Text + "\SolriRen.ini")
            solriren1.port.Text = j

        End If

        Me.Visible = True
        ' Besides the controls disabled at the top, this list also enables MenuItem9, MenuItem10,
        ' MenuItem4, MenuItem5 and MenuItem11.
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
        'reload----------------------------------------
        MsgBox("TRAITEMENT TERMINE")
    End Sub
End Class
