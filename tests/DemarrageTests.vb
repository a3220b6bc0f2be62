Imports System.IO
Imports SolriRen

''' <summary>The start, the Windows stand-in and the main window's own handlers.</summary>
Public Class DemarrageTests

    <Fact>
    Public Sub LaFenetrePrincipaleDemarreDansSonEtatInitial()
        ' Each form is created and shown through Sur, so it belongs to the STA thread that runs
        ' the message loop, and it is never touched from the test thread.
        Dim menu As Menu_General = Sur(Function() New Menu_General)
        Sur(Sub() menu.Show())
        Assert.Equal("SolriRen 4.03b FR", menu.Text)
        Assert.Equal({"Config", "Modes", "Edit"}, menu.Menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text).ToArray())
        Assert.True(menu.newbuton.Enabled And menu.openbuton.Enabled And menu.exitbuton.Enabled And menu.helpbuton.Enabled)
        Assert.False(menu.editbuton.Enabled Or menu.downloadbuton.Enabled Or menu.ascenseur.Enabled Or menu.settingsbuton.Enabled)
        Assert.False(menu.editsave.Visible)
        Assert.Equal(New Size(384, 192), menu.ImagePrincipale.Size)
        Assert.Equal(New Size(600, 393), menu.ClientSize)
        ' Hide keeps the form in Application.OpenForms but invisible, so Fenetre, which returns
        ' the last visible form of a type, skips it in later tests.
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub LesFichiersIniSontLusEtEcritsCommeSousWindows()
        ' The file is named by its Windows path but written through Racine on disk, so the test
        ' expects RVProc to resolve the one to the other.
        Dim fichier As String = RacineWindows & "\essai.ini"
        File.WriteAllText(Path.Combine(Racine, "essai.ini"), "[General]" & vbLf & "NbImage=77" & vbLf & "Autre=1" & vbLf)
        ' The section and key are cased differently from the file, so the lookup is expected to
        ' ignore case.
        Assert.Equal("77", Ini(fichier, "GENERAL", "nbimage"))
        Assert.Equal("", Ini(fichier, "General", "Absente"))
        Dim defaut As String = Nothing
        ' Section Image3 does not exist yet, so the default "T" is written into the ByRef
        ' argument.
        RVProc.Get_Private_Profile_String("Image3", "ImageType", "T", defaut, fichier)
        Assert.Equal("T", defaut)
        ' The differently cased section and key must replace the existing NbImage entry rather
        ' than add a second one, and the neighbouring key Autre must survive.
        Assert.True(RVProc.Put_Private_Profile_String("general", "NBIMAGE", "12", fichier))
        ' Writing to the missing section Image3 is expected to create it.
        RVProc.Put_Private_Profile_String("Image3", "ImageType", "B", fichier)
        Assert.Equal("12", Ini(fichier, "General", "NbImage"))
        Assert.Equal("1", Ini(fichier, "General", "Autre"))
        Assert.Equal("B", Ini(fichier, "Image3", "ImageType"))
    End Sub

    <Fact>
    Public Sub LaFenetreLitLePortDuDossier()
        Dim dossier As String = NouvelleConfig("port3")
        ' The port is written through the Windows path of the copied folder's ini, not through
        ' Racine.
        RVProc.Put_Private_Profile_String("communication", "port", "COM3", RacineWindows & "\port3\SolriRen.ini")
        Dim menu As Menu_General = Sur(Function() New Menu_General)
        Sur(Sub()
                ' The folder path and Show run in one call on the windows' thread, so the path is
                ' already in place when showing reads the port.
                menu.chemindossier.Text = RacineWindows & "\port3"
                menu.Show()
            End Sub)
        Assert.Equal("COM3", menu.port.Text)
        Sur(Sub() menu.Hide())
    End Sub

    ''' <summary>Writes a black dot into a page file, so the test can tell which file is shown.</summary>
    Private Shared Sub Marquer(ByVal fichier As String, ByVal x As Integer, ByVal y As Integer)
        ' LireImage copies the pixels out of a memory stream, so no file lock is held and Save can
        ' overwrite the same file.
        Dim image As Bitmap = LireImage(fichier)
        ' Black has brightness 0, which is below the 0.5 threshold that Sombre tests.
        image.SetPixel(x, y, Color.Black)
        image.Save(fichier, Imaging.ImageFormat.Bmp)
    End Sub

    <Fact>
    Public Sub OuvrirMontreLaConfigurationSurSaPremiereImage()
        ' Config sets ImageType to "B" for page 1 in the new folder's ini.
        Dim dossier As String = Config("ouvrir1", 1)
        Marquer(Path.Combine(dossier, "1+.bmp"), 10, 20)
        Dim depart As Menu_General = Sur(Function() New Menu_General)
        Sur(Sub() depart.Show())
        Cliquer(depart.MenuItem3)
        Dim choix As configuration = Fenetre(Of configuration)()
        Dim liste As String() = Sur(Function() choix.config.Items.Cast(Of String)().ToArray())
        ' Every folder under the install root except the template New is expected in the list,
        ' written with the Windows root.
        Dim dossiers = Directory.GetDirectories(Racine).Select(Function(d) RacineWindows & "\" & Path.GetFileName(d)).Where(Function(d) Not d.EndsWith("\New"))
        Assert.Equal(dossiers.OrderBy(Function(d) d), liste.OrderBy(Function(d) d))
        Sur(Sub() choix.config.SelectedItem = RacineWindows & "\ouvrir1")
        Cliquer(choix.OKbuton)
        Dim menu As Menu_General = Fenetre(Of Menu_General)()
        ' Opening a configuration gives a new main window instead of reusing the one the chooser
        ' came from.
        Assert.NotSame(depart, menu)
        Assert.Equal("Image 01", menu.Etage.Text)
        Assert.True(menu.editbuton.Enabled And menu.downloadbuton.Enabled And menu.ascenseur.Enabled)
        ' The dot Marquer put at (10, 20) in 1+.bmp proves that this file is the one shown.
        Assert.True(Sur(Function() Sombre(CType(menu.ImagePrincipale.Image, Bitmap), 10, 20)))
        Sur(Sub() menu.Hide())
        ' A folder with neither Texte1.bmp nor 0.bmp is not opened.
        Directory.CreateDirectory(Path.Combine(Racine, "vide1"))
        Dim vide As Menu_General = Ouvrir("vide1")
        ' Repondre collects the text of each message box into Messages before closing it on the
        ' timer.
        Assert.Contains("Veuillez renseigner le chemin du dossier SVP", Messages)
        Assert.Equal("Veuillez choisir une config SVP", vide.Etage.Text)
        Assert.False(vide.editbuton.Enabled)
        Sur(Sub() vide.Hide())
    End Sub

    <Fact>
    Public Sub NouveauCreeLaConfigurationPuisRenvoieUnNomExistantAReplacedirectory()
        Dim dossier As String = Path.Combine(Racine, "nouveau1")
        ' Removing leftovers means the first pass creates the folder and the second pass finds it
        ' already there.
        If Directory.Exists(dossier) Then Directory.Delete(dossier, True)
        For fois As Integer = 1 To 2
            Dim menu As Menu_General = Sur(Function() New Menu_General)
            Sur(Sub() menu.Show())
            Cliquer(menu.newbuton)
            Dim creation As nouvconf = Fenetre(Of nouvconf)()
            Sur(Sub() creation.nomconfig.Text = "nouveau1")
            Cliquer(creation.Button1)
            ' Attendre sleeps, then pumps pending messages, so the creation and any box it raised
            ' finish before the next pass.
            Attendre()
        Next
        Assert.Equal(112, Directory.GetFiles(dossier).Length)
        Assert.Equal("B", Ini(RacineWindows & "\nouveau1\SolriRen.ini", "Image40", "ImageType"))
        Assert.Contains("Dossier de configuration créé", Messages)
        Dim remplacement As replacedirectory = Fenetre(Of replacedirectory)()
        Assert.Equal("nouveau1", remplacement.nomconfig.Text)
        Sur(Sub() remplacement.Hide())
        ' A name that cannot be a folder, such as a file's, is said so.
        Dim refus As Menu_General = Sur(Function() New Menu_General)
        Sur(Sub() refus.Show())
        Cliquer(refus.newbuton)
        ' The nouvconf window is looked up afresh through Fenetre, because it only exists after
        ' the click.
        Sur(Sub() Fenetre(Of nouvconf)().nomconfig.Text = "SolriRen.ini")
        Cliquer(Fenetre(Of nouvconf)().Button1)
        ' The name is placed under the Windows root, where SolriRen.ini already exists as a file,
        ' so no folder can be made.
        Assert.Contains("Impossible de créer le dossier " & RacineWindows & "\SolriRen.ini", Messages)
        Sur(Sub() Fenetre(Of nouvconf)().Hide())
    End Sub

    <Fact>
    Public Sub LAscenseurChargeLaPageSelonSonType()
        Dim dossier As String = NouvelleConfig("ascenseur1")
        ' Dots at distinct points, (1,1), (2,2) and (3,3), tell 40+.bmp, Texte2+.bmp and 0.bmp
        ' apart.
        Marquer(Path.Combine(dossier, "40+.bmp"), 1, 1)
        Marquer(Path.Combine(dossier, "Texte2+.bmp"), 2, 2)
        Marquer(Path.Combine(dossier, "0.bmp"), 3, 3)
        Dim menu As Menu_General = Ouvrir("ascenseur1")
        ' Aller sets the trackbar value, raises OnScroll by reflection as a drag would, then
        ' waits.
        Aller(menu, 40)
        Assert.Equal("Image 40", menu.Etage.Text)
        Assert.False(menu.CheckBox1.Checked)
        Assert.True(menu.ImagePrincipale.Visible And menu.editsave.Enabled)
        Assert.True(Sur(Function() Sombre(CType(menu.ImagePrincipale.Image, Bitmap), 1, 1)))
        Aller(menu, 2)
        Assert.Equal("Image 02", menu.Etage.Text)
        ' Page 2 is a text page, so the checkbox is ticked and Textebox1 replaces ImagePrincipale.
        Assert.True(menu.CheckBox1.Checked And menu.Textebox1.Visible)
        Assert.False(menu.ImagePrincipale.Visible)
        Assert.True(Sur(Function() Sombre(CType(menu.Textebox1.Image, Bitmap), 2, 2)))
        Aller(menu, 42)
        ' Page 42 is expected to show 0.bmp in both Textebox1 and PictureBox1.
        Assert.True(Sur(Function() Sombre(CType(menu.Textebox1.Image, Bitmap), 3, 3)))
        Assert.True(Sur(Function() Sombre(CType(menu.PictureBox1.Image, Bitmap), 3, 3)))
        ' A page whose "+" file is missing shows 0.bmp, whichever way it is reached.
        File.Delete(Path.Combine(dossier, "41+.bmp"))
        File.Delete(Path.Combine(dossier, "Texte3+.bmp"))
        ' Each pair is a start page and the page expected after one arrow click: {42, 41} starts
        ' at 42 and clicks ascensdown since 41 < 42, while {41, 41} clicks nothing and reaches 41
        ' by the trackbar alone.
        For Each chemin As Integer() In {({40, 41}), ({42, 41}), ({2, 3}), ({4, 3}), ({41, 41})}
            Aller(menu, chemin(0))
            If chemin(1) > chemin(0) Then Cliquer(menu.ascensup)
            If chemin(1) < chemin(0) Then Cliquer(menu.ascensdown)
            ' The "00" format pads the number, so page 3 reads "Image 03".
            Assert.Equal("Image " & chemin(1).ToString("00"), menu.Etage.Text)
            Assert.True(Sur(Function() Sombre(CType(menu.PictureBox1.Image, Bitmap), 3, 3)))
        Next
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub PoliceMontreEtEnregistreLaPoliceDuDossier()
        ' Page 1 without its "+" file is shown with 0.bmp.
        File.Delete(Path.Combine(NouvelleConfig("police1"), "Texte1+.bmp"))
        Dim menu As Menu_General = Ouvrir("police1")
        Cliquer(menu.policebutton)
        Dim police As Policeform = Fenetre(Of Policeform)()
        Assert.Equal(RacineWindows & "\police1", police.Label.Text)
        ' The font sizes shown come from the Font section of the folder's ini.
        Assert.Equal("131", police.taillenormale.Text)
        Assert.Equal("99", police.taille2tiers.Text)
        Sur(Sub() police.taillenormale.Text = "120")
        ' OK is expected to write the edited size back to the ini and return to a main window on
        ' the same folder.
        Cliquer(police.Okbutton)
        Assert.Equal("120", Ini(RacineWindows & "\police1\SolriRen.ini", "Font", "taillenormale"))
        Assert.Equal(RacineWindows & "\police1", Fenetre(Of Menu_General)().chemindossier.Text)
        Sur(Sub() Fenetre(Of Menu_General)().Hide())
    End Sub

    <Fact>
    Public Sub AideMontreLeRoleDeChaqueBouton()
        Dim menu As Menu_General = Sur(Function() New Menu_General)
        Sur(Sub() menu.Show())
        Cliquer(menu.helpbuton)
        ' The help text arrives as a message box, so it is read from Messages, and one message
        ' must name both buttons.
        Assert.Contains(Messages, Function(m) m.Contains("Nouveau") And m.Contains("Visualiser image depuis LCD"))
        Sur(Sub() menu.Hide())
    End Sub

End Class
