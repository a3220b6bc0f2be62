Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's windows on one STA thread with its message loop, as the program does,
''' answers its modal boxes from a timer and reaches its windows and controls. The install root
''' is the shipped one, copied under DRIVE_C, and is the working directory.
''' </summary>
Public Module Ecran

    Public ReadOnly Racine As String
    Public ReadOnly RacineWindows As String = "C:\Program Files\MELBENOR\SolriRen"
    ''' <summary>The texts of the message boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>What is typed into the next InputBox.</summary>
    Public Saisie As String = ""
    Private porteur As Form

    Sub New()
        Racine = Path.Combine(Environment.GetEnvironmentVariable("DRIVE_C"), "Program Files", "MELBENOR", "SolriRen")
        If Directory.Exists(Racine) Then Directory.Delete(Racine, True)
        Dim modele As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "install"))
        CopierDossier(modele, Racine)
        Directory.SetCurrentDirectory(Racine)
        ' The thread touches no member of this module before it is initialised.
        Dim pret As New ManualResetEvent(False)
        Dim cree As Form = Nothing
        Dim fil As New Thread(Sub()
                                  cree = New Form()
                                  Dim poignee As IntPtr = cree.Handle
                                  Dim minuterie As New System.Windows.Forms.Timer With {.Interval = 50}
                                  AddHandler minuterie.Tick, AddressOf Repondre
                                  minuterie.Start()
                                  pret.Set()
                                  Application.Run()
                              End Sub)
        fil.SetApartmentState(ApartmentState.STA)
        fil.IsBackground = True
        fil.Start()
        pret.WaitOne()
        porteur = cree
    End Sub

    Public Sub CopierDossier(ByVal source As String, ByVal cible As String)
        Directory.CreateDirectory(cible)
        For Each fichier As String In Directory.GetFiles(source)
            File.Copy(fichier, Path.Combine(cible, Path.GetFileName(fichier)), True)
        Next
        For Each dossier As String In Directory.GetDirectories(source)
            CopierDossier(dossier, Path.Combine(cible, Path.GetFileName(dossier)))
        Next
    End Sub

    ''' <summary>A configuration folder made from the template, as nouvconf makes it.</summary>
    Public Function NouvelleConfig(ByVal nom As String) As String
        Dim dossier As String = Path.Combine(Racine, nom)
        If Directory.Exists(dossier) Then Directory.Delete(dossier, True)
        CopierDossier(Path.Combine(Racine, "New"), dossier)
        Return dossier
    End Function

    ''' <summary>A configuration from the template whose given pages are bitmap pages.</summary>
    Public Function Config(ByVal nom As String, ParamArray pagesB As Integer()) As String
        Dim dossier As String = NouvelleConfig(nom)
        For Each page As Integer In pagesB
            SolriRen.RVProc.Put_Private_Profile_String("Image" & page, "ImageType", "B", RacineWindows & "\" & nom & "\SolriRen.ini")
        Next
        Return dossier
    End Function

    ''' <summary>Runs action on the windows' thread and waits for it.</summary>
    Public Sub Sur(ByVal action As Action)
        porteur.Invoke(action)
    End Sub

    Public Function Sur(Of T)(ByVal fonction As Func(Of T)) As T
        Return CType(porteur.Invoke(fonction), T)
    End Function

    ''' <summary>Lets the windows' thread handle what is pending.</summary>
    Public Sub Attendre(Optional ByVal ms As Integer = 300)
        Thread.Sleep(ms)
        Sur(Sub() Application.DoEvents())
    End Sub

    ''' <summary>The visible window of type T shown last.</summary>
    Public Function Fenetre(Of T As Form)() As T
        Return Sur(Function() Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) f.Visible))
    End Function

    ''' <summary>Moves the trackbar to a page, as the user drags it.</summary>
    Public Sub Aller(ByVal menu As SolriRen.Menu_General, ByVal page As Integer)
        Sur(Sub() menu.ascenseur.Value = page)
        Evenement(menu.ascenseur, "OnScroll", EventArgs.Empty)
        Attendre()
    End Sub

    Public Sub Cliquer(ByVal bouton As Button)
        Sur(Sub() bouton.PerformClick())
    End Sub

    Public Sub Cliquer(ByVal menu As MenuItem)
        Sur(Sub() menu.PerformClick())
    End Sub

    ''' <summary>Raises a protected On... event method of a control, as Windows does.</summary>
    Public Sub Evenement(ByVal controle As Control, ByVal nom As String, ByVal args As EventArgs)
        Sur(Sub() controle.GetType().GetMethod(nom, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(controle, {args}))
    End Sub

    ''' <summary>Drags the mouse on a control from one point to another, button held.</summary>
    Public Sub Glisser(ByVal controle As Control, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Sur(Sub() controle.Capture = True)
        Evenement(controle, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x1, y1, 0))
        For etape As Integer = 1 To 10
            Evenement(controle, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, x1 + (x2 - x1) * etape \ 10, y1 + (y2 - y1) * etape \ 10, 0))
        Next
        Evenement(controle, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, x2, y2, 0))
        Sur(Sub() controle.Capture = False)
    End Sub

    ''' <summary>
    ''' The main window on page 1 of a configuration, opened through Ouvrir and configuration as
    ''' the user does.
    ''' </summary>
    Public Function Ouvrir(ByVal nom As String) As SolriRen.Menu_General
        Dim depart As SolriRen.Menu_General = Sur(Function() New SolriRen.Menu_General)
        Sur(Sub() depart.Show())
        Cliquer(depart.openbuton)
        Dim choix As SolriRen.configuration = Fenetre(Of SolriRen.configuration)()
        Sur(Sub() choix.config.Text = RacineWindows & "\" & nom)
        Cliquer(choix.OKbuton)
        Attendre()
        Return Fenetre(Of SolriRen.Menu_General)()
    End Function

    ''' <summary>The pixels of a bitmap file, read without keeping the file open.</summary>
    Public Function LireImage(ByVal chemin As String) As Bitmap
        Using flux As New MemoryStream(File.ReadAllBytes(chemin)), image As New Bitmap(flux)
            Return New Bitmap(image)
        End Using
    End Function

    Public Function Sombre(ByVal image As Bitmap, ByVal x As Integer, ByVal y As Integer) As Boolean
        Return image.GetPixel(x, y).GetBrightness() < 0.5
    End Function

    Public Function Ini(ByVal fichier As String, ByVal section As String, ByVal cle As String) As String
        Dim valeur As String = Nothing
        SolriRen.RVProc.Get_Private_Profile_String(section, cle, "", valeur, fichier)
        Return valeur
    End Function

    ''' <summary>
    ''' Answers the modal boxes: a message box is read and closed, an InputBox gets Saisie and OK.
    ''' </summary>
    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each boite As Form In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Visible AndAlso f.Modal).ToList()
            Dim texte As FieldInfo = boite.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim saisieBoite As TextBox = boite.Controls.OfType(Of TextBox)().FirstOrDefault()
            If texte IsNot Nothing Then
                SyncLock Messages
                    Messages.Add(CStr(texte.GetValue(boite)))
                End SyncLock
                boite.Close()
            ElseIf saisieBoite IsNot Nothing Then
                saisieBoite.Text = Saisie
                boite.DialogResult = DialogResult.OK
            End If
        Next
    End Sub

End Module
