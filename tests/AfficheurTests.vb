Imports System.IO
Imports SolriRen

''' <summary>
''' The display stand-in on the other end of a socat pty pair whose first end is COM1 in the
''' install root, with the lines it prints for each command.
''' </summary>
Public Class LiaisonAfficheur
    Implements IDisposable

    ''' <summary>
    ''' Both processes run for the life of the fixture and are killed in Dispose.
    ''' </summary>
    Private ReadOnly socat, afficheur As Process
    ''' <summary>
    ''' The output handler fills this list on another thread, so every access locks it, and Lire
    ''' hands the lines over and empties it.
    ''' </summary>
    Private ReadOnly lignes As New List(Of String)

    Public Sub New()
        socat = Paire("COM1", "LCD")
        ' With Racine as working directory, the relative argument "LCD" resolves to the link that
        ' Paire made; the quotes keep a base directory with spaces as one argument.
        Dim lancement As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Afficheur.exe") & """ LCD") With {
            .WorkingDirectory = Racine, .UseShellExecute = False, .RedirectStandardOutput = True}
        afficheur = Process.Start(lancement)
        ' A null Data marks the end of the output stream and is not stored.
        AddHandler afficheur.OutputDataReceived, Sub(s, e)
                                                     SyncLock lignes
                                                         If e.Data IsNot Nothing Then lignes.Add(e.Data)
                                                     End SyncLock
                                                 End Sub
        ' Reading starts only after the handler is attached, so no printed line is missed.
        afficheur.BeginOutputReadLine()
    End Sub

    ''' <summary>
    ''' Starts a socat pty pair whose ends are linked as port and lien in the install root, once a
    ''' link left by a pair stopped before is gone, and waits for the link lien.
    ''' </summary>
    Public Shared Function Paire(ByVal port As String, ByVal lien As String) As Process
        ' The wait loop below checks only that the link exists, so a stale link would end it
        ' before socat had made the new one; File.Delete is silent when there is no such file.
        File.Delete(Path.Combine(Racine, lien))
        ' raw and echo=0 make each pty end pass bytes unchanged and send nothing back on its own,
        ' so every reply comes from the display side.
        Dim socat As Process = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & port & " pty,raw,echo=0,link=" & lien) With {.WorkingDirectory = Racine, .UseShellExecute = False})
        ' Polls every 50 ms, with no time limit.
        While Not File.Exists(Path.Combine(Racine, lien))
            Threading.Thread.Sleep(50)
        End While
        Return socat
    End Function

    ''' <summary>The lines printed since the last call.</summary>
    Public Function Lire() As List(Of String)
        Threading.Thread.Sleep(200)
        SyncLock lignes
            Dim copie As New List(Of String)(lignes)
            lignes.Clear()
            Return copie
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        afficheur.Kill()
        socat.Kill()
    End Sub

End Class

