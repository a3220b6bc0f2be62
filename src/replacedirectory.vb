' A dialog that creates a new configuration folder by copying a fixed set of template files into a
' folder named after the text in nomconfig, or sends the user back to the nouvconf form.
' Button1_Click builds every path from one base folder under C:\, creates the target folder,
' copies each template in turn, then hides this form and shows a new Menu_General. Button2_Click
' skips all file work and only swaps this form for a new nouvconf. Both handlers leave this
' instance hidden, not closed, so it stays alive after the switch.
Partial Public Class replacedirectory
    Inherits System.Windows.Forms.Form

#Region " Code généré par le Concepteur Windows Form "

    ''' <summary>
    ''' InitializeComponent must run before any handler, because both handlers read controls it
    ''' creates, such as nomconfig.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

#End Region


    ''' <summary>
    ''' Runs all its steps in one sequence with no error handling, so the first exception aborts
    ''' everything after it, including the confirmation and the form switch.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim repertoire As String 'répertoire de config par défaut
        Dim doss As String 'variable pour retrouver le dossier program files et program files (x86)
        Dim repconf As String 'répertoire de configuration
        Dim dossmod As String 'répertoire des fichiers modèles pour la création du dossier de configuration
        Dim test As String 'test si fenêtre fichier est ouverte
        doss = "Program Files"
        Dim doss86 As String = "Program Files"
        Dim systeme As String
        ' OSVersion.ToString gives text such as "Microsoft Windows NT 5.1.2600 Service Pack 3",
        ' whose first 24 characters are compared below.
        systeme = System.Environment.OSVersion.ToString()
        ' Mid$ is 1-based, so this takes characters 1 to 24. A 5.1 system keeps doss, and any
        ' other version takes doss86. Both start as "Program Files", so the folder is "Program
        ' Files" either way.
        If Mid$(systeme, 1, 24) = "Microsoft Windows NT 5.1" Then
            doss = doss
            'xp
        Else
            doss = doss86
            'seven
        End If
        'on copie le dossier de configuration par défaut dans le nouveau répertoire
        Dim repld As New nouvconf
        ' Reads nomconfig from a new nouvconf instance, which is separate from any nouvconf form
        ' already on screen. The target folder below uses this form's own nomconfig instead.
        test = repld.nomconfig.Text
        ' The application base folder, so C:\Program Files\MELBENOR\SolriRen\ after the branch
        ' above.
        repertoire = "C:\" + doss + "\MELBENOR\SolriRen\"
        ' The templates come from the New subfolder of that base, and the trailing backslash lets
        ' file names be appended directly.
        dossmod = "C:\" + doss + "\MELBENOR\SolriRen\New\"
        ' Example: with nomconfig "Salle1" this gives "C:\Program
        ' Files\MELBENOR\SolriRen\Salle1", and each file goes to "...\Salle1\0.bmp". If
        ' nomconfig is empty, the path is the SolriRen base folder itself.
        repconf = "C:\" + doss + "\MELBENOR\SolriRen\" + Me.nomconfig.Text
        ' CreateDirectory also creates any missing parent folders and does nothing if the folder
        ' already exists. Reusing a name therefore copies into the existing folder.
        System.IO.Directory.CreateDirectory(repconf)
        ' Each template is copied under its same name. FileCopy throws if a source file is
        ' missing, and files copied before the failure are left in place.
        FileCopy(dossmod + "0.bmp", repconf + "\0.bmp")
        FileCopy(dossmod + "Texte1.bmp", repconf + "\Texte1.bmp")
        FileCopy(dossmod + "Texte1+.bmp", repconf + "\Texte1+.bmp")
        FileCopy(dossmod + "Texte2.bmp", repconf + "\Texte2.bmp")
        FileCopy(dossmod + "Texte2+.bmp", repconf + "\Texte2+.bmp")
        FileCopy(dossmod + "Texte3.bmp", repconf + "\Texte3.bmp")
        FileCopy(dossmod + "Texte3+.bmp", repconf + "\Texte3+.bmp")
        FileCopy(dossmod + "Texte4.bmp", repconf + "\Texte4.bmp")
        FileCopy(dossmod + "Texte4+.bmp", repconf + "\Texte4+.bmp")
        FileCopy(dossmod + "Texte5.bmp", repconf + "\Texte5.bmp")
        FileCopy(dossmod + "Texte5+.bmp", repconf + "\Texte5+.bmp")
        FileCopy(dossmod + "Texte6.bmp", repconf + "\Texte6.bmp")
        FileCopy(dossmod + "Texte6+.bmp", repconf + "\Texte6+.bmp")
        FileCopy(dossmod + "Texte7.bmp", repconf + "\Texte7.bmp")
        FileCopy(dossmod + "Texte7+.bmp", repconf + "\Texte7+.bmp")
        FileCopy(dossmod + "Texte8.bmp", repconf + "\Texte8.bmp")
        FileCopy(dossmod + "Texte8+.bmp", repconf + "\Texte8+.bmp")
        FileCopy(dossmod + "Texte9.bmp", repconf + "\Texte9.bmp")
        FileCopy(dossmod + "Texte9+.bmp", repconf + "\Texte9+.bmp")
        FileCopy(dossmod + "Texte10.bmp", repconf + "\Texte10.bmp")
        FileCopy(dossmod + "Texte10+.bmp", repconf + "\Texte10+.bmp")
        FileCopy(dossmod + "Texte11.bmp", repconf + "\Texte11.bmp")
        FileCopy(dossmod + "Texte11+.bmp", repconf + "\Texte11+.bmp")
        FileCopy(dossmod + "Texte12.bmp", repconf + "\Texte12.bmp")
        FileCopy(dossmod + "Texte12+.bmp", repconf + "\Texte12+.bmp")
        FileCopy(dossmod + "Texte13.bmp", repconf + "\Texte13.bmp")
        FileCopy(dossmod + "Texte13+.bmp", repconf + "\Texte13+.bmp")
        FileCopy(dossmod + "Texte14.bmp", repconf + "\Texte14.bmp")
        FileCopy(dossmod + "Texte14+.bmp", repconf + "\Texte14+.bmp")
        FileCopy(dossmod + "Texte15.bmp", repconf + "\Texte15.bmp")
        FileCopy(dossmod + "Texte15+.bmp", repconf + "\Texte15+.bmp")
        FileCopy(dossmod + "Texte16.bmp", repconf + "\Texte16.bmp")
        FileCopy(dossmod + "Texte16+.bmp", repconf + "\Texte16+.bmp")
        FileCopy(dossmod + "Texte17.bmp", repconf + "\Texte17.bmp")
        FileCopy(dossmod + "Texte17+.bmp", repconf + "\Texte17+.bmp")
        FileCopy(dossmod + "Texte18.bmp", repconf + "\Texte18.bmp")
        FileCopy(dossmod + "Texte18+.bmp", repconf + "\Texte18+.bmp")
        FileCopy(dossmod + "Texte19.bmp", repconf + "\Texte19.bmp")
        FileCopy(dossmod + "Texte19+.bmp", repconf + "\Texte19+.bmp")
        ' The list jumps from Texte19 to Texte21, so the copied set is only the names written
        ' here, and the New folder must hold every one of them.
        FileCopy(dossmod + "Texte21.bmp", repconf + "\Texte21.bmp")
        FileCopy(dossmod + "Texte21+.bmp", repconf + "\Texte21+.bmp")
        FileCopy(dossmod + "Texte22.bmp", repconf + "\Texte22.bmp")
        FileCopy(dossmod + "Texte22+.bmp", repconf + "\Texte22+.bmp")
        FileCopy(dossmod + "Texte23.bmp", repconf + "\Texte23.bmp")
        FileCopy(dossmod + "Texte23+.bmp", repconf + "\Texte23+.bmp")
        FileCopy(dossmod + "Texte24.bmp", repconf + "\Texte24.bmp")
        FileCopy(dossmod + "Texte24+.bmp", repconf + "\Texte24+.bmp")
        FileCopy(dossmod + "Texte25.bmp", repconf + "\Texte25.bmp")
        FileCopy(dossmod + "Texte25+.bmp", repconf + "\Texte25+.bmp")
        FileCopy(dossmod + "Texte26.bmp", repconf + "\Texte26.bmp")
        FileCopy(dossmod + "Texte26+.bmp", repconf + "\Texte26+.bmp")
        FileCopy(dossmod + "Texte27.bmp", repconf + "\Texte27.bmp")
        FileCopy(dossmod + "Texte27+.bmp", repconf + "\Texte27+.bmp")
        FileCopy(dossmod + "Texte28.bmp", repconf + "\Texte28.bmp")
        FileCopy(dossmod + "Texte28+.bmp", repconf + "\Texte28+.bmp")
        FileCopy(dossmod + "Texte29.bmp", repconf + "\Texte29.bmp")
        FileCopy(dossmod + "Texte29+.bmp", repconf + "\Texte29+.bmp")
        FileCopy(dossmod + "Texte30.bmp", repconf + "\Texte30.bmp")
        FileCopy(dossmod + "Texte30+.bmp", repconf + "\Texte30+.bmp")
        FileCopy(dossmod + "Texte31.bmp", repconf + "\Texte31.bmp")
        FileCopy(dossmod + "Texte31+.bmp", repconf + "\Texte31+.bmp")
        FileCopy(dossmod + "Texte32.bmp", repconf + "\Texte32.bmp")
        FileCopy(dossmod + "Texte32+.bmp", repconf + "\Texte32+.bmp")
        FileCopy(dossmod + "Texte33.bmp", repconf + "\Texte33.bmp")
        FileCopy(dossmod + "Texte33+.bmp", repconf + "\Texte33+.bmp")
        FileCopy(dossmod + "Texte34.bmp", repconf + "\Texte34.bmp")
        FileCopy(dossmod + "Texte34+.bmp", repconf + "\Texte34+.bmp")
        FileCopy(dossmod + "Texte35.bmp", repconf + "\Texte35.bmp")
        FileCopy(dossmod + "Texte35+.bmp", repconf + "\Texte35+.bmp")
        FileCopy(dossmod + "Texte36.bmp", repconf + "\Texte36.bmp")
        FileCopy(dossmod + "Texte36+.bmp", repconf + "\Texte36+.bmp")
        FileCopy(dossmod + "Texte37.bmp", repconf + "\Texte37.bmp")
        FileCopy(dossmod + "Texte37+.bmp", repconf + "\Texte37+.bmp")
        FileCopy(dossmod + "Texte38.bmp", repconf + "\Texte38.bmp")
        FileCopy(dossmod + "Texte38+.bmp", repconf + "\Texte38+.bmp")
        FileCopy(dossmod + "Texte39.bmp", repconf + "\Texte39.bmp")
        FileCopy(dossmod + "Texte39+.bmp", repconf + "\Texte39+.bmp")
        ' Texte70 and its + variant follow Texte39, and the numbered images after them are not
        ' consecutive: 40, 41, 44–48, 51, 56 and 71–77. Each has a + twin.
        FileCopy(dossmod + "Texte70.bmp", repconf + "\Texte70.bmp")
        FileCopy(dossmod + "Texte70+.bmp", repconf + "\Texte70+.bmp")
        FileCopy(dossmod + "40.bmp", repconf + "\40.bmp")
        FileCopy(dossmod + "40+.bmp", repconf + "\40+.bmp")
        FileCopy(dossmod + "41.bmp", repconf + "\41.bmp")
        FileCopy(dossmod + "41+.bmp", repconf + "\41+.bmp")
        FileCopy(dossmod + "44.bmp", repconf + "\44.bmp")
        FileCopy(dossmod + "44.bmp", repconf + "\44.bmp")
        FileCopy(dossmod + "44+.bmp", repconf + "\44+.bmp")
        FileCopy(dossmod + "45.bmp", repconf + "\45.bmp")
        FileCopy(dossmod + "45+.bmp", repconf + "\45+.bmp")
        FileCopy(dossmod + "46.bmp", repconf + "\46.bmp")
        FileCopy(dossmod + "46+.bmp", repconf + "\46+.bmp")
        FileCopy(dossmod + "47.bmp", repconf + "\47.bmp")
        FileCopy(dossmod + "47+.bmp", repconf + "\47+.bmp")
        FileCopy(dossmod + "48.bmp", repconf + "\48.bmp")
        FileCopy(dossmod + "48+.bmp", repconf + "\48+.bmp")
        FileCopy(dossmod + "51.bmp", repconf + "\51.bmp")
        FileCopy(dossmod + "51+.bmp", repconf + "\51+.bmp")
        FileCopy(dossmod + "56.bmp", repconf + "\56.bmp")
        FileCopy(dossmod + "56+.bmp", repconf + "\56+.bmp")
        FileCopy(dossmod + "71.bmp", repconf + "\71.bmp")
        FileCopy(dossmod + "71+.bmp", repconf + "\71+.bmp")
        FileCopy(dossmod + "72.bmp", repconf + "\72.bmp")
        FileCopy(dossmod + "72+.bmp", repconf + "\72+.bmp")
        FileCopy(dossmod + "73.bmp", repconf + "\73.bmp")
        FileCopy(dossmod + "73+.bmp", repconf + "\73+.bmp")
        FileCopy(dossmod + "74.bmp", repconf + "\74.bmp")
        FileCopy(dossmod + "74+.bmp", repconf + "\74+.bmp")
        FileCopy(dossmod + "75.bmp", repconf + "\75.bmp")
        FileCopy(dossmod + "75+.bmp", repconf + "\75+.bmp")
        FileCopy(dossmod + "76.bmp", repconf + "\76.bmp")
        FileCopy(dossmod + "76+.bmp", repconf + "\76+.bmp")
        FileCopy(dossmod + "77.bmp", repconf + "\77.bmp")
        FileCopy(dossmod + "77+.bmp", repconf + "\77+.bmp")
        ' The ini file is copied last, so a folder that holds it received every bitmap above.
        FileCopy(dossmod + "SolriRen.ini", repconf + "\SolriRen.ini")
        ' Reached only when every copy succeeded, since any failed copy throws before this line.
        MsgBox("Dossier de configuration créé")
        ' A fresh Menu_General is created each time instead of reusing an existing one. It appears
        ' only after this form is hidden.
        Dim chronoconf As New Menu_General
        Me.Visible = False
        chronoconf.Visible = True
    End Sub

    ''' <summary>
    ''' Returns to a new nouvconf without creating a folder or copying anything, and hides this form
    ''' rather than closing it.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim chronoconf As New nouvconf
        Me.Visible = False
        chronoconf.Visible = True
    End Sub

End Class
