Imports System.IO
Imports SolriRen

''' <summary>Edit mode, drawing, saving, text pages and swaps, through the main window.</summary>
Public Class EditionTests

    ''' <summary>A configuration opened on page 1, with the given pages made bitmap pages.</summary>
    Private Shared Function Edition(ByVal nom As String, ParamArray pagesB As Integer()) As Menu_General
        Config(nom, pagesB)
        Dim menu As Menu_General = Ouvrir(nom)
        Cliquer(menu.editbuton)
        Return menu
    End Function

    ''' <summary>
    ''' Waits with Attendre, then clicks MenuItem15, which the first test shows is enabled only
    ''' while edit mode is on.
    ''' </summary>
    Private Shared Sub Sauver(ByVal menu As Menu_General)
        Attendre()
        Cliquer(menu.MenuItem15)
    End Sub

    <Fact>
    Public Sub LeModeEditionMontrePuisCacheLesOutils()
        ' Entering edit mode shows the drawing tools, annuler and the save button, enables the
        ' save menu items, and swaps editbuton for editbutondesactivate; leaving it reverses each
        ' of these.
        Dim menu As Menu_General = Edition("mode1", 1)
        Assert.True(menu.editpencil1.Visible And menu.editfullcircle1.Visible And menu.RadioButton5.Visible And menu.annuler.Visible)
        Assert.True(menu.editsave.Visible And menu.editsave.Enabled And menu.MenuItem15.Enabled And menu.MenuItem22.Enabled)
        Assert.True(menu.editbutondesactivate.Visible)
        Assert.False(menu.editbuton.Visible)
        ' Clicking editpencil1 shows editpencil2, which leaving edit mode must then hide along
        ' with editpencil1.
        Cliquer(menu.editpencil1)
        Assert.True(menu.editpencil2.Visible)
        Cliquer(menu.editbutondesactivate)
        Assert.False(menu.editpencil2.Visible Or menu.editpencil1.Visible Or menu.editsave.Visible Or menu.RadioButton1.Visible)
        Assert.False(menu.MenuItem15.Enabled Or menu.MenuItem16.Enabled)
        Assert.True(menu.editbuton.Visible)
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub UnRectangleDessineEstSauveDansLesDeuxFichiersDeLaPage()
        ' Page 42 as a bitmap page has the pair 42+.bmp at 384×192 and 42.bmp at 128×64, a third
        ' of the size each way.
        Dim menu As Menu_General = Edition("dessin1", 42)
        Aller(menu, 42)
        Cliquer(menu.editblack1)
        Cliquer(menu.editfullrectangle1)
        ' The checks read the drag coordinates as pixels of the large file: the rectangle spans
        ' 30–120 by 30–90, so (60,60) is inside and (300,150) outside, and divided by three these
        ' give (20,20) and (100,50) in the small file.
        Glisser(menu.ImagePrincipale, 30, 30, 120, 90)
        Sauver(menu)
        Dim grande As Bitmap = LireImage(Path.Combine(Racine, "dessin1", "42+.bmp"))
        Dim petite As Bitmap = LireImage(Path.Combine(Racine, "dessin1", "42.bmp"))
        Assert.Equal(New Size(384, 192), grande.Size)
        Assert.Equal(New Size(128, 64), petite.Size)
        Assert.True(Sombre(grande, 60, 60))
        Assert.False(Sombre(grande, 300, 150))
        Assert.True(Sombre(petite, 20, 20))
        Assert.False(Sombre(petite, 100, 50))
        ' Saving again replaces the files that are now there; a drag up and left draws too.
        Glisser(menu.ImagePrincipale, 330, 170, 240, 120)
        Sauver(menu)
        petite = LireImage(Path.Combine(Racine, "dessin1", "42.bmp"))
        Assert.True(Sombre(petite, 20, 20))
        ' The second rectangle spans 240–330 by 120–170 in the large file, and (95,48) in the
        ' small file is (285,144) there, inside it, while (20,20) shows the first rectangle is
        ' still there after the second save.
        Assert.True(Sombre(petite, 95, 48))
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub UnePageBmp24BitsGardeSonDessinALaSauvegarde()
        Dim dossier As String = Config("bmp24", 1)
        ' Config's 1+.bmp is overwritten with a 24-bit image holding a black rectangle 10–160 by
        ' 10–110, so the edit and the save run on a 24-bit page.
        Using page As New Bitmap(384, 192, Imaging.PixelFormat.Format24bppRgb), g As Graphics = Graphics.FromImage(page)
            g.Clear(Color.White)
            g.FillRectangle(Brushes.Black, 10, 10, 150, 100)
            page.Save(Path.Combine(dossier, "1+.bmp"), Imaging.ImageFormat.Bmp)
        End Using
        Dim menu As Menu_General = Ouvrir("bmp24")
        Cliquer(menu.editbuton)
        Cliquer(menu.editblack1)
        Cliquer(menu.editfullcircle1)
        ' The ellipse's box is 250–330 by 120–170, centred on (290,145): (300,150) falls inside
        ' it, (60,60) in the pre-drawn rectangle, and (200,60) lies between the two shapes and
        ' stays white.
        Glisser(menu.ImagePrincipale, 250, 120, 330, 170)
        Sauver(menu)
        Dim grande As Bitmap = LireImage(Path.Combine(dossier, "1+.bmp"))
        Assert.True(Sombre(grande, 60, 60) And Sombre(grande, 300, 150))
        Assert.False(Sombre(grande, 200, 60))
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub AnnulerOteCeQuiNEstPasSauve()
        Dim menu As Menu_General = Edition("annuler1", 1)
        Cliquer(menu.editblack1)
        Cliquer(menu.editfullrectangle1)
        Glisser(menu.ImagePrincipale, 30, 30, 120, 90)
        ' annuler comes before saving, so the saved small file at (20,20), which is (60,60) in the
        ' large one, must show no trace of the rectangle.
        Cliquer(menu.annuler)
        Sauver(menu)
        Assert.False(Sombre(LireImage(Path.Combine(Racine, "annuler1", "1.bmp")), 20, 20))
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub UnePageTexteEcritSonTypeSonTexteEtSesFichiers()
        Config("texte1", 1)
        ' CERVFONT, the display's font, is not here: its stand-in at 131 is taller than the page.
        RVProc.Put_Private_Profile_String("Font", "taillenormale", "100", RacineWindows & "\texte1\SolriRen.ini")
        Dim menu As Menu_General = Ouvrir("texte1")
        Cliquer(menu.editbuton)
        ' Checking CheckBox1 turns page 1 into a text page, recorded at once as ImageType T in the
        ' Image1 section of the ini, and save stays disabled until text is sent.
        Sur(Sub() menu.CheckBox1.Checked = True)
        Assert.Equal("T", Ini(RacineWindows & "\texte1\SolriRen.ini", "Image1", "ImageType"))
        Assert.False(menu.editsave.Enabled)
        ' Sending with an empty Texte box only adds the warning to Messages.
        Cliquer(menu.envoitext)
        Assert.Contains("Veuillez saisir du Texte SVP", Messages)
        Sur(Sub() menu.Texte.Text = "12")
        Cliquer(menu.envoitext)
        ' The sent text lands in Textebox1 with a trailing space, at the size 100 written to
        ' taillenormale above.
        Assert.Equal("12 ", menu.Textebox1.Text)
        Assert.Equal(100.0F, menu.Textebox1.Font.Size)
        Assert.True(menu.editsave.Enabled)
        Sauver(menu)
        ' Text pages are saved under a Texte prefix; rows 96 and 32 are the middle rows of the
        ' 384×192 and 128×64 files, and each must hold at least one dark pixel.
        Dim grande As Bitmap = LireImage(Path.Combine(Racine, "texte1", "Texte1+.bmp"))
        Dim petite As Bitmap = LireImage(Path.Combine(Racine, "texte1", "Texte1.bmp"))
        Assert.Equal(New Size(384, 192), grande.Size)
        Assert.Contains(Enumerable.Range(0, 384), Function(x) Sombre(grande, x, 96))
        Assert.Contains(Enumerable.Range(0, 128), Function(x) Sombre(petite, x, 32))
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub EchangerDeuxPagesEchangeLeursFichiersEtLeursTypes()
        ' A black pixel at (5,5) of 40+.bmp marks which file moves where.
        Dim menu As Menu_General = Edition("echange1", 40, 41)
        Dim dossier As String = Path.Combine(Racine, "echange1")
        Dim marque As Bitmap = LireImage(Path.Combine(dossier, "40+.bmp"))
        marque.SetPixel(5, 5, Color.Black)
        marque.Save(Path.Combine(dossier, "40+.bmp"), Imaging.ImageFormat.Bmp)
        Aller(menu, 40)
        ' The source is the page shown when echange is clicked and the target the page shown when
        ' avecimage is clicked; with both on page 40 the swap is refused with a message.
        Cliquer(menu.echange)
        Cliquer(menu.avecimage)
        Assert.Contains("Veuillez SVP sélectionner une image différente de celle source", Messages)
        Cliquer(menu.echange)
        Aller(menu, 41)
        Cliquer(menu.avecimage)
        Assert.True(Sombre(LireImage(Path.Combine(dossier, "41+.bmp")), 5, 5))
        Assert.False(Sombre(LireImage(Path.Combine(dossier, "40+.bmp")), 5, 5))
        ' A bitmap page with a text page: the types go with the files.
        Cliquer(menu.echange)
        Aller(menu, 2)
        Cliquer(menu.avecimage)
        Assert.True(Sombre(LireImage(Path.Combine(dossier, "2+.bmp")), 5, 5))
        Assert.True(File.Exists(Path.Combine(dossier, "Texte41+.bmp")))
        Assert.Equal("B", Ini(RacineWindows & "\echange1\SolriRen.ini", "Image2", "ImageType"))
        Assert.Equal("T", Ini(RacineWindows & "\echange1\SolriRen.ini", "Image41", "ImageType"))
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub UnOutilDuMenuApresLaGommeNEffacePasEtTraceEnNoir()
        Dim menu As Menu_General = Edition("gomme1", 1)
        Cliquer(menu.editblack1)
        ' After the eraser is used, MenuItem17 picks another tool from the menu; this hides
        ' editerase2 and shows editline2, and the line across y=60 must come out black rather than
        ' erase.
        Cliquer(menu.editerase1)
        Glisser(menu.ImagePrincipale, 200, 20, 220, 40)
        Cliquer(menu.MenuItem17)
        Assert.False(menu.editerase2.Visible)
        Assert.True(menu.editline2.Visible)
        Glisser(menu.ImagePrincipale, 30, 60, 330, 60)
        Sauver(menu)
        Dim grande As Bitmap = LireImage(Path.Combine(Racine, "gomme1", "1+.bmp"))
        ' Rows 59, 60 and 61 are all accepted at x=100, so a one-pixel offset of the line still
        ' passes.
        Assert.True(Sombre(grande, 100, 60) Or Sombre(grande, 100, 59) Or Sombre(grande, 100, 61))
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub LeRemplissageNeFaitPasTomberLeProgramme()
        Dim menu As Menu_General = Edition("remplir1", 1)
        Cliquer(menu.editblack1)
        Cliquer(menu.editfilling1)
        ' Mouse down and up are raised directly at (50,50) with no movement between them, so the
        ' fill acts on a single point.
        Evenement(menu.ImagePrincipale, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 50, 50, 0))
        Evenement(menu.ImagePrincipale, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 50, 50, 0))
        ' Two collections around WaitForPendingFinalizers run the finalizers that are due and then
        ' reclaim what they released; the test passes only if the window is still visible
        ' afterwards.
        Sur(Sub()
                GC.Collect()
                GC.WaitForPendingFinalizers()
                GC.Collect()
            End Sub)
        Attendre()
        Assert.True(Sur(Function() menu.Visible))
        Sur(Sub() menu.Hide())
    End Sub

End Class