''' <summary>The transfers with the display, through the main window.</summary>
Public Class AfficheurTests
    Implements IClassFixture(Of LiaisonAfficheur)

    ''' <summary>
    ''' xUnit builds the LiaisonAfficheur fixture once and passes the same instance to every test of
    ''' this class, so each test calls Lire first to drop earlier lines.
    ''' </summary>
    Private ReadOnly liaison As LiaisonAfficheur

    Public Sub New(ByVal liaison As LiaisonAfficheur)
        Me.liaison = liaison
    End Sub

    ''' <summary>Sets pixels of a 128x64 page file to black.</summary>
    Private Shared Sub Dessiner(ByVal fichier As String, ParamArray points As Point())
        ' The pixels are set in memory and the file is overwritten as BMP, so the program later
        ' reads the changed page.
        Dim image As Bitmap = LireImage(fichier)
        For Each p As Point In points
            image.SetPixel(p.X, p.Y, Color.Black)
        Next
        image.Save(fichier, Imaging.ImageFormat.Bmp)
    End Sub

    ''' <summary>The hex of a band with the given columns set to the given bytes.</summary>
    Private Shared Function Bande(ParamArray colonnes As Integer()) As String
        Dim hexa(127) As String
        For x As Integer = 0 To 127
            hexa(x) = "00"
        Next
        ' The arguments are read as column, byte pairs, so an odd count throws on the last pair; a
        ' column that is given twice keeps its last byte.
        For i As Integer = 0 To colonnes.Length - 1 Step 2
            hexa(colonnes(i)) = colonnes(i + 1).ToString("X2")
        Next
        Return String.Concat(hexa)
    End Function

    <Fact>
    Public Sub EnvoyerLaPageTransmetSesHuitBandes()
        Dim dossier As String = Config("envoi1", 1)
        ' Each band is 8 rows and a pixel sets bit (row mod 8) of its column: (0,0) gives 01 and
        ' (5,3) gives 08 in band 1, (10,9) gives 02 in band 2, and (7,62) gives 40 hex (64) in
        ' band 8.
        Dessiner(Path.Combine(dossier, "1.bmp"), New Point(0, 0), New Point(5, 3), New Point(10, 9), New Point(7, 62))
        Dim menu As Menu_General = Ouvrir("envoi1")
        ' Drops the lines printed while the window opened, so the next Lire holds only this send.
        liaison.Lire()
        ' The button and the menu item must each produce the same frames.
        For Each envoi As Action In {Sub() menu.downloadbuton.PerformClick(), Sub() menu.MenuItem10.PerformClick()}
            Sur(envoi)
            Dim lignes As List(Of String) = liaison.Lire()
            ' Only the order of connect then the band-0 header is fixed; the data bands are
            ' checked with Contains and may come in any order, and disconn must be last.
            Assert.Equal({"connect", "trame__01w00"}, lignes.Take(2))
            Assert.Contains("trame__01w10 " & Bande(0, 1, 5, 8), lignes)
            Assert.Contains("trame__01w20 " & Bande(10, 2), lignes)
            Assert.Contains("trame__01w80 " & Bande(7, 64), lignes)
            Assert.Equal("disconn", lignes.Last())
            Assert.Contains("Traitement terminé", Messages)
            ' The button is enabled again once the send is done.
            Assert.True(menu.downloadbuton.Enabled)
        Next
        ' Without its "+" file the page is not sent.
        File.Delete(Path.Combine(dossier, "1+.bmp"))
        For Each envoi As Action In {Sub() menu.downloadbuton.PerformClick(), Sub() menu.MenuItem10.PerformClick()}
            Messages.Clear()
            Sur(envoi)
            Assert.Contains("Pas d'image à transférer", Messages)
        Next
        ' Hiding the window lets the next test open its own.
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub EnvoyerToutTransmetChaquePageQuiADesFichiersSelonSonType()
        Dim dossier As String = Config("tout1")
        For Each fichier As String In Directory.GetFiles(dossier, "*.bmp")
            ' Only pages 0, 1 and 40 keep files; page 1 has both its picture files and its text
            ' files.
            If Not {"0.bmp", "1.bmp", "1+.bmp", "Texte1.bmp", "Texte1+.bmp", "40.bmp", "40+.bmp"}.Contains(Path.GetFileName(fichier)) Then File.Delete(fichier)
        Next
        Dessiner(Path.Combine(dossier, "Texte1.bmp"), New Point(2, 0))
        Dessiner(Path.Combine(dossier, "1.bmp"), New Point(4, 0))
        Dessiner(Path.Combine(dossier, "40.bmp"), New Point(3, 0))
        Dim menu As Menu_General = Ouvrir("tout1")
        liaison.Lire()
        For Each envoi As Action In {Sub() menu.downloadbutontot.PerformClick(), Sub() menu.MenuItem4.PerformClick()}
            Sur(envoi)
            Dim lignes As List(Of String) = liaison.Lire()
            ' Page 1 carries the pixel drawn at column 2 of Texte1.bmp, not the one at column 4 of
            ' 1.bmp, so for this page the text file is the one sent.
            Assert.Contains("trame__01w10 " & Bande(2, 1), lignes)
            Assert.Contains("trame__40w10 " & Bande(3, 1), lignes)
            ' Exactly two page headers are sent, for pages 1 and 40, though 0.bmp is kept too.
            Assert.Equal(2, lignes.Where(Function(l) l.EndsWith("w00")).Count())
        Next
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub LireToutRecopieLesPagesDeLAfficheurDansUnNouveauDossier()
        Dim dossier As String = Config("source1", 40)
        Dessiner(Path.Combine(dossier, "40.bmp"), New Point(12, 5), New Point(100, 60))
        Dessiner(Path.Combine(dossier, "Texte2.bmp"), New Point(1, 1))
        Dim menu As Menu_General = Ouvrir("source1")
        ' A name that cannot be a folder, such as a file's, reads nothing.
        Saisie = "SolriRen.ini"
        Cliquer(menu.uploadbutontot)
        Assert.Contains("Impossible de créer le dossier SolriRen.ini", Messages)
        Aller(menu, 40)
        Cliquer(menu.downloadbuton)
        Aller(menu, 2)
        Cliquer(menu.downloadbuton)
        Dim lu As String = Path.Combine(Racine, "lu1")
        ' The folder is removed so that this read takes the path for a new name; the path for an
        ' existing name is tested further down.
        If Directory.Exists(lu) Then Directory.Delete(lu, True)
        Saisie = "lu1"
        Cliquer(menu.uploadbutontot)
        ' The read writes the "+" file of page 40 as well as the small one.
        Dim petite As Bitmap = LireImage(Path.Combine(lu, "40.bmp"))
        Dim grande As Bitmap = LireImage(Path.Combine(lu, "40+.bmp"))
        Assert.True(Sombre(petite, 12, 5) And Sombre(petite, 100, 60))
        ' The pixel next to the drawn one stays light, so the bands are put back in the right
        ' columns.
        Assert.False(Sombre(petite, 13, 5))
        Assert.True(Sombre(grande, 37, 16))
        Assert.True(Sombre(LireImage(Path.Combine(lu, "Texte2.bmp")), 1, 1))
        ' The folder's ini file is written into the new folder along with the pages.
        Assert.True(File.Exists(Path.Combine(lu, "SolriRen.ini")))
        ' A name that exists goes to remplacerrepertoire2; Non opens the folder as it is.
        Cliquer(Fenetre(Of Menu_General)().uploadbutontot)
        Dim remplacement As remplacerrepertoire2 = Fenetre(Of remplacerrepertoire2)()
        ' The dialog shows the Windows form of the path, built from RacineWindows.
        Assert.Equal(RacineWindows & "\lu1", remplacement.nomconfig2.Text)
        Cliquer(remplacement.Cancelbutton2)
        Assert.Equal(RacineWindows & "\lu1", Fenetre(Of Menu_General)().chemindossier.Text)
        ' Oui reads the display into it again.
        File.Delete(Path.Combine(lu, "40.bmp"))
        Cliquer(Fenetre(Of Menu_General)().uploadbutontot)
        Cliquer(Fenetre(Of remplacerrepertoire2)().OkButton)
        Assert.True(Sombre(LireImage(Path.Combine(lu, "40.bmp")), 12, 5))
        Sur(Sub() Fenetre(Of Menu_General)().Hide())
    End Sub

    <Fact>
    Public Sub VisualiserMontreLaPageDeLAfficheurSansToucherAuxFichiers()
        Dim dossier As String = Config("voir1", 41)
        Dessiner(Path.Combine(dossier, "41.bmp"), New Point(20, 30))
        Dim menu As Menu_General = Ouvrir("voir1")
        Aller(menu, 41)
        Cliquer(menu.downloadbuton)
        ' The folder's 41.bmp is replaced by the copy under New before its bytes are kept, so the
        ' comparison below checks only what the view does.
        File.Copy(Path.Combine(Racine, "New", "41.bmp"), Path.Combine(dossier, "41.bmp"), True)
        Dim avant As Byte() = File.ReadAllBytes(Path.Combine(dossier, "41.bmp"))
        Aller(menu, 41)
        Cliquer(menu.uploadbuton)
        ' The display's page is shown in both pictures; the light pixel at 70,91 shows that the
        ' main image is not simply all dark.
        Assert.True(Sur(Function() Sombre(CType(menu.PictureBox1.Image, Bitmap), 20, 30)))
        Assert.True(Sur(Function() Sombre(CType(menu.ImagePrincipale.Image, Bitmap), 61, 91)))
        Assert.False(Sur(Function() Sombre(CType(menu.ImagePrincipale.Image, Bitmap), 70, 91)))
        ' Viewing must leave the page file byte for byte as it was.
        Assert.Equal(avant, File.ReadAllBytes(Path.Combine(dossier, "41.bmp")))
        Assert.True(menu.uploadbuton.Enabled And menu.ascenseur.Enabled)
        Sur(Sub() menu.Hide())
    End Sub

    <Fact>
    Public Sub LesParametresDuDossierSontEnvoyesAAfficheur()
        Dim dossier As String = Config("param1", 1)
        ' The pixel is checked later on the main image, to show the window comes back to page 1
        ' after the settings dialog.
        Dessiner(Path.Combine(dossier, "1+.bmp"), New Point(50, 50))
        Dim reglages As String = Path.Combine(dossier, "SolriRen.ini")
        ' Without a contraste line the dialog shows 34.
        File.WriteAllLines(reglages, File.ReadAllLines(reglages).Where(Function(l) Not l.StartsWith("contraste=")))
        ' The key is written as "blacklight", and the dialog's backlight field shows its value.
        RVProc.Put_Private_Profile_String("communication", "blacklight", "200", RacineWindows & "\param1\SolriRen.ini")
        Dim menu As Menu_General = Ouvrir("param1")
        liaison.Lire()
        Cliquer(menu.settingsbuton)
        Dim parametres As paramètres = Fenetre(Of paramètres)()
        Assert.Equal("34", parametres.contraste.Text)
        Assert.Equal("200", parametres.backlight.Text)
        Assert.True(parametres.Com1.Checked)
        Cliquer(parametres.OKPORT)
        ' The control frame's first byte is the contrast in hex (34 gives 22, and 40 gives 28
        ' below), and its second byte is C8, which is 200, the backlight value.
        Assert.Equal({"connect", "control00w00 22C81E000005000500"}, liaison.Lire())
        Assert.Contains("Paramètres enregistrés dans l'afficheur LCD", Messages)
        ' OK also writes the contrast that was shown into the ini file.
        Assert.Equal("34", Ini(RacineWindows & "\param1\SolriRen.ini", "communication", "contraste"))
        menu = Fenetre(Of Menu_General)()
        Assert.True(Sur(Function() Sombre(CType(menu.ImagePrincipale.Image, Bitmap), 50, 50)))
        ' Cancel comes back to page 1 too; a value out of its range is refused.
        Cliquer(menu.MenuItem11)
        Cliquer(Fenetre(Of paramètres)().CANCELPORT)
        menu = Fenetre(Of Menu_General)()
        Assert.True(Sur(Function() Sombre(CType(menu.ImagePrincipale.Image, Bitmap), 50, 50)))
        Cliquer(menu.settingsbuton)
        Dim refus As paramètres = Fenetre(Of paramètres)()
        ' "10" is below the range 24 to 48 and "" is empty; both get the same message.
        For Each valeur As String In {"10", ""}
            Messages.Clear()
            Sur(Sub() refus.contraste.Text = valeur)
            Cliquer(refus.OKPORT)
            Assert.Contains("Veuillez corriger le contraste SVP (24-48)", Messages)
        Next
        ' A refused value sends nothing to the display, and the same dialog stays open.
        Assert.Empty(liaison.Lire())
        Assert.Same(refus, Fenetre(Of paramètres)())
        Sur(Sub() refus.contraste.Text = "40")
        Cliquer(refus.OKPORT)
        Assert.Equal({"connect", "control00w00 28C81E000005000500"}, liaison.Lire())
        Sur(Sub() Fenetre(Of Menu_General)().Hide())
    End Sub

    <Fact>
    Public Sub SansPortLEnvoiLeDitEtRendLesBoutons()
        Config("sansport1", 1)
        ' No pty pair is linked as COM2 in these tests, so opening the port fails.
        RVProc.Put_Private_Profile_String("communication", "port", "COM2", RacineWindows & "\sansport1\SolriRen.ini")
        Dim menu As Menu_General = Ouvrir("sansport1")
        Messages.Clear()
        Cliquer(menu.downloadbuton)
        Assert.Contains("Veuillez vérifier que le port sélectionné est disponible", Messages)
        ' The buttons are enabled again even when the port could not be opened.
        Assert.True(menu.downloadbuton.Enabled And menu.openbuton.Enabled)
        Sur(Sub() menu.Hide())
    End Sub

End Class

''' <summary>
''' A display that answers as the stand-in does, on the other end of a socat pty pair whose first
''' end is COM3 in the install root, save that it echoes "erreur" for the data frame of band Bande
''' and, while Muet, leaves "connect" unanswered. It keeps the commands it received.
''' </summary>
Public Class AfficheurFautif
    Implements IDisposable

    ''' <summary>
    ''' A space matches no band digit, so by default every frame is echoed correctly.
    ''' </summary>
    Public Bande As Char = " "c
    Public Muet As Boolean
    ''' <summary>
    ''' Filled by the reader thread through Repondre, under a lock.
    ''' </summary>
    Public ReadOnly Recus As New List(Of String)
    Private ReadOnly socat As Process
    Private ReadOnly entree, sortie As FileStream

    Public Sub New()
        ' Paire waits for LCD3, so the two FileStreams below can open it.
        socat = LiaisonAfficheur.Paire("COM3", "LCD3")
        entree = New FileStream(Path.Combine(Racine, "LCD3"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        sortie = New FileStream(Path.Combine(Racine, "LCD3"), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        ' A background thread does not keep the test run alive; the loop ends only when the stream
        ' ends.
        Dim fil As New Threading.Thread(AddressOf Lire) With {.IsBackground = True}
        fil.Start()
    End Sub

    Private Sub Lire()
        Dim recu As String = ""
        Dim entete As String = Nothing
        Do
            Dim octet As Integer = entree.ReadByte()
            If octet < 0 Then Exit Do
            recu &= ChrW(octet)
            If recu.EndsWith("connect") Then
                recu = ""
                entete = Nothing
                ' While Muet, "connect" is recorded but gets no reply, and the program is left
                ' waiting.
                Repondre("connect", If(Muet, Nothing, "connect"))
            ElseIf entete IsNot Nothing Then
                If octet = 10 Then
                    ' The line end completes a data frame; a band digit equal to Bande gets
                    ' "erreur" in place of the echoed header, and the data itself is not kept.
                    Repondre(entete, If(entete(10) = Bande, "erreur", entete))
                    recu = ""
                    entete = Nothing
                End If
            ElseIf recu = "disconn" Then
                recu = ""
                Repondre("disconn", "disconn")
            ElseIf recu.Length = 12 Then
                ' A write header for a band other than 0 waits for its data line; band 0 headers,
                ' and "control00w00", whose band digit is also 0, are echoed at once.
                If recu(9) = "w"c And recu(10) <> "0"c Then
                    entete = recu
                ElseIf recu(9) = "r"c And recu(10) <> "0"c Then
                    ' Every read of a band answers 256 zeros, so each page read back is blank.
                    Repondre(recu, recu & New String("0"c, 256))
                Else
                    Repondre(recu, recu)
                End If
                recu = ""
            End If
        Loop
    End Sub

    Private Sub Repondre(ByVal commande As String, ByVal reponse As String)
        SyncLock Recus
            Recus.Add(commande)
        End SyncLock
        ' A null reply means no answer at all, though the command is still recorded.
        If reponse Is Nothing Then Exit Sub
        Dim octets As Byte() = Text.Encoding.ASCII.GetBytes(reponse & ChrW(13))
        sortie.Write(octets, 0, octets.Length)
        sortie.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        socat.Kill()
        ' Waiting for socat to end means the next fixture's pair starts on the same names only
        ' after this one is gone.
        socat.WaitForExit()
    End Sub

End Class

''' <summary>The transfers when the display answers wrongly or not at all.</summary>
Public Class AfficheurFautifTests

    Private Shared Function ConfigCom3(ByVal nom As String) As Menu_General
        ' Pages 1 and 40 are given files, the rest are deleted, and the ini file is pointed at
        ' COM3, so every send goes to the faulty display.
        Dim dossier As String = Config(nom, 1, 40)
        For Each fichier As String In Directory.GetFiles(dossier, "*.bmp")
            If Not {"0.bmp", "1.bmp", "1+.bmp", "40.bmp", "40+.bmp"}.Contains(Path.GetFileName(fichier)) Then File.Delete(fichier)
        Next
        RVProc.Put_Private_Profile_String("communication", "port", "COM3", RacineWindows & "\" & nom & "\SolriRen.ini")
        Return Ouvrir(nom)
    End Function

    <Fact>
    Public Sub UnEchoFauxFermeLePortEtLaPageSuivantePart()
        Using afficheur As New AfficheurFautif()
            Dim menu As Menu_General = ConfigCom3("fautif1")
            Dim envois As Action() = {Sub() menu.downloadbuton.PerformClick(), Sub() menu.MenuItem10.PerformClick(),
                                      Sub() menu.downloadbutontot.PerformClick(), Sub() menu.MenuItem4.PerformClick()}
            ' Band 3 and band 8 are each made to fail, an inner band and the last one, through
            ' each of the four ways to send.
            For Each bande As Char In "38"
                For envoi As Integer = 0 To 3
                    afficheur.Bande = bande
                    Messages.Clear()
                    afficheur.Recus.Clear()
                    Sur(envois(envoi))
                    Assert.Contains("problème de communication", Messages)
                    ' A wrong echo gives the communication message, not the port message, so the
                    ' port did open.
                    Assert.DoesNotContain("Veuillez vérifier que le port sélectionné est disponible", Messages)
                    ' Sending all pages goes on with page 40 after page 1 failed.
                    If envoi >= 2 Then Assert.Contains("trame__40w00", afficheur.Recus)
                Next
            Next
            Sur(Sub() menu.Hide())
        End Using
    End Sub

    <Fact>
    Public Sub UnConnectSansReponseFermeLePortDeLaLectureDeTout()
        Using afficheur As New AfficheurFautif()
            Dim menu As Menu_General = ConfigCom3("muet1")
            Dim lu As String = Path.Combine(Racine, "muetlu1")
            If Directory.Exists(lu) Then Directory.Delete(lu, True)
            ' With connect unanswered, reading everything ends on the port message.
            afficheur.Muet = True
            Messages.Clear()
            Saisie = "muetlu1"
            Cliquer(menu.uploadbutontot)
            Assert.Contains("Veuillez vérifier que le port sélectionné est disponible", Messages)
            afficheur.Muet = False
            Messages.Clear()
            ' A later read of the current page reaches band 8 of page 1 without the port message,
            ' which shows the failed read left the port usable.
            Cliquer(menu.uploadbuton)
            Assert.Contains("trame__01r80", afficheur.Recus)
            Assert.DoesNotContain("Veuillez vérifier que le port sélectionné est disponible", Messages)
            Sur(Sub() menu.Hide())
        End Using
    End Sub

End Class
