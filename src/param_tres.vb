' Lets the user pick a serial port and LCD display settings, writes them to SolriRen.ini in the
' folder held by Label1, and sends them to the display through the MSComm2 control of
' Menu_General. OKPORT_Click refreshes the menu's preview images, saves the settings, encodes each
' numeric field as fixed-width hex, then runs a two-step handshake: send "connect" and wait for
' its echo, then send the configuration frame and wait for its acknowledgement. CANCELPORT_Click
' refreshes the menu the same way and rewrites the stored port without sending anything.
' paramètres_Load fills the fields from the ini, and each field's change handler re-enables OK.
Option Strict Off
Option Explicit On

''' <summary>
''' Dialog for the port choice and display settings. It saves them to SolriRen.ini and pushes
''' them to the display in one configuration frame.
''' </summary>
Public Class paramètres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Port number taken from the checked radio button, COM1 to COM4 giving 1 to 4, and assigned to
    ''' MSComm2.CommPort before the port opens. If no radio button is checked, it keeps its previous
    ''' value, which is 0 on a fresh form.
    ''' </summary>
    Public PortSelectionné As Byte
    ''' <summary>
    ''' Every Menu_General reference in this class goes to the instance created with this field: its
    ''' preview boxes, buttons, menu items and the MSComm2 serial control.
    ''' </summary>
    Private Menu_General As New SolriRen.Menu_General

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Works in four stages: refresh the menu preview, save every setting to the ini, check and
    ''' hex-encode the fields, then run the serial exchange. A refused field ends the method with a
    ''' message before the port is touched. The timeout, mismatch and success paths each close the
    ''' port.
    ''' </summary>
    Private Sub OKPORT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKPORT.Click
        Dim imagefond, imagefond_otherfile, cheminfond As String
        Dim tramecontraste, tramebacklight, tramescroll, tramereverse As String
        Dim tramedelai, tramedelai40, trametrame40, temptrametrame40 As String
        Dim envoitrameSET, recuperedata As String
        Dim arrivedata, reponsetrameSET As Object
        Dim trame51 As String
        Dim RepRegistry, RepSystem, OSVersion, RepProgrammes As String
        Dim namepath, eff As String
        Dim secondes As Object
        Dim debut As Object


        'détermination du répertoire de lecture du fichier ini
        RepRegistry = "Program Files"
        RepSystem = "Program Files"
        OSVersion = System.Environment.OSVersion.ToString
        ' Both folder names are "Program Files", so RepProgrammes has the same value whatever the OS
        ' version string is.
        If Mid(OSVersion, 1, 24) = "Microsoft Windows NT 5.1" Then
            RepProgrammes = RepRegistry
        Else
            RepProgrammes = RepSystem
        End If

        namepath = Label1.Text 'ou "C:\Program Files\MELBENOR\SolriRen\" mais problème rencontré avec operating system / locale , d'où la label invisible

        'récupération des infos sur les images (bmp ou texte)
        If namepath <> "C:\" + RepProgrammes + "\MELBENOR\SolriRen\" Then
            ' The block is skipped when the folder is exactly the Program Files install path with
            ' a trailing backslash. The image paths then stay unset, and the preview below falls
            ' back to 0.bmp because File.Exists returns False for Nothing. The section name comes
            ' from the slider value: Str(5) gives " 5", so Trim makes the section "Image5". A
            ' missing ImageType key falls back to "T", which takes the text branch.
            Call Get_Private_Profile_String("Image" & Microsoft.VisualBasic.Trim(Str(Menu_General.ascenseur.Value)), "ImageType", "T", eff, namepath + "\SolriRen.ini")

            ' Only an exact "B" after trimming selects the bitmap case. Any other value, including
            ' a lowercase "b", is treated as text.
            If Microsoft.VisualBasic.Trim(eff) = "B" Then 'cas ou c'est une image (bmp)
                'CHOIX DES BOUTONS
                Menu_General.chemindossier.Text = namepath
                Menu_General.CheckBox1.Checked = False

                'mise à jour de l'image
                If System.IO.File.Exists(namepath & "\" & Menu_General.ascenseur.Value & ".bmp") Then
                    ' Slider 3 gives 3.bmp and its companion 3+.bmp. The companion is not checked
                    ' here; if it is absent, the check further down shows 0.bmp in both boxes.
                    imagefond = namepath & "\" & Menu_General.ascenseur.Value & ".bmp"
                    imagefond_otherfile = namepath & "\" & Menu_General.ascenseur.Value & "+.bmp"
                Else
                    ' Without <n>.bmp, both paths point to 0.bmp.
                    imagefond = namepath & "\" & "0.bmp"
                    imagefond_otherfile = namepath & "\" & "0.bmp"
                End If


            Else 'cas du texte

                'CHOIX DES BOUTONS
                Menu_General.chemindossier.Text = namepath
                Menu_General.CheckBox1.Checked = True


                'mise à jour de l'image
                imagefond = namepath & "\" & "Texte" & Menu_General.ascenseur.Value & ".bmp"
                imagefond_otherfile = namepath & "\" & "Texte" & Menu_General.ascenseur.Value & "+.bmp"

            End If
        End If

        'mise à jour de l'image de fond (0.bmp par défaut)
        cheminfond = namepath & "\" & "0.bmp"

        'CHOIX DES BOUTONS
        Menu_General.ascensdown.Enabled = True
        Menu_General.ascensup.Enabled = True
        Menu_General.ascenseur.Enabled = True
        Menu_General.newbuton.Enabled = True
        Menu_General.editbuton.Enabled = True
        Menu_General.downloadbuton.Enabled = True
        Menu_General.downloadbutontot.Enabled = True
        Menu_General.uploadbuton.Enabled = True
        Menu_General.uploadbutontot.Enabled = True
        Menu_General.importimage.Enabled = True
        Menu_General.settingsbuton.Enabled = True
        Menu_General.policebutton.Enabled = True

        'CHOIX DU TEXTE
        Menu_General.newmenu.Enabled = True
        Menu_General.MenuItem3.Enabled = True
        Menu_General.MenuItem4.Enabled = True
        Menu_General.MenuItem7.Enabled = True
        Menu_General.MenuItem9.Enabled = True
        Menu_General.MenuItem2.Enabled = True
        Menu_General.MenuItem14.Enabled = True
        Menu_General.MenuItem10.Enabled = True
        Menu_General.MenuItem5.Enabled = True
        Menu_General.MenuItem11.Enabled = True

        Menu_General.Etage.Text = "Image 01" 'remise à la position initiale
        Menu_General.fleche3.Visible = False

        ' The "+" file goes to ImagePrincipale and the plain file to PictureBox1, and both files
        ' must exist. Otherwise both boxes show 0.bmp, which must be present: Image.FromFile
        ' raises when a file is missing, and this part runs outside any Try.
        If System.IO.File.Exists(imagefond) And System.IO.File.Exists(imagefond_otherfile) Then
            Menu_General.chemindossier.Text = namepath
            ' Clearing each box before loading means a failing FromFile leaves the box empty
            ' rather than still showing the previous image.
            Menu_General.ImagePrincipale.Image = Nothing
            Menu_General.PictureBox1.Image = Nothing
            Menu_General.ImagePrincipale.Image = Image.FromFile(imagefond_otherfile)
            Menu_General.PictureBox1.Image = Image.FromFile(imagefond)
        Else
            Menu_General.chemindossier.Text = namepath
            Menu_General.ImagePrincipale.Image = Nothing
            Menu_General.PictureBox1.Image = Nothing
            Menu_General.ImagePrincipale.Image = Image.FromFile(cheminfond)
            Menu_General.PictureBox1.Image = Image.FromFile(cheminfond)
            Menu_General.Etage.Text = "Image 01" 'remise à la position initiale
            Menu_General.fleche3.Visible = False
        End If

        ' The first checked radio button wins. COMn maps to port number n, is shown in the menu
        ' and in portrecup (which paramètres_Load reads to preselect the button next time), and is
        ' stored under communication/port.
        If Com1.Checked = True Then
            PortSelectionné = 1
            Menu_General.port.Text = "COM1"
            portrecup.Text = "COM1"
            Call Put_Private_Profile_String("communication", "port", "COM1", namepath + "\SolriRen.ini")
        ElseIf Com2.Checked = True Then
            PortSelectionné = 2
            Menu_General.port.Text = "COM2"
            portrecup.Text = "COM2"
            Call Put_Private_Profile_String("communication", "port", "COM2", namepath + "\SolriRen.ini")
        ElseIf Com3.Checked = True Then
            PortSelectionné = 3
            Menu_General.port.Text = "COM3"
            portrecup.Text = "COM3"
            Call Put_Private_Profile_String("communication", "port", "COM3", namepath + "\SolriRen.ini")
        ElseIf Com4.Checked = True Then
            PortSelectionné = 4
            Menu_General.port.Text = "COM4"
            portrecup.Text = "COM4"
            Call Put_Private_Profile_String("communication", "port", "COM4", namepath + "\SolriRen.ini")
        End If

        ' Field text is stored as typed, before the range checks below, so a value refused later
        ' is still in the ini. Backlight is stored under the key "blacklight", the same key
        ' paramètres_Load reads back.
        Call Put_Private_Profile_String("communication", "contraste", contraste.Text, namepath + "\SolriRen.ini")
        Call Put_Private_Profile_String("communication", "blacklight", backlight.Text, namepath + "\SolriRen.ini")
        Call Put_Private_Profile_String("communication", "tpsscroll", tpsscroll.Text, namepath + "\SolriRen.ini")
        ' Checkboxes are saved as the literal strings "false" and "true". paramètres_Load treats
        ' anything other than "false" as checked.
        If checkreverse.Checked = False Then
            Call Put_Private_Profile_String("communication", "reverse", "false", namepath + "\SolriRen.ini")
        Else
            Call Put_Private_Profile_String("communication", "reverse", "true", namepath + "\SolriRen.ini")
        End If
        If T51CHECK.Checked = False Then
            Call Put_Private_Profile_String("communication", "trame51", "false", namepath + "\SolriRen.ini")
        Else
            Call Put_Private_Profile_String("communication", "trame51", "true", namepath + "\SolriRen.ini")
        End If

        Call Put_Private_Profile_String("communication", "delai", delaisec.Text, namepath + "\SolriRen.ini")
        Call Put_Private_Profile_String("communication", "periode", periodesec.Text, namepath + "\SolriRen.ini")
        If NUMETCHECK.Checked = False Then
            Call Put_Private_Profile_String("communication", "altnumet", "false", namepath + "\SolriRen.ini")
        Else
            Call Put_Private_Profile_String("communication", "altnumet", "true", namepath + "\SolriRen.ini")
        End If

        If T40CHECK.Checked = False Then
            Call Put_Private_Profile_String("communication", "alttrame40", "false", namepath + "\SolriRen.ini")
        Else
            Call Put_Private_Profile_String("communication", "alttrame40", "true", namepath + "\SolriRen.ini")
        End If

        ' OK stays disabled during the exchange. It is enabled again on every failure of the exchange and by
        ' any change to a field or radio button.
        OKPORT.Enabled = False

        ' With Option Strict Off, the text is converted to a number for these comparisons.
        ' Non-numeric or empty text is refused with the same message as a value out of range.
        If IsNumeric(contraste.Text) AndAlso (contraste.Text > 23 And contraste.Text < 49) Then
            ' Every value from 24 to 48 has two hex digits (24 is "18", 48 is "30"), and 34
            ' becomes "22". The frame needs exactly two characters in this position.
            If Hex(contraste.Text).Length = 2 Then
                tramecontraste = Microsoft.VisualBasic.Hex(contraste.Text)
            Else
                tramecontraste = "0" & Hex(contraste.Text)
            End If
        Else
            MsgBox("Veuillez corriger le contraste SVP (24-48)")
            Exit Sub
        End If
        If IsNumeric(backlight.Text) AndAlso (backlight.Text > 0 And backlight.Text < 256) Then
            ' Values 1 to 15 give a single hex digit and get a leading zero: 5 becomes "05", and
            ' 150 becomes "96".
            If Hex(backlight.Text).Length = 2 Then
                tramebacklight = Microsoft.VisualBasic.Hex(backlight.Text)
            Else
                tramebacklight = "0" & Hex(backlight.Text)
            End If
        Else
            MsgBox("Veuillez corriger le backlight SVP (1-255)")
            Exit Sub
        End If
        If IsNumeric(tpsscroll.Text) AndAlso (tpsscroll.Text > 0 And tpsscroll.Text < 256) Then
            ' Same two-digit encoding: the default 30 becomes "1E".
            If Hex(tpsscroll.Text).Length = 2 Then
                tramescroll = Microsoft.VisualBasic.Hex(tpsscroll.Text)
            Else
                tramescroll = "0" & Hex(tpsscroll.Text)
            End If
        Else
            MsgBox("Veuillez corriger le temps de scroll SVP (1-255)")
            Exit Sub
        End If

        If checkreverse.Checked Then
            ' Each flag takes one character in the frame, since Hex(1) is "1" and Hex(0) is "0".
            tramereverse = Microsoft.VisualBasic.Hex(1)
        Else
            tramereverse = Microsoft.VisualBasic.Hex(0)
        End If

        If T51CHECK.Checked Then
            trame51 = Microsoft.VisualBasic.Hex(1)
        Else
            trame51 = Microsoft.VisualBasic.Hex(0)
        End If

        If IsNumeric(delaisec.Text) AndAlso (delaisec.Text > 1 And delaisec.Text < 301) Then
            ' The delay takes four hex digits, padded with zeros according to the length of Hex: 5
            ' becomes "0005", 255 becomes "00FF", and 300 becomes "012C".
            If Hex(delaisec.Text).Length = 4 Then
                tramedelai = Microsoft.VisualBasic.Hex(delaisec.Text)
            ElseIf Hex(delaisec.Text).Length = 3 Then
                tramedelai = "0" & Microsoft.VisualBasic.Hex(delaisec.Text)
            ElseIf Hex(delaisec.Text).Length = 2 Then
                tramedelai = "00" & Microsoft.VisualBasic.Hex(delaisec.Text)
            ElseIf Hex(delaisec.Text).Length = 1 Then
                tramedelai = "000" & Microsoft.VisualBasic.Hex(delaisec.Text)
            End If
        Else
            MsgBox("Veuillez corriger le délai entre 2 affichages SVP (2-300)")
            Exit Sub
        End If

        If IsNumeric(periodesec.Text) AndAlso (periodesec.Text > 1 And periodesec.Text < 301) Then
            ' The period uses the same four-digit padding as the delay, so 5 gives "0005".
            If Hex(periodesec.Text).Length = 4 Then
                tramedelai40 = Microsoft.VisualBasic.Hex(periodesec.Text)
            ElseIf Hex(periodesec.Text).Length = 3 Then
                tramedelai40 = "0" & Microsoft.VisualBasic.Hex(periodesec.Text)
            ElseIf Hex(periodesec.Text).Length = 2 Then
                tramedelai40 = "00" & Microsoft.VisualBasic.Hex(periodesec.Text)
            ElseIf Hex(periodesec.Text).Length = 1 Then
                tramedelai40 = "000" & Microsoft.VisualBasic.Hex(periodesec.Text)
            End If
        Else
            MsgBox("Veuillez corriger la période de déclenchement SVP (2-300)")
            Exit Sub
        End If

        ' The last two flags close the frame, numet first and then trame40.
        If NUMETCHECK.Checked Then
            trametrame40 = Microsoft.VisualBasic.Hex(1)
        Else
            trametrame40 = Microsoft.VisualBasic.Hex(0)
        End If

        If T40CHECK.Checked Then
            temptrametrame40 = Microsoft.VisualBasic.Hex(1)
        Else
            temptrametrame40 = Microsoft.VisualBasic.Hex(0)
        End If

        ' Errors while setting the port number or line settings are ignored here. A bad port then
        ' shows up when the port is opened in the next Try and is handled by that Try's Catch.
        Try
            'réglage des paramètres du port de communication
            Menu_General.MSComm2.CommPort = PortSelectionné
            ' The MSComm settings string: 38400 baud, no parity, 8 data bits, 1 stop bit.
            Menu_General.MSComm2.Settings = "38400,N,8,1"
            Menu_General.MSComm2.RThreshold = 1
        Catch ex As Exception
        End Try

        Try
            'ouverture du port de communication
            Menu_General.MSComm2.PortOpen = True
            ' The exchange opens with the word "connect", and the reply is awaited below until a
            ' carriage return arrives.
            Menu_General.MSComm2.Output = "connect"
            ' arrivedata accumulates every read. MSComm Input returns only what is buffered at
            ' that moment, which may be just part of the reply.
            arrivedata = ""
            secondes = 0
            debut = Now

            'attente de retour connect ok
            Do
                ' DoEvents keeps the window responsive while polling. The loop ends when a
                ' carriage return appears or after more than 100 seconds. With Option Strict Off,
                ' the InStr position and the Boolean are combined by a bitwise Or, and any nonzero
                ' result ends the loop.
                System.Windows.Forms.Application.DoEvents()
                secondes = DateDiff(DateInterval.Second, debut, Now)
                arrivedata = arrivedata + Menu_General.MSComm2.Input
            Loop Until InStr(arrivedata, vbCr) Or secondes > 100

            ' On timeout, the remaining input is read out of the buffer, the port is closed and OK
            ' is re-enabled so the user can try again.
            If secondes > 100 Then
                MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                While Menu_General.MSComm2.InBufferCount <> 0
                    recuperedata = recuperedata + Menu_General.MSComm2.Input
                End While
                Menu_General.MSComm2.PortOpen = False
                OKPORT.Enabled = True
                Exit Sub
            End If

            'pour le connect ok
            If arrivedata = "connect" & vbCr Then

                'envoi de la trame de set parameters
                envoitrameSET = "control00w00" & tramecontraste & tramebacklight & tramescroll & tramereverse & trame51 & tramedelai & tramedelai40 & trametrame40 & temptrametrame40
                ' Only a reply of exactly "connect" plus a carriage return reaches this point.
                ' With the ini defaults (34, 150, 30, flags unchecked, 5, 5), the frame is
                ' "control00w00" followed by "22","96","1E","0","0","0005","0005","0","0", giving
                ' "control00w0022961E000005000500", which is 18 characters after the prefix.
                Attente(100)
                ' The frame and its CRLF terminator are written by two separate Output calls.
                Menu_General.MSComm2.Output = envoitrameSET

                'recuperation du acquit de la trame de SET
                Menu_General.MSComm2.Output = vbCrLf
                ' The acknowledgement is collected the same way as the connect reply, with a fresh
                ' 100-second limit.
                reponsetrameSET = ""
                secondes = 0
                debut = Now
                'attente retour acquit du setparameters
                Do
                    System.Windows.Forms.Application.DoEvents()
                    secondes = DateDiff(DateInterval.Second, debut, Now)
                    reponsetrameSET = reponsetrameSET + Menu_General.MSComm2.Input
                Loop Until InStr(reponsetrameSET, vbCr) Or secondes > 100

                If secondes > 100 Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                    While Menu_General.MSComm2.InBufferCount <> 0
                        recuperedata = recuperedata + Menu_General.MSComm2.Input
                    End While
                    Menu_General.MSComm2.PortOpen = False 'fermeture du port de communication
                    OKPORT.Enabled = True
                    Exit Sub
                End If

                'lecture du retour de la trame de SET
                If reponsetrameSET = "control00w00" & vbCr Then
                    'si sauvegarde de la trame de SET ok
                    Attente(100)
                    ' Success requires the display to answer with exactly the frame prefix
                    ' "control00w00" plus a carriage return. Any extra or missing character goes
                    ' to the failure branch.
                    MsgBox("Paramètres enregistrés dans l'afficheur LCD")

                    'fermeture du port de communication
                    While Menu_General.MSComm2.InBufferCount <> 0
                        recuperedata = recuperedata + Menu_General.MSComm2.Input
                    End While

                    Menu_General.MSComm2.PortOpen = False
                    OKPORT.Enabled = True

                    ' The dialog hides itself and shows the menu only on success; on every failure
                    ' branch it stays open for another attempt.
                    Me.Visible = False
                    Menu_General.Visible = True
                    Menu_General.Etage.Text = "Image 01" 'remise à la position initiale
                    Menu_General.fleche3.Visible = False
                Else
                    ' The display answered with a carriage return, but not with the expected
                    ' acknowledgement.
                    MsgBox("Problème d'enregistrement des paramètres")
                    While Menu_General.MSComm2.InBufferCount <> 0
                        recuperedata = recuperedata + Menu_General.MSComm2.Input
                    End While
                    Menu_General.MSComm2.PortOpen = False
                    OKPORT.Enabled = True
                End If

            Else
                ' Reached when the first reply contains a carriage return but is not exactly
                ' "connect" followed by it.
                MsgBox("Problème de déconnexion")
                While Menu_General.MSComm2.InBufferCount <> 0
                    recuperedata = recuperedata + Menu_General.MSComm2.Input
                End While
                Menu_General.MSComm2.PortOpen = False
                OKPORT.Enabled = True

            End If

        Catch ex As Exception

            ' Any exception raised in the exchange lands here, for example when the port cannot be
            ' opened. The port and settings are written to the ini again with the same values as
            ' before the send, and then the user is asked to check that the port is available.
            If Com1.Checked = True Then
                PortSelectionné = 1
                Menu_General.port.Text = "COM1"
                portrecup.Text = "COM1"
                Call Put_Private_Profile_String("communication", "port", "COM1", namepath + "\SolriRen.ini")
            ElseIf Com2.Checked = True Then
                PortSelectionné = 2
                Menu_General.port.Text = "COM2"
                portrecup.Text = "COM2"
                Call Put_Private_Profile_String("communication", "port", "COM2", namepath + "\SolriRen.ini")
            ElseIf Com3.Checked = True Then
                PortSelectionné = 3
                Menu_General.port.Text = "COM3"
                portrecup.Text = "COM3"
                Call Put_Private_Profile_String("communication", "port", "COM3", namepath + "\SolriRen.ini")
            ElseIf Com4.Checked = True Then
                PortSelectionné = 4
                Menu_General.port.Text = "COM4"
                portrecup.Text = "COM4"
                Call Put_Private_Profile_String("communication", "port", "COM4", namepath + "\SolriRen.ini")
            End If

            Call Put_Private_Profile_String("communication", "contraste", contraste.Text, namepath + "\SolriRen.ini")
            Call Put_Private_Profile_String("communication", "blacklight", backlight.Text, namepath + "\SolriRen.ini")
            Call Put_Private_Profile_String("communication", "tpsscroll", tpsscroll.Text, namepath + "\SolriRen.ini")
            If checkreverse.Checked = False Then
                Call Put_Private_Profile_String("communication", "reverse", "false", namepath + "\SolriRen.ini")
            Else
                Call Put_Private_Profile_String("communication", "reverse", "true", namepath + "\SolriRen.ini")
            End If
            If T51CHECK.Checked = False Then
                Call Put_Private_Profile_String("communication", "trame51", "false", namepath + "\SolriRen.ini")
            Else
                Call Put_Private_Profile_String("communication", "trame51", "true", namepath + "\SolriRen.ini")
            End If

            Call Put_Private_Profile_String("communication", "delai", delaisec.Text, namepath + "\SolriRen.ini")
            Call Put_Private_Profile_String("communication", "periode", periodesec.Text, namepath + "\SolriRen.ini")
            If NUMETCHECK.Checked = False Then
                Call Put_Private_Profile_String("communication", "altnumet", "false", namepath + "\SolriRen.ini")
            Else
                Call Put_Private_Profile_String("communication", "altnumet", "true", namepath + "\SolriRen.ini")
            End If

            If T40CHECK.Checked = False Then
                Call Put_Private_Profile_String("communication", "alttrame40", "false", namepath + "\SolriRen.ini")
            Else
                Call Put_Private_Profile_String("communication", "alttrame40", "true", namepath + "\SolriRen.ini")
            End If

            ' Whatever is still in the input buffer is read out before the message.
            While Menu_General.MSComm2.InBufferCount <> 0
                recuperedata = recuperedata + Menu_General.MSComm2.Input
            End While

            MsgBox("Veuillez vérifier que le port sélectionné est disponible")
            OKPORT.Enabled = True

        End Try

    End Sub

    ''' <summary>
    ''' Leaves the dialog without sending. It refreshes the menu preview as OK does, hides the
    ''' dialog, shows the menu and rewrites the stored port; the fields edited in this dialog are
    ''' neither saved nor sent.
    ''' </summary>
    Private Sub CANCELPORT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CANCELPORT.Click
        Dim imagefond, imagefond_otherfile, cheminfond, namepath As String
        Dim RepRegistry, RepSystem, OSVersion, RepProgrammes As String
        Dim eff As String

        'détermination du répertoire de lecture du fichier ini
        RepRegistry = "Program Files"
        RepSystem = "Program Files"
        OSVersion = System.Environment.OSVersion.ToString

        If Mid(OSVersion, 1, 24) = "Microsoft Windows NT 5.1" Then
            RepProgrammes = RepRegistry
        Else
            RepProgrammes = RepSystem
        End If
        namepath = Label1.Text 'ou "C:\Program Files\MELBENOR\SolriRen\" mais problème rencontré avec operating system / locale , d'où la label invisible

        'récupération des infos sur les images (bmp ou texte)
        If namepath <> "C:\" + RepProgrammes + "\MELBENOR\SolriRen\" Then
            ' Same section lookup as in OKPORT_Click: slider 3 reads the section "Image3".
            Call Get_Private_Profile_String("Image" & Microsoft.VisualBasic.Trim(Str(Menu_General.ascenseur.Value)), "ImageType", "T", eff, namepath + "\SolriRen.ini")


            If Microsoft.VisualBasic.Trim(eff) = "B" Then 'cas ou c'est une image (bmp)
                'CHOIX DES BOUTONS
                Menu_General.chemindossier.Text = namepath
                Menu_General.CheckBox1.Checked = False

                'mise à jour de l'image
                If System.IO.File.Exists(namepath & "\" & Menu_General.ascenseur.Value & ".bmp") Then
                    imagefond = namepath & "\" & Menu_General.ascenseur.Value & ".bmp"
                    imagefond_otherfile = namepath & "\" & Menu_General.ascenseur.Value & "+.bmp"
                Else
                    imagefond = namepath & "\" & "0.bmp"
                    imagefond_otherfile = namepath & "\" & "0.bmp"
                End If

            Else 'cas du texte

                'CHOIX DES BOUTONS
                Menu_General.chemindossier.Text = namepath
                Menu_General.CheckBox1.Checked = True


                'mise à jour de l'image
                imagefond = namepath & "\" & "Texte" & Menu_General.ascenseur.Value & ".bmp"
                imagefond_otherfile = namepath & "\" & "Texte" & Menu_General.ascenseur.Value & "+.bmp"

            End If

        End If

        'mise à jour de l'image de fond (0.bmp par défaut)
        cheminfond = namepath & "\" & "0.bmp"

        'CHOIX DES BOUTONS
        Menu_General.ascensdown.Enabled = True
        Menu_General.ascensup.Enabled = True
        Menu_General.ascenseur.Enabled = True
        Menu_General.newbuton.Enabled = True
        Menu_General.editbuton.Enabled = True
        Menu_General.downloadbuton.Enabled = True
        Menu_General.downloadbutontot.Enabled = True
        Menu_General.uploadbuton.Enabled = True
        Menu_General.uploadbutontot.Enabled = True
        Menu_General.importimage.Enabled = True
        Menu_General.settingsbuton.Enabled = True
        Menu_General.policebutton.Enabled = True

        'CHOIX DU TEXTE
        Menu_General.newmenu.Enabled = True
        Menu_General.MenuItem3.Enabled = True
        Menu_General.MenuItem4.Enabled = True
        Menu_General.MenuItem7.Enabled = True
        Menu_General.MenuItem9.Enabled = True
        Menu_General.MenuItem2.Enabled = True
        Menu_General.MenuItem14.Enabled = True
        Menu_General.MenuItem10.Enabled = True
        Menu_General.MenuItem5.Enabled = True
        Menu_General.MenuItem11.Enabled = True

        Menu_General.Etage.Text = "Image 01" 'remise à la position initiale
        Menu_General.fleche3.Visible = False

        ' Same rule as in OK: both the plain and "+" files must exist, otherwise 0.bmp fills both
        ' boxes and must itself be present.
        If System.IO.File.Exists(imagefond) And System.IO.File.Exists(imagefond_otherfile) Then
            Menu_General.ImagePrincipale.Image = Nothing
            Menu_General.PictureBox1.Image = Nothing
            Menu_General.ImagePrincipale.Image = Image.FromFile(imagefond_otherfile)
            Menu_General.PictureBox1.Image = Image.FromFile(imagefond)
            Menu_General.Etage.Text = "Image 01" 'remise à la position initiale
            Menu_General.fleche3.Visible = False
        Else

            Menu_General.ImagePrincipale.Image = Nothing
            Menu_General.PictureBox1.Image = Nothing
            Menu_General.ImagePrincipale.Image = Image.FromFile(cheminfond)
            Menu_General.PictureBox1.Image = Image.FromFile(cheminfond)
            Menu_General.Etage.Text = "Image 01" 'remise à la position initiale
            Menu_General.fleche3.Visible = False
        End If

        Me.Visible = False
        Menu_General.Visible = True
        Menu_General.Etage.Text = "Image 01" 'remise à la position initiale
        Menu_General.fleche3.Visible = False

        'chargement du port de communication depuis le fichier .ini
        Call Get_Private_Profile_String("communication", "port", "COM1", Menu_General.port.Text, Menu_General.chemindossier.Text + "\SolriRen.ini")
        If Menu_General.port.Text = "COM1" Then
            Call Put_Private_Profile_String("communication", "port", "COM1", namepath + "\SolriRen.ini")
        ElseIf Menu_General.port.Text = "COM2" Then
            Call Put_Private_Profile_String("communication", "port", "COM2", namepath + "\SolriRen.ini")
        ElseIf Menu_General.port.Text = "COM3" Then
            Call Put_Private_Profile_String("communication", "port", "COM3", namepath + "\SolriRen.ini")
        ElseIf Menu_General.port.Text = "COM4" Then
            Call Put_Private_Profile_String("communication", "port", "COM4", namepath + "\SolriRen.ini")
        End If

    End Sub

    ''' <summary>
    ''' Fills the fields from SolriRen.ini, using the designer defaults when a key is missing.
    ''' </summary>
    Private Sub paramètres_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim altnumet, alttrame40, reverse, trame51 As String

        ' OK sets portrecup to COMn. Any other text leaves every radio button in its designer
        ' state.
        If portrecup.Text = "COM1" Then
            Com1.Checked = True
        ElseIf portrecup.Text = "COM2" Then
            Com2.Checked = True
        ElseIf portrecup.Text = "COM3" Then
            Com3.Checked = True
        ElseIf portrecup.Text = "COM4" Then
            Com4.Checked = True
        End If

        'chargement des infos depuis le fichier .ini
        Call Get_Private_Profile_String("communication", "contraste", "34", contraste.Text, Label1.Text + "\SolriRen.ini")

        Call Get_Private_Profile_String("communication", "blacklight", "150", backlight.Text, Label1.Text + "\SolriRen.ini")

        Call Get_Private_Profile_String("communication", "tpsscroll", "30", tpsscroll.Text, Label1.Text + "\SolriRen.ini")

        Call Get_Private_Profile_String("communication", "reverse", "false", reverse, Label1.Text + "\SolriRen.ini")
        ' Only the exact lowercase "false" unchecks the box; "False", "0" or any other text checks
        ' it.
        If reverse = "false" Then
            checkreverse.Checked = False
        Else
            checkreverse.Checked = True
        End If

        Call Get_Private_Profile_String("communication", "trame51", "false", trame51, Label1.Text + "\SolriRen.ini")
        If trame51 = "false" Then
            T51CHECK.Checked = False
        Else
            T51CHECK.Checked = True
        End If

        ' Delay and period default to 5, which encode as "0005" in the frame.
        Call Get_Private_Profile_String("communication", "delai", "5", delaisec.Text, Label1.Text + "\SolriRen.ini")
        Call Get_Private_Profile_String("communication", "periode", "5", periodesec.Text, Label1.Text + "\SolriRen.ini")
        Call Get_Private_Profile_String("communication", "altnumet", "false", altnumet, Label1.Text + "\SolriRen.ini")
        If altnumet = "false" Then
            NUMETCHECK.Checked = False
        Else
            NUMETCHECK.Checked = True
        End If

        Call Get_Private_Profile_String("communication", "alttrame40", "false", alttrame40, Label1.Text + "\SolriRen.ini")
        If alttrame40 = "false" Then
            T40CHECK.Checked = False
        Else
            T40CHECK.Checked = True
        End If

    End Sub


    ''' <summary>
    ''' These handlers also fire when paramètres_Load changes a value, so OK can already be enabled
    ''' when the dialog first appears.
    ''' </summary>
    Private Sub Com1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Com1.CheckedChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub Com2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Com2.CheckedChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub Com3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Com3.CheckedChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub Com4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Com4.CheckedChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub contraste_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contraste.TextChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub backlight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles backlight.TextChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub tpsscroll_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpsscroll.TextChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub checkreverse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkreverse.CheckedChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub T51CHECK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T51CHECK.CheckedChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub delaisec_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delaisec.TextChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub periodesec_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles periodesec.TextChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub NUMETCHECK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NUMETCHECK.CheckedChanged
        OKPORT.Enabled = True
    End Sub

    Private Sub T40CHECK_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T40CHECK.CheckedChanged
        OKPORT.Enabled = True
    End Sub
End Class
