' Lets the user pick a bitmap by browsing C:\ through ComboBox1, then either replaces the two
' images of one position in the folder named by nomconfig, or leaves the files alone. Browsing
' fills the combo with .bmp paths and folder paths, and choosing a folder relists its contents.
' remplacerfichier_Click resizes the chosen bitmap to 384x192 and 128x64, and saves them over
' "<asc>+.bmp" and "<asc>.bmp". Both buttons end by hiding this form and showing a new
' Menu_General with its controls enabled. That menu shows numbered or "Texte" images, chosen by
' the ImageType entry in SolriRen.ini, or 0.bmp when those images are absent.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Public Class replacefile
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reads the source path from ComboBox1 and writes the two BMP files named after asc.Text into
    ''' the nomconfig folder. It then opens a fresh Menu_General on that folder.
    ''' </summary>
    Private Sub remplacerfichier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles remplacerfichier.Click
        Dim fichiersourceASC, fichierdestination, fichierdestination2, fichiersourceASCnom3 As String
        Dim menutravail As Menu_General
        Dim taillevoulue As System.Drawing.Size
        Dim Programfiles, Programfiles2, typeos, cheminprogramme As String
        Programfiles = "Program Files"
        Programfiles2 = "Program Files"
        typeos = System.Environment.OSVersion.ToString
        ' Both OS branches give "Program Files", so the root is C:\Program
        ' Files\MELBENOR\SolriRen\ on every system.
        If Mid(typeos, 1, 24) = "Microsoft Windows NT 5.1" Then
            cheminprogramme = Programfiles
        Else
            cheminprogramme = Programfiles2
        End If
        menutravail = New Menu_General
        If ComboBox1.Text <> "" Then
            fichiersourceASC = ComboBox1.Text
        Else
            MsgBox("Veuillez saisir un chemin valide SVP")
        End If
        fichiersourceASCnom3 = fichiersourceASC
        'Suppression de l'image 64 à la destination 
        fichierdestination = nomconfig.Text & "\" & asc.Text & ".bmp"
        fichierdestination2 = nomconfig.Text & "\" & asc.Text & "+" & ".bmp"
        ' Nothing is deleted or written unless the source path names an existing file; otherwise
        ' only the "Pas d'image" message appears.
        If System.IO.File.Exists(fichiersourceASCnom3) Then
            ' Image.FromFile keeps its file open while the image lives. So the box's image is
            ' dropped and a collection forced before the destination is deleted and rewritten.
            menutravail.ImagePrincipale.Image = Nothing
            System.GC.Collect()
            If System.IO.File.Exists(fichierdestination2) Then
                Attente(800)
                Kill(fichierdestination2)
            End If
            Attente(100)
            'copy source puis collage destination
            'Copy de l'image 128 à la destination
            taillevoulue.Height = 192
            ' The large copy is 384 wide by 192 high and goes to the "+" file; the small copy
            ' below is 128 by 64.
            taillevoulue.Width = 384
            ' The source is opened again with FromFile for each size. The resized result stays in
            ' the box and is saved from there in BMP format.
            menutravail.ImagePrincipale.Image = Menu_General.RedimImage(System.Drawing.Bitmap.FromFile(fichiersourceASCnom3), taillevoulue)
            menutravail.ImagePrincipale.Image.Save(fichierdestination2, System.Drawing.Imaging.ImageFormat.Bmp)
            System.GC.Collect()
            Attente(100)

            ' The same release, delete, resize and save sequence follows for the small file
            ' through PictureBox1.
            menutravail.PictureBox1.Image = Nothing
            System.GC.Collect()
            If System.IO.File.Exists(fichierdestination) Then
                Attente(800)
                Kill(fichierdestination)
            End If
            Attente(100)
            'copy source puis collage destination
            taillevoulue.Height = 64
            taillevoulue.Width = 128
            menutravail.PictureBox1.Image = Menu_General.RedimImage(System.Drawing.Bitmap.FromFile(fichiersourceASCnom3), taillevoulue)
            menutravail.PictureBox1.Image.Save(fichierdestination, System.Drawing.Imaging.ImageFormat.Bmp)
            System.GC.Collect()
            ' The updated images are shown in a fresh Menu_General. menutravail above only holds
            ' the resized images while they are saved.
            Dim menugeneralvar As New Menu_General
            ' The same controls are enabled here as in nerienfaire_Click, so both buttons leave
            ' the menu in the same state.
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
            ' chemindossier gets the folder on both branches, and Etage is set to "Image 01" again
            ' further down whatever the result.
            If System.IO.File.Exists(fichierdestination) = True Then
                menugeneralvar.chemindossier.Text = nomconfig.Text
                menugeneralvar.Etage.Text = "Image 01"
            Else
                menugeneralvar.chemindossier.Text = nomconfig.Text
            End If
            ' This form is hidden, not closed, while the new menu is shown.
            Me.Visible = False
            menugeneralvar.Visible = True
            menugeneralvar.Etage.Text = "Image 01"
            ' The comparison is exact text, trailing backslash included. Only another folder has
            ' its SolriRen.ini read.
            If menugeneralvar.chemindossier.Text <> "C:\" & cheminprogramme & "\MELBENOR\SolriRen\" Then
                Dim imagetypeini As String
                ' The section name is built with Str and Trim: Str(1) gives " 1", and Trim turns
                ' it into "Image1". The ImageType key is read from SolriRen.ini inside the chosen
                ' folder.
                RVProc.Get_Private_Profile_String("Image" & Trim(Str(menugeneralvar.ascenseur.Value)), "ImageType", "T", imagetypeini, menugeneralvar.chemindossier.Text & "\SolriRen.ini")
                ' Only a trimmed "B" selects the numbered images and unchecks CheckBox1; any other
                ' value selects the "Texte" images and checks it.
                If Trim(imagetypeini) = "B" Then
                    menugeneralvar.CheckBox1.Checked = False
                    ' 1.bmp is loaded only when 1.bmp and 1+.bmp exist; otherwise 0.bmp is shown
                    ' in both boxes.
                    If System.IO.File.Exists(nomconfig.Text & "\" & "1+.bmp") And System.IO.File.Exists(nomconfig.Text & "\" & "1.bmp") Then
                        menugeneralvar.ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(nomconfig.Text & "\" & "1+.bmp")
                        menugeneralvar.PictureBox1.Image = System.Drawing.Bitmap.FromFile(nomconfig.Text & "\" & "1.bmp")
                    Else
                        menugeneralvar.ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(nomconfig.Text & "\" & "0.bmp")
                        menugeneralvar.PictureBox1.Image = System.Drawing.Bitmap.FromFile(nomconfig.Text & "\" & "0.bmp")
                    End If
                Else
                    menugeneralvar.CheckBox1.Checked = True
                    ' Likewise Texte1+.bmp and Texte1.bmp, with 0.bmp in both boxes without them.
                    If System.IO.File.Exists(nomconfig.Text & "\" & "Texte1+.bmp") And System.IO.File.Exists(nomconfig.Text & "\" & "Texte1.bmp") Then
                        menugeneralvar.ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(nomconfig.Text & "\" & "Texte" & "1" & "+" & ".bmp")
                        menugeneralvar.PictureBox1.Image = System.Drawing.Bitmap.FromFile(nomconfig.Text & "\" & "Texte1.bmp")
                    Else
                        menugeneralvar.ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(nomconfig.Text & "\" & "0.bmp")
                        menugeneralvar.PictureBox1.Image = System.Drawing.Bitmap.FromFile(nomconfig.Text & "\" & "0.bmp")
                    End If
                End If
            End If
            ' The menu items and the echange and imageinit controls are enabled only after the
            ' images are loaded, and fleche3 is hidden.
            menugeneralvar.MenuItem9.Enabled = True
            menugeneralvar.MenuItem10.Enabled = True
            menugeneralvar.MenuItem4.Enabled = True
            menugeneralvar.MenuItem5.Enabled = True
            menugeneralvar.MenuItem11.Enabled = True
            menugeneralvar.echange.Visible = True
            menugeneralvar.imageinit.Visible = True
            menugeneralvar.Etage.Text = "Image 01"
            menugeneralvar.fleche3.Visible = False
            Attente(800)
            MsgBox("Fichier Image Remplacé")
        Else
            MsgBox("Pas d'image à importer")
        End If
    End Sub

    ''' <summary>
    ''' Leaves the image files untouched and opens a fresh Menu_General on the nomconfig folder. It
    ''' shows the images for the current ascenseur.Value, or 0.bmp in both boxes when they cannot be
    ''' found.
    ''' </summary>
    Private Sub nerienfaire_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nerienfaire.Click
        Dim img, img2, img3, valtypestartimini As String

        Dim menugeneralvar As Menu_General
        Dim configtemp As String
        Dim cheminconfig2 As String
        Dim Programfiles, Programfiles2, typeos As String
        Programfiles = "Program Files"
        Programfiles2 = "Program Files"
        typeos = System.Environment.OSVersion.ToString
        If Mid(typeos, 1, 24) = "Microsoft Windows NT 5.1" Then
            cheminconfig2 = Programfiles
        Else
            cheminconfig2 = Programfiles2
        End If
        menugeneralvar = New Menu_General
        configtemp = nomconfig.Text
        ' When nomconfig is the default program folder, img and img3 stay Nothing. File.Exists
        ' returns False for Nothing, so the 0.bmp branch below is taken.
        If nomconfig.Text <> "C:\" & cheminconfig2 & "\MELBENOR\SolriRen\" Then
            ' The section is built as in remplacerfichier_Click, so a position value of 1 reads
            ' [Image1] from nomconfig's SolriRen.ini.
            RVProc.Get_Private_Profile_String("Image" & Trim(Str(menugeneralvar.ascenseur.Value)), "ImageType", "T", valtypestartimini, nomconfig.Text & "\SolriRen.ini")
            If Trim(valtypestartimini) = "B" Then
                menugeneralvar.CheckBox1.Checked = False
                ' The presence of 1+.bmp decides the branch, but the names use ascenseur.Value.
                ' For example, value 2 in "D:\cfg" gives "D:\cfg\2+.bmp" and "D:\cfg\2.bmp"; & on
                ' the number adds no leading space, unlike Str.
                If System.IO.File.Exists(nomconfig.Text & "\" & "1+.bmp") Then
                    img = configtemp & "\" & menugeneralvar.ascenseur.Value & "+" & ".bmp"
                    img3 = configtemp & "\" & menugeneralvar.ascenseur.Value & ".bmp"
                Else
                    img = configtemp & "\" & "0" & ".bmp"
                    img3 = configtemp & "\" & "0" & ".bmp"
                End If
            Else
                menugeneralvar.CheckBox1.Checked = True
                ' The "Texte" names are built without an existence check; the test before loading
                ' covers them.
                img = configtemp & "\" & "Texte" & menugeneralvar.ascenseur.Value & "+" & ".bmp"
                img3 = configtemp & "\" & "Texte" & menugeneralvar.ascenseur.Value & ".bmp"
            End If
        End If
        ' 0.bmp is the fallback for both boxes. FromFile throws when a file is absent, so this
        ' fallback must exist in the folder.
        img2 = configtemp & "\" & "0" & ".bmp"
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
        ' Both files are tested, since FromFile throws on an absent file.
        If System.IO.File.Exists(img) = True And System.IO.File.Exists(img3) = True Then
            menugeneralvar.chemindossier.Text = configtemp
            menugeneralvar.ImagePrincipale.Image = Nothing
            menugeneralvar.PictureBox1.Image = Nothing
            menugeneralvar.ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(img)
            menugeneralvar.PictureBox1.Image = System.Drawing.Bitmap.FromFile(img3)
            menugeneralvar.Etage.Text = "Image 01"
        Else
            menugeneralvar.chemindossier.Text = configtemp
            menugeneralvar.ImagePrincipale.Image = Nothing
            menugeneralvar.PictureBox1.Image = Nothing
            menugeneralvar.ImagePrincipale.Image = System.Drawing.Bitmap.FromFile(img2)
            menugeneralvar.PictureBox1.Image = System.Drawing.Bitmap.FromFile(img2)
            menugeneralvar.Etage.Text = "Image 01"
        End If
        ' The closing steps match those of remplacerfichier_Click, so the menu looks the same
        ' whichever button was pressed.
        Me.Visible = False
        menugeneralvar.Visible = True
        menugeneralvar.Etage.Text = "Image 01"
        menugeneralvar.echange.Visible = True
        menugeneralvar.imageinit.Visible = True
        menugeneralvar.MenuItem9.Enabled = True
        menugeneralvar.MenuItem10.Enabled = True
        menugeneralvar.MenuItem4.Enabled = True
        menugeneralvar.MenuItem5.Enabled = True
        menugeneralvar.MenuItem11.Enabled = True
        menugeneralvar.fleche3.Visible = False
    End Sub
    ''' <summary>
    ''' Fills ComboBox1 with the direct entries of C:\ only, not nested ones. Bitmap files are
    ''' listed by full path, and extensionless entries are listed with a trailing backslash so they
    ''' read as folders.
    ''' </summary>
    Private Sub replacefile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'ce code extrait permet d'extraire tous les noms de fichier contenu
        'dans le répertoire c: et ses sous-répertoires
        Dim sRepertoireARechercher As String = "C:\"
        Dim oFichierInfo As FileInfo
        Dim sType As String

        Dim Entrées As String()

        ' Rechercher tous les sous-dossiers
        Entrées = System.IO.Directory.GetFileSystemEntries(sRepertoireARechercher)
        ' Respecter toutes les sous-répertoires et les fichiers
        Dim i As Integer
        ' Writes the form's Name to the console; the listing does not depend on it.
        System.Console.WriteLine(Me.Name)
        For i = 0 To Entrées.GetUpperBound(0)
            oFichierInfo = New FileInfo(Entrées(i))
            '
            ' Tester le type du fichier, uniquement pour les fichiers *.bmp et les dossiers
            '
            sType = oFichierInfo.Extension.ToString().ToLower()
            Select Case sType
                Case ".bmp"
                    ComboBox1.Items.Add(Entrées(i))
                ' An empty extension covers folders and also files that have no extension; both
                ' get the trailing backslash.
                Case ""
                    '
                    ' Ajouter tous ces dossiers dans la liste
                    '
                    ComboBox1.Items.Add(Entrées(i) & "\")
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Picking a folder in ComboBox1 replaces the list with that folder's .bmp files and
    ''' subfolders, so the user walks down one level per choice.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        'ce code extrait permet d'extraire tous les noms de fichier contenu
        'dans le répertoire selectionné dans le ComboBox
        Dim sRepertoireARechercher As String = ComboBox1.Text
        Dim oFichierInfo As FileInfo
        Dim sType As String
        Dim Entrées As String()
        ' Rechercher tous les sous-dossiers
        If System.IO.Directory.Exists(sRepertoireARechercher) Then
            Try
                Entrées = System.IO.Directory.GetFileSystemEntries(sRepertoireARechercher)
            Catch ex As UnauthorizedAccessException
                ' A folder that may not be read stays in the box, as a picked file does.
                Exit Sub
            End Try
            Dim chemin As String
            ' The path is saved before Items.Clear and written back afterwards, so the box still
            ' shows the folder being browsed.
            chemin = ComboBox1.Text
            ComboBox1.Items.Clear()
            ComboBox1.Text = chemin

        Else
            ComboBox1.Text = sRepertoireARechercher
            Exit Sub
        End If


        ' Respecter toutes les sous-répertoires et les fichiers
        Dim i As Integer
        System.Console.WriteLine(Me.Name)
        ' Entries are filtered exactly as in replacefile_Load.
        For i = 0 To Entrées.GetUpperBound(0)
            oFichierInfo = New FileInfo(Entrées(i))
            '
            ' Tester le type du fichier, uniquement pour les fichiers *.bmp et les dossiers
            '
            sType = oFichierInfo.Extension.ToString().ToLower()
            Select Case sType
                Case ".bmp"
                    ComboBox1.Items.Add(Entrées(i))
                Case ""
                    '
                    ' Ajouter tous ces dossiers dans la liste
                    '
                    ComboBox1.Items.Add(Entrées(i) & "\")
            End Select
        Next
        sRepertoireARechercher = ComboBox1.Text
    End Sub
    ''' <summary>
    ''' Empties the text and the list, then relists the top of C:\ with the same filter as
    ''' replacefile_Load, returning the browser to the root.
    ''' </summary>
    Private Sub racine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles racine.Click
        ComboBox1.Items.Clear()
        ComboBox1.Text = ""
        Dim sRepertoireARechercher As String = "C:\"
        Dim oFichierInfo As FileInfo


        Dim sType As String
        Dim Entrées As String()

        ' Rechercher tous les sous-dossiers
        Entrées = System.IO.Directory.GetFileSystemEntries(sRepertoireARechercher)
        Dim i As Integer
        System.Console.WriteLine(Me.Name)
        For i = 0 To Entrées.GetUpperBound(0)
            oFichierInfo = New FileInfo(Entrées(i))
            '
            ' Tester le type du fichier, uniquement pour les fichiers *.bmp et les dossiers
            '
            sType = oFichierInfo.Extension.ToString().ToLower()
            Select Case sType
                Case ".bmp"
                    ComboBox1.Items.Add(Entrées(i))
                Case ""
                    '
                    ' Ajouter tous ces dossiers dans la liste
                    '
                    ComboBox1.Items.Add(Entrées(i) & "\")
            End Select
        Next


    End Sub
End Class
