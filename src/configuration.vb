''' <summary>
''' Lets the user pick a configuration folder and opens the main menu form on it. On load, the
''' subfolders of a fixed install folder under Program Files, minus a set of program folders, are
''' listed in config as full paths. OK takes the chosen path, points the form-level Menu_General at
''' image 1 of that folder, and enables its controls. It then loads the first image pair or the
''' 0.bmp fallback, reads the image type and serial port from SolriRen.ini there, and switches
''' between button and text mode. Finally the configuration form is hidden and Menu_General shown,
''' with only a prompt if the folder is unusable.
''' </summary>
Public Class configuration

    ''' <summary>
    ''' One menu form is created with this form and reused by every OK click, so its controls keep
    ''' what earlier clicks set.
    ''' </summary>
    Dim Menu_General As New Menu_General

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub configuration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Dim i As Integer
        Dim version, chem, adress1 As String
        Dim temp() As String
        Dim nomdossier1 As String = "Program Files"
        Dim nomdossier2 As String = "Program Files"
        ' The first 24 characters of the OS version string decide chem, which fills the install
        ' path below.
        version = Environment.OSVersion.ToString
        If Mid(version, 1, 24) = "Microsoft Windows NT 5.1" Then
            chem = nomdossier1
        Else
            chem = nomdossier2

        End If
        ' The exclusion test rebuilds this same prefix from chem, so a change to the path here
        ' must be repeated there.
        adress1 = "C:\" & chem & "\MELBENOR\SolriRen\"
        ' GetDirectories throws if the folder is missing: the list then stays empty. It returns
        ' full paths, which is why the exclusions below compare whole paths.
        If Not System.IO.Directory.Exists(adress1) Then Exit Sub
        temp = System.IO.Directory.GetDirectories(adress1)
        Console.WriteLine(Me.Name)

        ' An empty folder gives an upper bound of -1, so the loop body is skipped and config stays
        ' empty.
        For i = 0 To temp.GetUpperBound(0)
            ' Under Mono the entries come as "...\SolriRen\/name": give them their Windows form.
            temp(i) = Replace(temp(i), "\/", "\")
            ' Kept entries are full paths, so config.Text later hands OKbuton_Click a complete
            ' folder path.
            If Not temp(i) = "C:\" & chem & "\MELBENOR\SolriRen\help" And Not temp(i) = "C:\" & chem & "\MELBENOR\SolriRen\obj" And Not temp(i) = "C:\" & chem & "\MELBENOR\SolriRen\Images" And Not temp(i) = "C:\" & chem & "\MELBENOR\SolriRen\obj" And Not temp(i) = "C:\" & chem & "\MELBENOR\SolriRen\New" And Not temp(i) = "C:\" & chem & "\MELBENOR\SolriRen\Web References" Then config.Items.Add(temp(i))
        Next i
    End Sub
    ''' <summary>
    ''' Everything below depends on config.Text, which may be typed or picked from the list filled
    ''' on load.
    ''' </summary>
    Public Sub OKbuton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKbuton.Click

        Dim texte As String
        texte = config.Text

        Dim fich As String
        Dim newimage As String
        ' Setting the scroll value to 1 makes every path below name image 1. For a folder D, fich
        ' is D\Texte1.bmp and newimage is D\Texte1+.bmp, and the ini section read later is Image1.
        Menu_General.ascenseur.Value = 1
        fich = texte & "\" & "Texte" & Menu_General.ascenseur.Value & ".bmp"
        newimage = texte & "\" & "Texte" & Menu_General.ascenseur.Value & "+.bmp"
        Dim imageselection As String
        imageselection = texte & "\" & "0.bmp"

        Menu_General.echange.Visible = True
        Menu_General.imageinit.Visible = True


        ' With an empty folder name, or a folder with neither Texte1.bmp nor 0.bmp, nothing is
        ' enabled, and the main window shows only a prompt.
        If Not texte = "" And (System.IO.File.Exists(fich) Or System.IO.File.Exists(imageselection)) Then

            Menu_General.ascensdown.Enabled = True
            Menu_General.ascensup.Enabled = True
            Menu_General.ascenseur.Enabled = True
            Menu_General.editbuton.Enabled = True
            Menu_General.downloadbuton.Enabled = True
            Menu_General.downloadbutontot.Enabled = True
            Menu_General.uploadbuton.Enabled = True
            Menu_General.uploadbutontot.Enabled = True
            Menu_General.importimage.Enabled = True
            Menu_General.settingsbuton.Enabled = True
            Menu_General.policebutton.Enabled = True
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


            ' Texte1.bmp and Texte1+.bmp decide the branch, since FromFile throws on an absent
            ' file. Otherwise both boxes show 0.bmp.
            If System.IO.File.Exists(fich) And System.IO.File.Exists(newimage) Then
                Menu_General.chemindossier.Text = texte
                Menu_General.ImagePrincipale.Image = Nothing
                Menu_General.PictureBox1.Image = Nothing
                Menu_General.ImagePrincipale.Image = Image.FromFile(newimage)
                Menu_General.PictureBox1.Image = Image.FromFile(fich)
            Else
                Menu_General.chemindossier.Text = texte
                Menu_General.ImagePrincipale.Image = Nothing
                Menu_General.PictureBox1.Image = Nothing
                Menu_General.ImagePrincipale.Image = Image.FromFile(imageselection)
                Menu_General.PictureBox1.Image = Image.FromFile(imageselection)
                Menu_General.Etage.Text = "Image 01"
                Menu_General.fleche3.Visible = False
            End If

            ' These are set after either branch, so the label reads "Image 01" whichever pair was
            ' loaded.
            Menu_General.Etage.Text = "Image 01"
            Menu_General.fleche3.Visible = False

            'Gestion des choix Image Text ou boutons
            fich = Menu_General.chemindossier.Text & "\" & Menu_General.ascenseur.Value & ".bmp"
            ' The paths are rebuilt from chemindossier, which now equals texte, and the scroll
            ' value 1. For folder D this gives D\1.bmp and D\1+.bmp for button mode and
            ' D\Texte1.bmp and D\Texte1+.bmp for text mode.
            newimage = Menu_General.chemindossier.Text & "\" & Menu_General.ascenseur.Value & "+.bmp"
            imageselection = Menu_General.chemindossier.Text & "\" & "0.bmp"
            Dim fichtexte As String
            fichtexte = Menu_General.chemindossier.Text & "\" & "Texte" & Menu_General.ascenseur.Value & ".bmp"
            Dim newtexte As String
            newtexte = Menu_General.chemindossier.Text & "\" & "Texte" & Menu_General.ascenseur.Value & "+.bmp"
            Dim NbImage As String
            Dim imagetype As String
            Dim port As String
            Dim typ As String


            Call Get_Private_Profile_String("General", "NbImage", 77, NbImage, Menu_General.chemindossier.Text & "\SolriRen.ini") 'Récupéreation du nombre total d'images

            ' Str(1) gives " 1" with a leading space, so Trim is needed to build the section name
            ' "Image1" rather than "Image 1". "T" is the value passed for a missing ImageType.
            Call Get_Private_Profile_String("Image" & Trim(Str(Menu_General.ascenseur.Value)), "ImageType", "T", imagetype, Menu_General.chemindossier.Text & "\SolriRen.ini") 'Récupération du type d'images
            typ = Mid(imagetype, 1, 1) & "-" & Str(Len(imagetype)) 'Récupère le type d'images

            ' The port read from the ini, or the "COM1" passed with the call, is shown in the
            ' menu's port box.
            Call Get_Private_Profile_String("communication", "port", "COM1", port, Menu_General.chemindossier.Text & "\SolriRen.ini") 'Récupéreation du port utilisé
            Menu_General.port.Text = port

            ' Only "B", after trimming, selects button mode: the main picture is shown and the
            ' text box and Texte field are hidden and cleared. Any other type, including the
            ' passed "T", takes the text branch.
            If Trim(imagetype) = "B" Then
                Menu_General.CheckBox1.Checked = False
                Menu_General.ImagePrincipale.Visible = True
                Menu_General.Textebox1.Image = Nothing
                Menu_General.Textebox1.Text = Nothing
                Menu_General.Textebox1.Visible = False
                Menu_General.Texte.Enabled = False
                Menu_General.Texte.Text = ""
                ' If the button bitmap or its preview <n>+.bmp is missing, both boxes fall back
                ' to 0.bmp.
                If System.IO.File.Exists(fich) And System.IO.File.Exists(newimage) Then


                    Menu_General.Textebox1.Image = Nothing
                    Menu_General.ImagePrincipale.Image = Image.FromFile(newimage)
                    Menu_General.PictureBox1.Image = Image.FromFile(fich)
                Else

                    Menu_General.Textebox1.Image = Nothing
                    Menu_General.ImagePrincipale.Image = Image.FromFile(imageselection)
                    Menu_General.PictureBox1.Image = Image.FromFile(imageselection)


                End If

            Else

                ' Text mode is the reverse. CheckBox1 is checked, ImagePrincipale is hidden and
                ' emptied, and the text image goes into Textebox1 instead.
                Menu_General.CheckBox1.Checked = True
                Menu_General.ImagePrincipale.Visible = False
                Menu_General.ImagePrincipale.Image = Nothing
                Menu_General.Textebox1.Text = Nothing
                Menu_General.Textebox1.Visible = True
                Menu_General.Texte.Enabled = True
                Menu_General.Texte.Text = ""
                ' The Texte1.bmp and Texte1+.bmp pair is loaded only when both exist, with
                ' Textebox1 taking the + image. Otherwise both boxes show 0.bmp.
                If System.IO.File.Exists(fichtexte) And System.IO.File.Exists(newtexte) Then
                    Menu_General.ImagePrincipale.Image = Nothing
                    Menu_General.Textebox1.Image = Image.FromFile(newtexte)
                    Menu_General.PictureBox1.Image = Image.FromFile(fichtexte)
                Else
                    Menu_General.ImagePrincipale.Image = Nothing
                    Menu_General.Textebox1.Image = Image.FromFile(imageselection)
                    Menu_General.PictureBox1.Image = Image.FromFile(imageselection)
                End If

            End If

            ' The configuration form is hidden rather than closed, and the same Menu_General
            ' instance is shown.
            Me.Visible = False

            Menu_General.Visible = True
            Menu_General.Etage.Text = "Image 01"
            Menu_General.fleche3.Visible = False
        Else

            MsgBox("Veuillez renseigner le chemin du dossier SVP")
            Menu_General.Textebox1.Image = Nothing
            Me.Visible = False
            Menu_General.Visible = True
            ' Here the floor label carries the prompt instead of "Image 01", and the controls
            ' enabled in the other branch stay as they were.
            Menu_General.Etage.Text = "Veuillez choisir une config SVP"
        End If

    End Sub
End Class
