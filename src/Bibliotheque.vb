''' <summary>
''' Lists the images of the configuration folder typed in chemin, and Cancel returns to the main
''' window with that folder loaded.
''' </summary>
Public Class Bibliotheque

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Reads the type of each image from SolriRen.ini in the chemin folder. "T" is passed for
    ''' the ImageType key.
    ''' </summary>
    Public Sub Bibliotheque_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        'Chargement des images

        Dim imagepp As String
        Dim imageselectionport As String
        Dim bitmap1 As Image
        Dim Menu_General As New Menu_General
        Dim i As Integer
        i = 1
        Dim imagetype As String
        Dim NbImage As String
        Dim typ As String

        Call Get_Private_Profile_String("General", "NbImage", 77, NbImage, chemin.Text & "\SolriRen.ini") 'Récupéreation du nombre total d'images

        imageselectionport = chemin.Text & "\" & 1 & "0.bmp"

        ' Each image up to NbImage whose file of its type is in the folder is listed.
        For i = 1 To Val(NbImage)
            Call Get_Private_Profile_String("Image" & Trim(Str(i)), "ImageType", "T", imagetype, chemin.Text & "\SolriRen.ini") 'Récupération du type d'images
            ' Str puts a leading space before positive numbers, so an imagetype of "T" gives "T-
            ' 1".
            typ = Mid(imagetype, 1, 1) & "-" & Str(Len(imagetype)) 'Récupère le type d'images

            ' Trim lets a padded " T" still count as a text image. Any other value lists the
            ' button bitmap <n>.bmp instead of Texte<n>.bmp.
            If Trim(imagetype) = "T" Then

                imagepp = chemin.Text & "\" & "Texte" & i & ".bmp" 'Image principale
                ' Image.FromFile throws when the file is missing, and keeps the file open while
                ' the image is in use.
                If System.IO.File.Exists(imagepp) Then
                    bitmap1 = Image.FromFile(imagepp) 'chargement de l'image principale
                    ImageList1.Images.Add(bitmap1)
                    ListView1.Items.Add(CStr(i))
                End If
            Else

                imagepp = chemin.Text & "\" & i & ".bmp" 'Image principale
                If System.IO.File.Exists(imagepp) Then
                    bitmap1 = Image.FromFile(imagepp) 'chargement de l'image principale
                    ImageList1.Images.Add(bitmap1)
                    ListView1.Items.Add(CStr(i))
                End If
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Re-enables the main window's controls and shows the images of the chemin folder.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Dim Bibliotheque As New Bibliotheque

        Dim Menu_General As New Menu_General
        Dim texte As String
        Dim fich As String
        Dim newimage As String
        texte = chemin.Text
        ' For an ascenseur value of 3, this gives Texte3.bmp, and the preview is Texte3+.bmp.
        fich = texte & "\" & "Texte" & Menu_General.ascenseur.Value & ".bmp"
        newimage = texte & "\" & "Texte" & Menu_General.ascenseur.Value & "+.bmp"
        Dim imageselection As String
        imageselection = texte & "\" & "0.bmp"
        Menu_General.ascensdown.Enabled = True
        Menu_General.ascensup.Enabled = True
        Menu_General.ascenseur.Enabled = True
        Menu_General.newbuton.Enabled = True
        Menu_General.editbuton.Enabled = True
        Menu_General.downloadbuton.Enabled = True
        Menu_General.downloadbutontot.Enabled = True
        Menu_General.uploadbuton.Enabled = True
        Menu_General.settingsbuton.Enabled = True

        ' Texte<n>.bmp and Texte<n>+.bmp are both checked, since FromFile throws on an absent
        ' file. Without either, both boxes show 0.bmp.
        If System.IO.File.Exists(fich) And System.IO.File.Exists(newimage) Then
            Menu_General.chemindossier.Text = texte
            Menu_General.ImagePrincipale.Image = Nothing
            Menu_General.PictureBox1.Image = Nothing
            Menu_General.ImagePrincipale.Image = Image.FromFile(newimage)
            Menu_General.PictureBox1.Image = Image.FromFile(fich)
            Menu_General.Etage.Text = "Image 01"
        Else
            Menu_General.chemindossier.Text = texte
            Menu_General.ImagePrincipale.Image = Nothing
            Menu_General.PictureBox1.Image = Nothing
            Menu_General.ImagePrincipale.Image = Image.FromFile(imageselection)
            Menu_General.PictureBox1.Image = Image.FromFile(imageselection)
            Menu_General.Etage.Text = "Image 01"
        End If


        Me.Visible = False
        Menu_General.Visible = True

        Menu_General.Etage.Text = "Image 01"
        Menu_General.fleche3.Visible = False

    End Sub
End Class
