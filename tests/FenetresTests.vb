Imports System.IO
Imports SolriRen

''' <summary>Import, library, font and the replacement of a configuration.</summary>
Public Class FenetresTests

    <Fact>
    Public Sub ImporterRemplaceLaPageParUnBmpChoisiALaRacine()
        ' Page 40 is a bitmap page, while page 1 stays a text page, which the last part of the
        ' test depends on.
        Dim dossier As String = Config("import1", 40)
        ' Page 1, a text page, without its "+" file: the window comes back on 0.bmp.
        File.Delete(Path.Combine(dossier, "Texte1+.bmp"))
        ' The source is 200×100 with its left half black; the checks sit on either side of the
        ' vertical midline, x=100 and 300 of 384 in 40+.bmp and x=20 and 100 of 128 in 40.bmp.
        Dim source As New Bitmap(200, 100)
        Using g As Graphics = Graphics.FromImage(source)
            g.Clear(Color.White)
            g.FillRectangle(Brushes.Black, 0, 0, 100, 100)
        End Using
        ' The file is written at the root of the drive named by DRIVE_C, where the import list
        ' also shows the Program Files folder.
        source.Save(Path.Combine(Environment.GetEnvironmentVariable("DRIVE_C"), "source.bmp"), Imaging.ImageFormat.Bmp)
        ' The same import runs twice: Non must leave page 40 as it was and return to the main
        ' window, and Oui must replace both of its files.
        For Each reponse As String In {"Non", "Oui"}
            Dim menu As Menu_General = Ouvrir("import1")
            Aller(menu, 40)
            Cliquer(menu.importimage)
            Dim import As replacefile = Fenetre(Of replacefile)()
            Dim entrees As String() = Sur(Function() import.ComboBox1.Items.Cast(Of String)().ToArray())
            Assert.Contains(entrees, Function(e) e.EndsWith("Program Files\"))
            Sur(Sub() import.ComboBox1.SelectedItem = entrees.Single(Function(e) e.EndsWith("source.bmp")))
            If reponse = "Non" Then
                Cliquer(import.nerienfaire)
                ' After Non, the main window is back on the configuration folder with CheckBox1
                ' checked and fleche3 hidden, and 40.bmp is still white at (20,30).
                Dim retour As Menu_General = Fenetre(Of Menu_General)()
                Assert.Equal(RacineWindows & "\import1", retour.chemindossier.Text)
                Assert.True(retour.CheckBox1.Checked)
                Assert.False(retour.fleche3.Visible)
                Assert.False(Sombre(LireImage(Path.Combine(dossier, "40.bmp")), 20, 30))
                Sur(Sub() retour.Hide())
            Else
                Cliquer(import.remplacerfichier)
                Dim grande As Bitmap = LireImage(Path.Combine(dossier, "40+.bmp"))
                Dim petite As Bitmap = LireImage(Path.Combine(dossier, "40.bmp"))
                Assert.Equal(New Size(384, 192), grande.Size)
                Assert.Equal(New Size(128, 64), petite.Size)
                Assert.True(Sombre(grande, 100, 100) And Sombre(petite, 20, 30))
                Assert.False(Sombre(grande, 300, 100) Or Sombre(petite, 100, 30))
                Assert.Equal(RacineWindows & "\import1", Fenetre(Of Menu_General)().chemindossier.Text)
                Sur(Sub() Fenetre(Of Menu_General)().Hide())
            End If
        Next
        ' A text page is not imported onto.
        Dim texte As Menu_General = Ouvrir("import1")
        Cliquer(texte.importimage)
        Assert.Contains("Vous ne pouvez pas importer sur une image de type texte", Messages)
        Sur(Sub() texte.Hide())
    End Sub

    <Fact>
    Public Sub LaBibliothequeListeLesImagesDuDossierEtRevientSurLeDossier()
        Dim dossier As String = Config("biblio1", 1)
        File.Delete(Path.Combine(dossier, "Texte5.bmp"))
        Dim menu As Menu_General = Ouvrir("biblio1")
        Cliquer(menu.editbuton)
        Cliquer(menu.Bibliothèque)
        Dim biblio As Bibliotheque = Fenetre(Of Bibliotheque)()
        ' The expected list is in page order, 1–41, 44–48, 51, 56 and 70–77, leaving out 5, whose
        ' Texte5.bmp was deleted, and 20.
        Dim pages = Enumerable.Range(1, 41).Concat({44, 45, 46, 47, 48, 51, 56}).Concat(Enumerable.Range(70, 8)).Where(Function(p) p <> 5 And p <> 20)
        Assert.Equal(pages.Select(Function(p) CStr(p)), Sur(Function() biblio.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()))
        ' Cancel returns to the main window on the same folder with fleche3 hidden and editbuton
        ' enabled.
        Cliquer(biblio.Cancel)
        Dim retour As Menu_General = Fenetre(Of Menu_General)()
        Assert.Equal(RacineWindows & "\biblio1", retour.chemindossier.Text)
        Assert.False(retour.fleche3.Visible)
        Assert.True(retour.editbuton.Enabled)
        Sur(Sub() retour.Hide())
    End Sub

    <Fact>
    Public Sub LaPoliceAnnuleeNEcritRien()
        ' Config gets no page list, and the large file of text page 1 is removed before the window
        ' opens.
        File.Delete(Path.Combine(Config("police2"), "Texte1+.bmp"))
        Dim menu As Menu_General = Ouvrir("police2")
        Cliquer(menu.policebutton)
        Dim police As Policeform = Fenetre(Of Policeform)()
        ' taille2tiers is set to 50 in the font window and then cancelled, so the ini keeps 99 and
        ' the main window is back on page 1.
        Sur(Sub() police.taille2tiers.Text = "50")
        Cliquer(police.annulbutton)
        Assert.Equal("99", Ini(RacineWindows & "\police2\SolriRen.ini", "Font", "taille2tiers"))
        Assert.Equal("Image 01", Fenetre(Of Menu_General)().Etage.Text)
        Sur(Sub() Fenetre(Of Menu_General)().Hide())
    End Sub

    <Fact>
    Public Sub RemplacerUneConfigurationLaRecopieOuRevientANouvconf()
        Dim dossier As String = Config("remplace1")
        ' Deleting 40.bmp tells the two answers in replacedirectory apart: only a recopy brings it
        ' back.
        File.Delete(Path.Combine(dossier, "40.bmp"))
        Dim menu As Menu_General = Sur(Function() New Menu_General)
        Sur(Sub() menu.Show())
        Cliquer(menu.newbuton)
        Sur(Sub() Fenetre(Of nouvconf)().nomconfig.Text = "remplace1")
        Cliquer(Fenetre(Of nouvconf)().Button1)
        ' Button2 goes back to nouvconf and leaves the folder as it was, still without 40.bmp.
        Cliquer(Fenetre(Of replacedirectory)().Button2)
        Dim retour As nouvconf = Fenetre(Of nouvconf)()
        Assert.False(File.Exists(Path.Combine(dossier, "40.bmp")))
        Sur(Sub() retour.nomconfig.Text = "remplace1")
        Cliquer(retour.Button1)
        ' Button1 rewrites the configuration, bringing 40.bmp back, and ends on the main window.
        Cliquer(Fenetre(Of replacedirectory)().Button1)
        Assert.True(File.Exists(Path.Combine(dossier, "40.bmp")))
        Assert.True(Fenetre(Of Menu_General)().Visible)
        Sur(Sub() Fenetre(Of Menu_General)().Hide())
    End Sub

End Class
