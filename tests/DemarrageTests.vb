Imports System.IO
Imports SolriRen

''' <summary>The start, the Windows stand-in and the main window's own handlers.</summary>
Public Class DemarrageTests

    <Fact>
    Public Sub LaFenetrePrincipaleDemarreDansSonEtatInitial()
        Dim menu As Menu_General = Sur(Function() New Menu_General)
        Sur(Sub() menu.Show())
        Assert.Equal("SolriRen 4.03b FR", menu.Text)
        Assert.Equal({"Config", "Modes", "Edit"}, menu.Menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text).ToArray())
        Assert.True(menu.newbuton.Enabled And menu.openbuton.Enabled And menu.exitbuton.Enabled And menu.helpbuton.Enabled)
        Assert.False(menu.editbuton.Enabled Or menu.downloadbuton.Enabled Or menu.ascenseur.Enabled Or menu.settingsbuton.Enabled)
        Assert.False(menu.editsave.Visible)
        Assert.Equal(New Size(384, 192), menu.ImagePrincipale.Size)
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub LesFichiersIniSontLusEtEcritsCommeSousWindows()
        Dim fichier As String = RacineWindows & "\essai.ini"
        File.WriteAllText(Path.Combine(Racine, "essai.ini"), "[General]" & vbLf & "NbImage=77" & vbLf & "Autre=1" & vbLf)
        Assert.Equal("77", Ini(fichier, "GENERAL", "nbimage"))
        Assert.Equal("", Ini(fichier, "General", "Absente"))
        Dim defaut As String = Nothing
        RVProc.Get_Private_Profile_String("Image3", "ImageType", "T", defaut, fichier)
        Assert.Equal("T", defaut)
        Assert.True(RVProc.Put_Private_Profile_String("general", "NBIMAGE", "12", fichier))
        RVProc.Put_Private_Profile_String("Image3", "ImageType", "B", fichier)
        Assert.Equal("12", Ini(fichier, "General", "NbImage"))
        Assert.Equal("1", Ini(fichier, "General", "Autre"))
        Assert.Equal("B", Ini(fichier, "Image3", "ImageType"))
    End Sub

    <Fact>
    Public Sub LaFenetreLitLePortDuDossier()
        Dim dossier As String = NouvelleConfig("port3")
        RVProc.Put_Private_Profile_String("communication", "port", "COM3", RacineWindows & "\port3\SolriRen.ini")
        Dim menu As Menu_General = Sur(Function() New Menu_General)
        Sur(Sub()
                menu.chemindossier.Text = RacineWindows & "\port3"
                menu.Show()
            End Sub)
        Assert.Equal("COM3", menu.port.Text)
        Sur(Sub() menu.Hide())
    End Sub

End Class
