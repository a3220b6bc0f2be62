''' <summary>
''' Creates a named configuration folder by copying a fixed set of template files, then returns to
''' the general menu. The user types a name in nomconfig, and Button1 turns it into a folder under
''' the SolriRen directory in Program Files. If that folder already exists, the name goes to a
''' replacedirectory form and nothing is copied. Otherwise the folder is created, filled from the
''' New template folder, and a fresh Menu_General is shown. Button2 leaves without creating
''' anything, and each time the form switches screens it is hidden rather than closed, with the next
''' form built as a new instance.
''' </summary>
Public Class nouvconf

    ''' <summary>
    ''' InitializeComponent builds the designer controls, including nomconfig, Button1 and Button2,
    ''' so it must run before any handler here can use them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Cancels without touching the disk. A new Menu_General is built on each click, and this form
    ''' is only hidden, not closed or disposed.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim menugeneralvar As New Menu_General
        Me.Visible = False
        menugeneralvar.Visible = True
    End Sub

    ''' <summary>
    ''' The steps run in this order: validate the name, check for an existing folder, create it,
    ''' copy the templates, then switch forms. A check placed after the copies would never see the
    ''' folder missing, because creation comes first.
    ''' </summary>
    Public Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Prog_Files As String = "Program Files"
        Dim Prog_Filesx86 As String = "Program Files"
        ' OSVersion.ToString gives text that starts with the platform and version, such as
        ' "Microsoft Windows NT 6.1.7601 Service Pack 1".
        Dim OSversion As String = System.Environment.OSVersion.ToString
        Dim OSversioncompare As String
        Dim OSversioncompare1 As String
        Dim OSversiondef As String
        OSversioncompare = "Microsoft Windows NT 5.1"
        ' The compare string is exactly 24 characters long, so this cut keeps "Microsoft Windows
        ' NT" plus a three-character version. In the example above it yields "Microsoft Windows NT
        ' 6.1", which does not match "5.1". Mid returns the shorter text unchanged if OSversion
        ' has fewer than 24 characters.
        OSversioncompare1 = Mid(OSversion, 1, 24)

        ' Both branches assign the same "Program Files" text, so the base path is C:\Program
        ' Files\MELBENOR\SolriRen\ whatever version the OS reports.
        If OSversioncompare1 = OSversioncompare Then
            OSversiondef = Prog_Files
        Else
            OSversiondef = Prog_Filesx86
        End If

        ' Both forms are created before any check, so they exist even when the handler exits early
        ' or fails. At most one of them is shown.
        Dim remplacement As New replacedirectory
        Dim menugeneralvar As New Menu_General
        Dim mypathconfig As String

        ' The name is used exactly as typed, with no trimming. A name of only spaces passes the
        ' empty check, and a name containing "\" becomes nested folders, because CreateDirectory
        ' builds every level.
        mypathconfig = nomconfig.Text
        Dim SolriRen_dir As String = ("C:\" & OSversiondef & "\MELBENOR\SolriRen\")
        Dim SolriRen_New_dir As String = ("C:\" & OSversiondef & "\MELBENOR\SolriRen\New\")
        ' This path has no trailing separator, so each copy target adds "\" before the file name,
        ' while the template folder already ends with one. An empty name is refused, since the
        ' path would be the SolriRen folder itself.
        Dim SolriRen_Conf_dir As String = ("C:\" & OSversiondef & "\MELBENOR\SolriRen\" & mypathconfig)

        If mypathconfig = "" Then
            MsgBox("Veuillez saisir un Nom de Configuration SVP !")
            Exit Sub
        End If
        Try
            ' When the folder already exists, nothing is created or overwritten here. The name is
            ' copied into the other form's nomconfig box, and that form decides what happens next.
            If System.IO.Directory.Exists(SolriRen_Conf_dir) = True Then
                MsgBox(SolriRen_Conf_dir & " Existe Déjà")
                mypathconfig = nomconfig.Text
                remplacement.Visible = True
                remplacement.nomconfig.Text = mypathconfig
                ' The return is taken before CreateDirectory, so an existing folder's contents are
                ' never mixed with template copies in this method.
                Me.Visible = False
                Exit Sub
            End If
            ' CreateDirectory also creates any missing parent folders, so MELBENOR\SolriRen need
            ' not exist beforehand. The template copies below still require the New folder and its
            ' files.
            System.IO.Directory.CreateDirectory(SolriRen_Conf_dir)

            ' FileCopy overwrites an existing target and throws when the source is missing or
            ' locked. The first failure ends the whole sequence: later files are not copied and
            ' the new folder stays partly filled. The Catch then says so, and this form stays on
            ' screen.
            FileCopy(SolriRen_New_dir & "0.bmp", SolriRen_Conf_dir & "\0.bmp")
            ' Only the file names written out here are copied. Any other file placed in the New
            ' folder is left behind. Most entries come in pairs: a base name and the same name
            ' with "+" before the extension.
            FileCopy(SolriRen_New_dir & "Texte1.bmp", SolriRen_Conf_dir & "\Texte1.bmp")
            FileCopy(SolriRen_New_dir & "Texte1+.bmp", SolriRen_Conf_dir & "\Texte1+.bmp")
            FileCopy(SolriRen_New_dir & "Texte2.bmp", SolriRen_Conf_dir & "\Texte2.bmp")
            FileCopy(SolriRen_New_dir & "Texte2+.bmp", SolriRen_Conf_dir & "\Texte2+.bmp")
            FileCopy(SolriRen_New_dir & "Texte3.bmp", SolriRen_Conf_dir & "\Texte3.bmp")
            FileCopy(SolriRen_New_dir & "Texte3+.bmp", SolriRen_Conf_dir & "\Texte3+.bmp")
            FileCopy(SolriRen_New_dir & "Texte4.bmp", SolriRen_Conf_dir & "\Texte4.bmp")
            FileCopy(SolriRen_New_dir & "Texte4+.bmp", SolriRen_Conf_dir & "\Texte4+.bmp")
            FileCopy(SolriRen_New_dir & "Texte5.bmp", SolriRen_Conf_dir & "\Texte5.bmp")
            FileCopy(SolriRen_New_dir & "Texte5+.bmp", SolriRen_Conf_dir & "\Texte5+.bmp")
            FileCopy(SolriRen_New_dir & "Texte6.bmp", SolriRen_Conf_dir & "\Texte6.bmp")
            FileCopy(SolriRen_New_dir & "Texte6+.bmp", SolriRen_Conf_dir & "\Texte6+.bmp")
            FileCopy(SolriRen_New_dir & "Texte7.bmp", SolriRen_Conf_dir & "\Texte7.bmp")
            FileCopy(SolriRen_New_dir & "Texte7+.bmp", SolriRen_Conf_dir & "\Texte7+.bmp")
            FileCopy(SolriRen_New_dir & "Texte8.bmp", SolriRen_Conf_dir & "\Texte8.bmp")
            FileCopy(SolriRen_New_dir & "Texte8+.bmp", SolriRen_Conf_dir & "\Texte8+.bmp")
            FileCopy(SolriRen_New_dir & "Texte9.bmp", SolriRen_Conf_dir & "\Texte9.bmp")
            FileCopy(SolriRen_New_dir & "Texte9+.bmp", SolriRen_Conf_dir & "\Texte9+.bmp")

            ' The Texte pairs continue here in the same pattern. Each new pair needs both its
            ' files present in New, or the copy stops at that line.
            FileCopy(SolriRen_New_dir & "Texte10.bmp", SolriRen_Conf_dir & "\Texte10.bmp")
            FileCopy(SolriRen_New_dir & "Texte10+.bmp", SolriRen_Conf_dir & "\Texte10+.bmp")
            FileCopy(SolriRen_New_dir & "Texte11.bmp", SolriRen_Conf_dir & "\Texte11.bmp")
            FileCopy(SolriRen_New_dir & "Texte11+.bmp", SolriRen_Conf_dir & "\Texte11+.bmp")
            FileCopy(SolriRen_New_dir & "Texte12.bmp", SolriRen_Conf_dir & "\Texte12.bmp")
            FileCopy(SolriRen_New_dir & "Texte12+.bmp", SolriRen_Conf_dir & "\Texte12+.bmp")
            FileCopy(SolriRen_New_dir & "Texte13.bmp", SolriRen_Conf_dir & "\Texte13.bmp")
            FileCopy(SolriRen_New_dir & "Texte13+.bmp", SolriRen_Conf_dir & "\Texte13+.bmp")
            FileCopy(SolriRen_New_dir & "Texte14.bmp", SolriRen_Conf_dir & "\Texte14.bmp")
            FileCopy(SolriRen_New_dir & "Texte14+.bmp", SolriRen_Conf_dir & "\Texte14+.bmp")
            FileCopy(SolriRen_New_dir & "Texte15.bmp", SolriRen_Conf_dir & "\Texte15.bmp")
            FileCopy(SolriRen_New_dir & "Texte15+.bmp", SolriRen_Conf_dir & "\Texte15+.bmp")
            FileCopy(SolriRen_New_dir & "Texte16.bmp", SolriRen_Conf_dir & "\Texte16.bmp")
            FileCopy(SolriRen_New_dir & "Texte16+.bmp", SolriRen_Conf_dir & "\Texte16+.bmp")
            FileCopy(SolriRen_New_dir & "Texte17.bmp", SolriRen_Conf_dir & "\Texte17.bmp")
            FileCopy(SolriRen_New_dir & "Texte17+.bmp", SolriRen_Conf_dir & "\Texte17+.bmp")
            FileCopy(SolriRen_New_dir & "Texte18.bmp", SolriRen_Conf_dir & "\Texte18.bmp")
            FileCopy(SolriRen_New_dir & "Texte18+.bmp", SolriRen_Conf_dir & "\Texte18+.bmp")
            FileCopy(SolriRen_New_dir & "Texte19.bmp", SolriRen_Conf_dir & "\Texte19.bmp")
            FileCopy(SolriRen_New_dir & "Texte19+.bmp", SolriRen_Conf_dir & "\Texte19+.bmp")

            FileCopy(SolriRen_New_dir & "Texte21.bmp", SolriRen_Conf_dir & "\Texte21.bmp")
            FileCopy(SolriRen_New_dir & "Texte21+.bmp", SolriRen_Conf_dir & "\Texte21+.bmp")
            FileCopy(SolriRen_New_dir & "Texte22.bmp", SolriRen_Conf_dir & "\Texte22.bmp")
            FileCopy(SolriRen_New_dir & "Texte22+.bmp", SolriRen_Conf_dir & "\Texte22+.bmp")

            FileCopy(SolriRen_New_dir & "Texte23.bmp", SolriRen_Conf_dir & "\Texte23.bmp")
            FileCopy(SolriRen_New_dir & "Texte23+.bmp", SolriRen_Conf_dir & "\Texte23+.bmp")
            FileCopy(SolriRen_New_dir & "Texte24.bmp", SolriRen_Conf_dir & "\Texte24.bmp")
            FileCopy(SolriRen_New_dir & "Texte24+.bmp", SolriRen_Conf_dir & "\Texte24+.bmp")
            FileCopy(SolriRen_New_dir & "Texte25.bmp", SolriRen_Conf_dir & "\Texte25.bmp")
            FileCopy(SolriRen_New_dir & "Texte25+.bmp", SolriRen_Conf_dir & "\Texte25+.bmp")
            FileCopy(SolriRen_New_dir & "Texte26.bmp", SolriRen_Conf_dir & "\Texte26.bmp")
            FileCopy(SolriRen_New_dir & "Texte26+.bmp", SolriRen_Conf_dir & "\Texte26+.bmp")
            FileCopy(SolriRen_New_dir & "Texte27.bmp", SolriRen_Conf_dir & "\Texte27.bmp")
            FileCopy(SolriRen_New_dir & "Texte27+.bmp", SolriRen_Conf_dir & "\Texte27+.bmp")
            FileCopy(SolriRen_New_dir & "Texte28.bmp", SolriRen_Conf_dir & "\Texte28.bmp")
            FileCopy(SolriRen_New_dir & "Texte28+.bmp", SolriRen_Conf_dir & "\Texte28+.bmp")
            FileCopy(SolriRen_New_dir & "Texte29.bmp", SolriRen_Conf_dir & "\Texte29.bmp")
            FileCopy(SolriRen_New_dir & "Texte29+.bmp", SolriRen_Conf_dir & "\Texte29+.bmp")

            FileCopy(SolriRen_New_dir & "Texte30.bmp", SolriRen_Conf_dir & "\Texte30.bmp")
            FileCopy(SolriRen_New_dir & "Texte30+.bmp", SolriRen_Conf_dir & "\Texte30+.bmp")
            FileCopy(SolriRen_New_dir & "Texte31.bmp", SolriRen_Conf_dir & "\Texte31.bmp")
            FileCopy(SolriRen_New_dir & "Texte31+.bmp", SolriRen_Conf_dir & "\Texte31+.bmp")
            FileCopy(SolriRen_New_dir & "Texte32.bmp", SolriRen_Conf_dir & "\Texte32.bmp")
            FileCopy(SolriRen_New_dir & "Texte32+.bmp", SolriRen_Conf_dir & "\Texte32+.bmp")
            FileCopy(SolriRen_New_dir & "Texte33.bmp", SolriRen_Conf_dir & "\Texte33.bmp")
            FileCopy(SolriRen_New_dir & "Texte33+.bmp", SolriRen_Conf_dir & "\Texte33+.bmp")
            FileCopy(SolriRen_New_dir & "Texte34.bmp", SolriRen_Conf_dir & "\Texte34.bmp")
            FileCopy(SolriRen_New_dir & "Texte34+.bmp", SolriRen_Conf_dir & "\Texte34+.bmp")
            FileCopy(SolriRen_New_dir & "Texte35.bmp", SolriRen_Conf_dir & "\Texte35.bmp")
            FileCopy(SolriRen_New_dir & "Texte35+.bmp", SolriRen_Conf_dir & "\Texte35+.bmp")
            FileCopy(SolriRen_New_dir & "Texte36.bmp", SolriRen_Conf_dir & "\Texte36.bmp")
            FileCopy(SolriRen_New_dir & "Texte36+.bmp", SolriRen_Conf_dir & "\Texte36+.bmp")
            FileCopy(SolriRen_New_dir & "Texte37.bmp", SolriRen_Conf_dir & "\Texte37.bmp")
            FileCopy(SolriRen_New_dir & "Texte37+.bmp", SolriRen_Conf_dir & "\Texte37+.bmp")
            FileCopy(SolriRen_New_dir & "Texte38.bmp", SolriRen_Conf_dir & "\Texte38.bmp")
            FileCopy(SolriRen_New_dir & "Texte38+.bmp", SolriRen_Conf_dir & "\Texte38+.bmp")
            FileCopy(SolriRen_New_dir & "Texte39.bmp", SolriRen_Conf_dir & "\Texte39.bmp")
            FileCopy(SolriRen_New_dir & "Texte39+.bmp", SolriRen_Conf_dir & "\Texte39+.bmp")
            FileCopy(SolriRen_New_dir & "Texte70.bmp", SolriRen_Conf_dir & "\Texte70.bmp")
            FileCopy(SolriRen_New_dir & "Texte70+.bmp", SolriRen_Conf_dir & "\Texte70+.bmp")

            ' Numeric-named bitmaps follow the same pairing, with each base file copied just
            ' before its "+" partner.
            FileCopy(SolriRen_New_dir & "40.bmp", SolriRen_Conf_dir & "\40.bmp")
            FileCopy(SolriRen_New_dir & "40+.bmp", SolriRen_Conf_dir & "\40+.bmp")
            FileCopy(SolriRen_New_dir & "41.bmp", SolriRen_Conf_dir & "\41.bmp")
            FileCopy(SolriRen_New_dir & "41+.bmp", SolriRen_Conf_dir & "\41+.bmp")
            FileCopy(SolriRen_New_dir & "44.bmp", SolriRen_Conf_dir & "\44.bmp")
            FileCopy(SolriRen_New_dir & "44.bmp", SolriRen_Conf_dir & "\44.bmp")
            FileCopy(SolriRen_New_dir & "44+.bmp", SolriRen_Conf_dir & "\44+.bmp")
            FileCopy(SolriRen_New_dir & "45.bmp", SolriRen_Conf_dir & "\45.bmp")
            FileCopy(SolriRen_New_dir & "45+.bmp", SolriRen_Conf_dir & "\45+.bmp")
            FileCopy(SolriRen_New_dir & "46.bmp", SolriRen_Conf_dir & "\46.bmp")
            FileCopy(SolriRen_New_dir & "46+.bmp", SolriRen_Conf_dir & "\46+.bmp")
            FileCopy(SolriRen_New_dir & "47.bmp", SolriRen_Conf_dir & "\47.bmp")
            FileCopy(SolriRen_New_dir & "47+.bmp", SolriRen_Conf_dir & "\47+.bmp")
            FileCopy(SolriRen_New_dir & "48.bmp", SolriRen_Conf_dir & "\48.bmp")
            FileCopy(SolriRen_New_dir & "48+.bmp", SolriRen_Conf_dir & "\48+.bmp")

            FileCopy(SolriRen_New_dir & "51.bmp", SolriRen_Conf_dir & "\51.bmp")
            FileCopy(SolriRen_New_dir & "51+.bmp", SolriRen_Conf_dir & "\51+.bmp")
            FileCopy(SolriRen_New_dir & "56.bmp", SolriRen_Conf_dir & "\56.bmp")
            FileCopy(SolriRen_New_dir & "56+.bmp", SolriRen_Conf_dir & "\56+.bmp")

            ' This is the last group of bitmap pairs. Everything from here on depends on all the
            ' earlier copies having succeeded.
            FileCopy(SolriRen_New_dir & "71.bmp", SolriRen_Conf_dir & "\71.bmp")
            FileCopy(SolriRen_New_dir & "71+.bmp", SolriRen_Conf_dir & "\71+.bmp")
            FileCopy(SolriRen_New_dir & "72.bmp", SolriRen_Conf_dir & "\72.bmp")
            FileCopy(SolriRen_New_dir & "72+.bmp", SolriRen_Conf_dir & "\72+.bmp")
            FileCopy(SolriRen_New_dir & "73.bmp", SolriRen_Conf_dir & "\73.bmp")
            FileCopy(SolriRen_New_dir & "73+.bmp", SolriRen_Conf_dir & "\73+.bmp")
            FileCopy(SolriRen_New_dir & "74.bmp", SolriRen_Conf_dir & "\74.bmp")
            FileCopy(SolriRen_New_dir & "74+.bmp", SolriRen_Conf_dir & "\74+.bmp")
            FileCopy(SolriRen_New_dir & "75.bmp", SolriRen_Conf_dir & "\75.bmp")
            FileCopy(SolriRen_New_dir & "75+.bmp", SolriRen_Conf_dir & "\75+.bmp")
            FileCopy(SolriRen_New_dir & "76.bmp", SolriRen_Conf_dir & "\76.bmp")
            FileCopy(SolriRen_New_dir & "76+.bmp", SolriRen_Conf_dir & "\76+.bmp")
            FileCopy(SolriRen_New_dir & "77.bmp", SolriRen_Conf_dir & "\77.bmp")
            FileCopy(SolriRen_New_dir & "77+.bmp", SolriRen_Conf_dir & "\77+.bmp")

            ' The ini file is copied last. A folder missing SolriRen.ini therefore means a bitmap
            ' copy failed before it.
            FileCopy(SolriRen_New_dir & "SolriRen.ini", SolriRen_Conf_dir & "\SolriRen.ini")

            ' This is reached only when the folder was created and every copy succeeded. The
            ' confirmation shows before the form switch, so this form stays visible until the
            ' message box is dismissed.
            MsgBox("Dossier de configuration créé")
            Me.Visible = False
            menugeneralvar.Visible = True

        Catch ex As Exception
            ' The exception detail is dropped, so the same message appears whether the folder
            ' creation or a single copy failed. Because the folder may already have been created,
            ' clicking again with the same name takes the existing-folder branch instead of
            ' retrying the copies.
            MsgBox("Impossible de créer le dossier " & SolriRen_Conf_dir)
        End Try
    End Sub

End Class
