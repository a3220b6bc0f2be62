Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every window that opens a folder shows a new Menu_General with chemindossier set, so the
    ''' port label is read here from that folder's SolriRen.ini.
    ''' </summary>
    Private Sub Menu_General_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim portlu As String
        RVProc.Get_Private_Profile_String("communication", "port", "COM1", portlu, chemindossier.Text & "\SolriRen.ini")
        port.Text = portlu
    End Sub

    Private Sub newbuton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles newbuton.Click, newmenu.Click
        nouveau = New nouvconf
        Me.Visible = False
        nouveau.Visible = True
    End Sub

    Private Sub openbuton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles openbuton.Click, MenuItem3.Click
        Dim ouverture As New configuration
        Me.Visible = False
        ouverture.Visible = True
    End Sub

    ''' <summary>
    ''' Hidden Menu_General windows stay alive, so closing this one would not end the program.
    ''' </summary>
    Private Sub exitbuton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles exitbuton.Click, MenuItem7.Click
        End
    End Sub

    ''' <summary>
    ''' Policeform reads [Font] from the folder in its Label when it loads, so Label is set first.
    ''' </summary>
    Private Sub policebutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles policebutton.Click
        Dim police As New Policeform
        police.Label.Text = chemindossier.Text
        Me.Visible = False
        police.Visible = True
    End Sub

    Private Sub helpbuton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles helpbuton.Click, MenuItem12.Click
        MsgBox("Nouveau : crée une configuration à partir du modèle" & vbCrLf &
            "Ouvrir : ouvre une configuration existante, sur l'image 1" & vbCrLf &
            "Sortir : quitte le programme" & vbCrLf &
            "++, -- et l'ascenseur : choisissent l'image (1 à 77)" & vbCrLf &
            "Entrer Mode édition : affiche les outils (stylo, gomme, ligne, rectangles, cercles, remplissage, noir et blanc, épaisseurs), Sauver, Annuler et le texte ; Sortir du mode édition les cache" & vbCrLf &
            "Faire 1 Echange puis Avec l'image : échange deux images" & vbCrLf &
            "charger image dans LCD : envoie l'image affichée à l'afficheur" & vbCrLf &
            "charger config dans LCD : envoie toutes les images de la configuration" & vbCrLf &
            "Visualiser image depuis LCD : affiche l'image lue dans l'afficheur" & vbCrLf &
            "Lire la config du LCD : lit toutes les images de l'afficheur dans un nouveau dossier" & vbCrLf &
            "Importer : remplace l'image affichée par un fichier .bmp" & vbCrLf &
            "paramètres : port et réglages de l'afficheur, envoyés à l'afficheur" & vbCrLf &
            "Police : police et tailles des images de type texte", , "Aide SolriRen")
    End Sub

    Private Sub ascenseur_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ascenseur.Scroll
        ChargerPage()
    End Sub

    ''' <summary>
    ''' Loads page ascenseur.Value by its type, as ascensup_Click and ascensdown_Click load theirs:
    ''' N.bmp and N+.bmp for a bitmap page, TexteN.bmp and TexteN+.bmp for a text page, 0.bmp when
    ''' the plain file is missing.
    ''' </summary>
    Private Sub ChargerPage()
        Dim image, imageplus, imagevierge, test As String
        editsave.Enabled = False
        If ascenseur.Value < 10 Then
            Etage.Text = "Image " & "0" & ascenseur.Value
        Else
            Etage.Text = "Image " & ascenseur.Value
        End If
        imagevierge = Me.chemindossier.Text & "\" & "0.bmp"
        Call RVProc.Get_Private_Profile_String("Image" & Trim(Str(ascenseur.Value)), "ImageType", "T", test, Me.chemindossier.Text & "\" & "SolriRen.ini")
        imagedest.Text = ascenseur.Value
        Texte.Text = ""
        Textebox1.Text = Nothing
        If Trim(test) = "B" Then
            CheckBox1.Checked = False
            ImagePrincipale.Visible = True
            Textebox1.Image = Nothing
            Textebox1.Visible = False
            Texte.Enabled = False
            TypeDest.Text = "B"
            editsave.Enabled = True
            image = Me.chemindossier.Text & "\" & ascenseur.Value & ".bmp"
            imageplus = Me.chemindossier.Text & "\" & ascenseur.Value & "+.bmp"
            If Not (IO.File.Exists(image) And IO.File.Exists(imageplus)) Then
                image = imagevierge
                imageplus = imagevierge
            End If
            ImagePrincipale.Image = Bitmap.FromFile(imageplus)
            PictureBox1.Image = Bitmap.FromFile(image)
        Else
            CheckBox1.Checked = True
            ImagePrincipale.Visible = False
            ImagePrincipale.Image = Nothing
            Textebox1.Visible = True
            Texte.Enabled = True
            TypeDest.Text = "T"
            image = Me.chemindossier.Text & "\" & "Texte" & ascenseur.Value & ".bmp"
            imageplus = Me.chemindossier.Text & "\" & "Texte" & ascenseur.Value & "+.bmp"
            If Not (IO.File.Exists(image) And IO.File.Exists(imageplus)) Then
                image = imagevierge
                imageplus = imagevierge
            End If
            Textebox1.Image = Bitmap.FromFile(imageplus)
            PictureBox1.Image = Bitmap.FromFile(image)
        End If
    End Sub

    Private Sub editbuton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbuton.Click, MenuItem2.Click
        ModeEdition(True)
        editsave.Enabled = Not CheckBox1.Checked
    End Sub

    ''' <summary>
    ''' The "2" buttons are hidden too: the mouse handlers act on whichever one is visible.
    ''' </summary>
    Private Sub editbutondesactivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editbutondesactivate.Click, MenuItem14.Click
        ModeEdition(False)
        For Each outil As Control In New Control() {editerase2, editfilling2, editblack2, editwhite2, editpencil2, editline2,
                editemptyrectangle2, editfullrectangle2, editemptycircle2, editfullcircle2}
            outil.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Shows or hides what edit mode uses: editsave, the "1" tool buttons, the widths, the text
    ''' controls, annuler and Bibliothèque, and enables or disables MenuItem15 to MenuItem22.
    ''' </summary>
    Private Sub ModeEdition(ByVal actif As Boolean)
        For Each outil As Control In New Control() {editsave, editerase1, editfilling1, editblack1, editwhite1, editpencil1,
                editline1, editemptyrectangle1, editfullrectangle1, editemptycircle1, editfullcircle1, RadioButton1,
                RadioButton2, RadioButton3, RadioButton4, RadioButton5, Label1, CheckBox1, Texte, envoitext,
                image2tierscheck, annuler, Bibliothèque}
            outil.Visible = actif
        Next
        For Each menu As MenuItem In New MenuItem() {MenuItem15, MenuItem16, MenuItem17, MenuItem18, MenuItem19, MenuItem20, MenuItem21, MenuItem22}
            menu.Enabled = actif
        Next
        editbuton.Visible = Not actif
        editbutondesactivate.Visible = actif
    End Sub

    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        ' The Edit menu is closed first, so that the screen capture does not save it.
        Application.DoEvents()
        editsave_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Drops the strokes not yet saved by loading the current page again from its files.
    ''' </summary>
    Private Sub annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles annuler.Click
        ChargerPage()
    End Sub

    ''' <summary>
    ''' Reads page ascenseur.Value from the display with the exchange of uploadbutontot_Click and
    ''' shows it as the current page: PictureBox1 the 128x64 picture, ImagePrincipale (Textebox1
    ''' on a text page) its 3x copy. No file is written: editsave saves it.
    ''' </summary>
    Private Sub uploadbuton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uploadbuton.Click, MenuItem5.Click
        Dim page, reponse As String
        Dim bande, x, y, octet As Integer
        Dim petite As New Bitmap(128, 64)
        Dim grande As New Bitmap(384, 192)
        ControlesTransfert(False)
        For Each outil As Control In New Control() {editsave, editerase1, editfilling1, editblack1, editwhite1, editpencil1,
                editline1, editemptyrectangle1, editfullrectangle1, editemptycircle1, editfullcircle1}
            outil.Visible = False
        Next
        page = Format(ascenseur.Value, "00")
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
        Catch ex As Exception
        End Try
        Try
            MSComm2.PortOpen = True
            reponse = Echanger("connect", 10)
            If reponse Is Nothing Then
                MsgBox("Veuillez vérifier que le port sélectionné est disponible")
            ElseIf reponse <> "connect" & vbCr Then
                MsgBox("Vérifier que le câble série soit bien branché")
            Else
                reponse = Echanger("trame__" & page & "r00", 100)
                If reponse IsNot Nothing AndAlso reponse <> "trame__" & ascenseur.Value & "r00" & vbCr And reponse <> "trame__" & page & "r00" & vbCr Then
                    MsgBox("problème de communication")
                End If
                ' Band K holds rows 8(K-1) to 8K-1: one byte per column, bit 0 the top row.
                For bande = 1 To 8
                    If reponse Is Nothing Then Exit For
                    reponse = Echanger("trame__" & page & "r" & bande & "0", 100)
                    For x = 0 To 127
                        octet = RVProc.HexStrToInt(Mid(reponse, 13 + 2 * x, 2))
                        For y = 0 To 7
                            If (octet And CInt(2 ^ y)) <> 0 Then
                                petite.SetPixel(x, 8 * (bande - 1) + y, Color.Black)
                            Else
                                petite.SetPixel(x, 8 * (bande - 1) + y, Color.White)
                            End If
                        Next
                    Next
                Next
                If reponse IsNot Nothing Then reponse = Echanger("disconn", 100)
                If reponse Is Nothing Then
                    MsgBox("problème de timeout : vérifiez que l'afficheur LCD est bien branché")
                Else
                    If reponse <> "disconn" & vbCr Then MsgBox("Problème de déconnexion")
                    ' Each pixel becomes a 3x3 block of the big picture.
                    For x = 0 To 383
                        For y = 0 To 191
                            grande.SetPixel(x, y, petite.GetPixel(x \ 3, y \ 3))
                        Next
                    Next
                    PictureBox1.Image = petite
                    If CheckBox1.Checked Then
                        Textebox1.Text = ""
                        Textebox1.Image = grande
                    Else
                        ImagePrincipale.Image = grande
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Veuillez vérifier que le port sélectionné est disponible")
        End Try
        MSComm2.PortOpen = False
        ControlesTransfert(True)
    End Sub

    ''' <summary>
    ''' Sends commande and gathers the reply up to its CR, as the transfers do; Nothing once more
    ''' than limite seconds have passed.
    ''' </summary>
    Private Function Echanger(ByVal commande As String, ByVal limite As Integer) As String
        Dim reponse As String = ""
        Dim debut As Date = Now
        MSComm2.Output = commande
        Do
            Application.DoEvents()
            reponse = reponse + MSComm2.Input
            If InStr(reponse, vbCr) Then Return reponse
        Loop Until DateDiff(DateInterval.Second, debut, Now) > limite
        Return Nothing
    End Function

    ''' <summary>
    ''' Disables, then enables again, what the transfers disable while DoEvents runs.
    ''' </summary>
    Private Sub ControlesTransfert(ByVal actif As Boolean)
        For Each bouton As Control In New Control() {downloadbuton, downloadbutontot, uploadbuton, uploadbutontot, importimage,
                openbuton, newbuton, editbuton, exitbuton, settingsbuton, policebutton, echange, ascenseur, ascensup, ascensdown}
            bouton.Enabled = actif
        Next
        For Each menu As MenuItem In New MenuItem() {MenuItem1, MenuItem8, MenuItem13}
            menu.Enabled = actif
        Next
    End Sub

End Class
