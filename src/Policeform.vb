' Lets the user pick a font and two sizes for a project folder, then hands control to a new
' Menu_General instance set to image 1. Load fills the font list and reads earlier choices from
' SolriRen.ini in the folder held by Label, so Label must be set before the form is shown. Both
' button handlers use that ini's Image1 entry to choose the two bitmaps to show, enable the menu's
' controls and load the pictures. Only OK writes the Font section first. The form is hidden, not
' closed, once the menu appears.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.io

''' <summary>
''' Font dialog for the project whose folder path is held in the hidden Label. OK saves the font and
''' both sizes to SolriRen.ini in that folder. Both buttons then open a fresh main menu on image
''' 1.
''' </summary>
Public Class Policeform

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Okbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Okbutton.Click

        Dim Imagenom As String
        Dim Imagedos As String
        Dim Image0fond As String

        ' Systeme receives "Program Files" on either branch of the OS version test, so phrase is
        ' always compared against one fixed install path under C:\Program Files.
        Dim phrase, Systeme, System1, System2 As String

        System1 = "Program Files"
        System2 = "Program Files"
        Systeme = System.Environment.OSVersion.ToString
        If VB.Mid(Systeme, 1, 24) = "Microsoft Windows NT 5.1" Then
            Systeme = System1
        Else
            Systeme = System2
        End If

        Dim Menuform As New Menu_General
        ' Every ini section and bitmap name below is built from this value. With 1 the section is
        ' Image1 and the bitmaps are 1.bmp and 1+.bmp, or Texte1.bmp and Texte1+.bmp.
        Menuform.ascenseur.Value = 1
        phrase = Label.Text

        ' When the folder is the install folder itself, nothing is assigned and Imagenom and
        ' Imagedos stay Nothing. File.Exists returns False for them, so the 0.bmp in that folder
        ' is shown instead.
        If phrase = ("C:\" + Systeme + "\MELBENOR\SolriRen\") Then


        Else

            Dim typechargementimage As String
            ' Str(1) yields " 1" with a leading sign space, which VB.Trim removes to give the
            ' section Image1. The value read comes back through typechargementimage, and "T" is
            ' passed for a missing key, which leads to the Texte branch.
            RVProc.Get_Private_Profile_String("Image" + VB.Trim(Str(Menuform.ascenseur.Value)), "ImageType", "T", typechargementimage, phrase + "\SolriRen.ini")

            ' affichage chemin image :
            If VB.Trim(typechargementimage) = "B" Then


                Menuform.chemindossier.Text = phrase

                Menuform.CheckBox1.Checked = False


                ' Only the first bitmap is tested here. If 1.bmp exists but 1+.bmp does not, the
                ' pair test further down falls back to 0.bmp.
                If (File.Exists(phrase + "\" + CStr(Menuform.ascenseur.Value) + ".bmp")) = True Then

                    Imagenom = phrase + "\" + CStr(Menuform.ascenseur.Value) + ".bmp"
                    Imagedos = phrase + "\" + CStr(Menuform.ascenseur.Value) + "+.bmp"
                Else

                    ' Both names point to the same file, so the later pair test passes whenever
                    ' 0.bmp exists.
                    Imagenom = phrase + "\0.bmp"
                    Imagedos = phrase + "\0.bmp"

                End If


            Else

                ' Any ImageType other than B, including the "T" default, ticks CheckBox1 and uses
                ' the Texte-prefixed names.
                Menuform.chemindossier.Text = phrase
                Menuform.CheckBox1.Checked = True

                Imagenom = phrase + "\" + "Texte" + CStr(Menuform.ascenseur.Value) + ".bmp"
                Imagedos = phrase + "\" + "Texte" + CStr(Menuform.ascenseur.Value) + "+.bmp"


            End If
        End If


        ' Image0fond is the fallback for both picture boxes. If it is missing too, Image.FromFile
        ' throws and the menu is left visible without pictures.
        Image0fond = Label.Text + "\0.bmp"
        ' These three keys are the ones Policeform_Load reads back, so the next opening of the
        ' dialog shows these values. The text is stored as typed, with no check that the sizes are
        ' numbers.
        RVProc.Put_Private_Profile_String("Font", "police", ComboBox1.Text, Label.Text + "\SolriRen.ini")
        RVProc.Put_Private_Profile_String("Font", "taillenormale", taillenormale.Text, Label.Text + "\SolriRen.ini")
        RVProc.Put_Private_Profile_String("Font", "taille2tiers", taille2tiers.Text, Label.Text + "\SolriRen.ini")

        ' Hiding instead of closing leaves this form, with its Label, in place rather than
        ' disposing it.
        Me.Visible = False
        Menuform.Visible = True
        Menuform.Etage.Text = "Image 01"
        ' This replaces the chemindossier value set above with Label.Text, which is the same
        ' string as phrase.
        Menuform.chemindossier.Text = Label.Text
        Menuform.ascensdown.Enabled = True
        Menuform.ascensup.Enabled = True
        Menuform.ascenseur.Enabled = True
        Menuform.editbuton.Enabled = True
        Menuform.downloadbuton.Enabled = True
        Menuform.downloadbutontot.Enabled = True
        Menuform.uploadbuton.Enabled = True
        Menuform.uploadbutontot.Enabled = True
        Menuform.importimage.Enabled = True
        Menuform.settingsbuton.Enabled = True
        Menuform.policebutton.Enabled = True

        Menuform.newmenu.Enabled = True

        Menuform.MenuItem3.Enabled = True
        Menuform.MenuItem4.Enabled = True
        Menuform.MenuItem7.Enabled = True
        Menuform.MenuItem9.Enabled = True
        Menuform.MenuItem2.Enabled = True
        Menuform.MenuItem14.Enabled = True
        Menuform.MenuItem10.Enabled = True
        Menuform.MenuItem5.Enabled = True
        Menuform.MenuItem11.Enabled = True

        Menuform.Etage.Text = "Image 01"
        Menuform.fleche3.Visible = False

        ' Imagenom and Imagedos are both tested before loading. Image.FromFile keeps each file
        ' locked while its image is in use.
        If (File.Exists(Imagenom) And File.Exists(Imagedos)) = True Then

            Menuform.ImagePrincipale.Image = Nothing
            Menuform.PictureBox1.Image = Nothing
            ' The + file (Imagedos) goes to ImagePrincipale and the plain file (Imagenom) goes to
            ' PictureBox1.
            Menuform.ImagePrincipale.Image = Image.FromFile(Imagedos)
            Menuform.PictureBox1.Image = Image.FromFile(Imagenom)
            RVProc.Attente(800)


        Else

            Menuform.ImagePrincipale.Image = Nothing
            Menuform.PictureBox1.Image = Nothing
            Menuform.ImagePrincipale.Image = Image.FromFile(Image0fond)
            Menuform.PictureBox1.Image = Image.FromFile(Image0fond)
            RVProc.Attente(800)

        End If


    End Sub

    ''' <summary>
    ''' Same sequence as Okbutton_Click without the three ini writes, so font changes made in the
    ''' dialog are discarded. Changes to the shared steps must be made in both handlers.
    ''' </summary>
    Private Sub annulbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles annulbutton.Click

        Dim Imagenom As String
        Dim Imagedos As String
        Dim Image0fond As String

        Dim phrase, Systeme, System1, System2 As String

        System1 = "Program Files"
        System2 = "Program Files"
        Systeme = System.Environment.OSVersion.ToString
        If VB.Mid(Systeme, 1, 24) = "Microsoft Windows NT 5.1" Then
            Systeme = System1
        Else
            Systeme = System2
        End If


        Dim Menuform As New Menu_General
        Menuform.ascenseur.Value = 1
        phrase = Label.Text
        If phrase = ("C:\" + Systeme + "\MELBENOR\SolriRen\") Then


        Else

            Dim typechargementimage As String
            RVProc.Get_Private_Profile_String("Image" + VB.Trim(Str(Menuform.ascenseur.Value)), "ImageType", "T", typechargementimage, phrase + "\SolriRen.ini")

            ' affichage chemin image :
            If VB.Trim(typechargementimage) = "B" Then


                Menuform.chemindossier.Text = phrase

                Menuform.CheckBox1.Checked = False


                If (File.Exists(phrase + "\" + CStr(Menuform.ascenseur.Value) + ".bmp")) = True Then

                    Imagenom = phrase + "\" + CStr(Menuform.ascenseur.Value) + ".bmp"
                    Imagedos = phrase + "\" + CStr(Menuform.ascenseur.Value) + "+.bmp"
                Else

                    Imagenom = phrase + "\0.bmp"
                    Imagedos = phrase + "\0.bmp"

                End If


            Else

                Menuform.chemindossier.Text = phrase
                Menuform.CheckBox1.Checked = True

                Imagenom = phrase + "\" + "Texte" + CStr(Menuform.ascenseur.Value) + ".bmp"
                Imagedos = phrase + "\" + "Texte" + CStr(Menuform.ascenseur.Value) + "+.bmp"


            End If
        End If

        Image0fond = Label.Text + "\0.bmp"
        Me.Visible = False
        Menuform.Visible = True
        Menuform.Etage.Text = "Image 01"
        Menuform.chemindossier.Text = Label.Text
        Menuform.ascensdown.Enabled = True
        Menuform.ascensup.Enabled = True
        Menuform.ascenseur.Enabled = True
        Menuform.editbuton.Enabled = True
        Menuform.downloadbuton.Enabled = True
        Menuform.downloadbutontot.Enabled = True
        Menuform.uploadbuton.Enabled = True
        Menuform.uploadbutontot.Enabled = True
        Menuform.importimage.Enabled = True
        Menuform.settingsbuton.Enabled = True
        Menuform.policebutton.Enabled = True

        Menuform.newmenu.Enabled = True

        Menuform.MenuItem3.Enabled = True
        Menuform.MenuItem4.Enabled = True
        Menuform.MenuItem7.Enabled = True
        Menuform.MenuItem9.Enabled = True
        Menuform.MenuItem2.Enabled = True
        Menuform.MenuItem14.Enabled = True
        Menuform.MenuItem10.Enabled = True
        Menuform.MenuItem5.Enabled = True
        Menuform.MenuItem11.Enabled = True

        Menuform.Etage.Text = "Image 01"
        Menuform.fleche3.Visible = False

        If (File.Exists(Imagenom) And File.Exists(Imagedos)) = True Then

            Menuform.ImagePrincipale.Image = Nothing
            Menuform.PictureBox1.Image = Nothing
            Menuform.ImagePrincipale.Image = Image.FromFile(Imagedos)
            Menuform.PictureBox1.Image = Image.FromFile(Imagenom)
            RVProc.Attente(800)


        Else

            Menuform.ImagePrincipale.Image = Nothing
            Menuform.PictureBox1.Image = Nothing
            Menuform.ImagePrincipale.Image = Image.FromFile(Image0fond)
            Menuform.PictureBox1.Image = Image.FromFile(Image0fond)
            RVProc.Attente(800)

        End If


    End Sub

    Private Sub Policeform_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim AllFonts As FontFamily
        Dim AllFontsList As New ArrayList()
        ' FontFamily.Families lists the installed font families. Their names are bound as the
        ' combo's data source before the saved name is placed in its Text.
        For Each AllFonts In FontFamily.Families
            AllFontsList.Add(AllFonts.Name)
        Next
        ComboBox1.DataSource = AllFontsList


        ' Label.Text is read at Load time, so the caller must set it before the form is shown.
        ' CERVFONT, 131 and 99 are passed in the same position as "T" in the button handlers.
        RVProc.Get_Private_Profile_String("Font", "police", "CERVFONT", ComboBox1.Text, Label.Text + "\SolriRen.ini")
        RVProc.Get_Private_Profile_String("Font", "taillenormale", "131", taillenormale.Text, Label.Text + "\SolriRen.ini")
        RVProc.Get_Private_Profile_String("Font", "taille2tiers", "99", taille2tiers.Text, Label.Text + "\SolriRen.ini")

    End Sub

End Class
