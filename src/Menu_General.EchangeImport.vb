' Option Strict Off lets the handlers below assign the scroll bar's numeric Value straight to Text
' properties and join it into paths without explicit conversions.
Option Strict Off
Option Explicit On
Imports System.IO
Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts a two-click swap: the current scroll position becomes both source and destination,
    ''' and the type letter comes from CheckBox1 ("T" when checked, otherwise "B"). The swap button
    ''' stays disabled until avecimage_Click finishes and resets these controls.
    ''' </summary>
    Private Sub echange_Click(ByVal sender As Object, ByVal e As EventArgs) Handles echange.Click
        imageinit.Text = ascenseur.Value
        imagedest.Text = ascenseur.Value
        If CheckBox1.Checked Then
            TypeInit.Text = "T"
            TypeDest.Text = "T"
        Else
            TypeInit.Text = "B"
            TypeDest.Text = "B"
        End If
        echange.Enabled = False
        avecimage.Visible = True
        imagedest.Visible = True
        TypeInit.Visible = False
    End Sub

    ''' <summary>
    ''' Finishes the swap started in echange_Click: the destination is read again from the scroll
    ''' bar, so the user scrolls to another number between the two clicks. Every image is stored as
    ''' a pair, "N.bmp" plus "N+.bmp", or "TexteN.bmp" plus "TexteN+.bmp" for text images. Each
    ''' branch swaps pairs in three steps through a temporary copy.
    ''' </summary>
    Private Sub avecimage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles avecimage.Click
        imagedest.Text = ascenseur.Value
        Dim nomefichier As String = Me.chemindossier.Text
        ' Source and destination hold the same number when the user did not scroll after pressing
        ' echange, and then nothing is copied.
        If imagedest.Text <> imageinit.Text Then

            If CheckBox1.Checked Then
                If TypeInit.Text = TypeDest.Text Then
                    ' VB's And does not short-circuit, so all four File.Exists calls run. If any
                    ' one file is missing, the branch only shows the message and no file is
                    ' touched.
                    If File.Exists(nomefichier & "\Texte" & imageinit.Text & ".bmp") _
                    And File.Exists(nomefichier & "\Texte" & imageinit.Text & "+.bmp") _
                     And File.Exists(nomefichier & "\Texte" & imagedest.Text & ".bmp") _
                      And File.Exists(nomefichier & "\Texte" & imagedest.Text & "+.bmp") Then

                        ' Step one saves the source pair as tmpTexte files, so its content
                        ' survives when the destination pair is copied over it.
                        FileCopy(nomefichier & "\Texte" & imageinit.Text & ".bmp", nomefichier & "\tmpTexte" & imageinit.Text & ".bmp")
                        FileCopy(nomefichier & "\Texte" & imageinit.Text & "+.bmp", nomefichier & "\tmpTexte" & imageinit.Text & "+.bmp")

                        ' Image.FromFile keeps its file open until the image is released. Clearing
                        ' the boxes, forcing a collection and waiting frees the files before
                        ' FileCopy overwrites them.
                        Textebox1.Image = Nothing
                        PictureBox1.Image = Nothing
                        GC.Collect()
                        RVProc.Attente(100)

                        FileCopy(nomefichier & "\Texte" & imagedest.Text & ".bmp", nomefichier & "\Texte" & imageinit.Text & ".bmp")
                        FileCopy(nomefichier & "\Texte" & imagedest.Text & "+.bmp", nomefichier & "\Texte" & imageinit.Text & "+.bmp")
                        Textebox1.Image = Nothing
                        PictureBox1.Image = Nothing
                        GC.Collect()
                        RVProc.Attente(100)

                        FileCopy(nomefichier & "\tmpTexte" & imageinit.Text & ".bmp", nomefichier & "\Texte" & imagedest.Text & ".bmp")
                        FileCopy(nomefichier & "\tmpTexte" & imageinit.Text & "+.bmp", nomefichier & "\Texte" & imagedest.Text & "+.bmp")
                        Textebox1.Image = Nothing
                        PictureBox1.Image = Nothing
                        GC.Collect()
                        RVProc.Attente(100)

                        ' The display is reloaded for the current scroll position, which is the
                        ' destination number, so it now shows the content that came from the
                        ' source.
                        PictureBox1.Image = System.Drawing.Image.FromFile(nomefichier & "\" & "Texte" & ascenseur.Value & ".bmp")
                        Textebox1.Image = System.Drawing.Image.FromFile(nomefichier & "\" & "Texte" & ascenseur.Value & "+.bmp")

                        ' The temporary pair is deleted only after both real pairs are written and
                        ' reloaded.
                        Kill(nomefichier & "\tmpTexte" & imageinit.Text & ".bmp")
                        Kill(nomefichier & "\tmpTexte" & imageinit.Text & "+.bmp")
                    Else : MsgBox("Rien à échanger ici")
                    End If
                ElseIf File.Exists(nomefichier & "\" & imageinit.Text & ".bmp") _
                And File.Exists(nomefichier & "\" & imageinit.Text & "+.bmp") _
                 And File.Exists(nomefichier & "\Texte" & imagedest.Text & ".bmp") _
                  And File.Exists(nomefichier & "\Texte" & imagedest.Text & "+.bmp") Then

                    ' Mixed case with CheckBox1 checked: the source number holds a plain pair and
                    ' the destination a text pair. Plain content moves from source to destination,
                    ' and text content moves from destination to source. The old plain source
                    ' files and text destination files are not removed here.
                    FileCopy(nomefichier & "\" & imageinit.Text & ".bmp", nomefichier & "\tmp" & imageinit.Text & ".bmp")
                    FileCopy(nomefichier & "\" & imageinit.Text & "+.bmp", nomefichier & "\tmp" & imageinit.Text & "+.bmp")

                    ImagePrincipale.Image = Nothing
                    PictureBox1.Image = Nothing
                    GC.Collect()
                    RVProc.Attente(100)

                    FileCopy(nomefichier & "\Texte" & imagedest.Text & ".bmp", nomefichier & "\Texte" & imageinit.Text & ".bmp")
                    FileCopy(nomefichier & "\Texte" & imagedest.Text & "+.bmp", nomefichier & "\Texte" & imageinit.Text & "+.bmp")

                    ImagePrincipale.Image = Nothing
                    PictureBox1.Image = Nothing
                    GC.Collect()
                    RVProc.Attente(100)

                    FileCopy(nomefichier & "\tmp" & imageinit.Text & ".bmp", nomefichier & "\" & imagedest.Text & ".bmp")
                    FileCopy(nomefichier & "\tmp" & imageinit.Text & "+.bmp", nomefichier & "\" & imagedest.Text & "+.bmp")

                    ImagePrincipale.Image = Nothing
                    PictureBox1.Image = Nothing
                    GC.Collect()
                    RVProc.Attente(100)

                    ' The destination now holds plain content, so it is reloaded from the plain
                    ' files into PictureBox1 and ImagePrincipale.
                    PictureBox1.Image = System.Drawing.Image.FromFile(nomefichier & "\" & ascenseur.Value & ".bmp")
                    ImagePrincipale.Image = System.Drawing.Image.FromFile(nomefichier & "\" & ascenseur.Value & "+.bmp")

                    Kill(nomefichier & "\tmp" & imageinit.Text & ".bmp")
                    Kill(nomefichier & "\tmp" & imageinit.Text & "+.bmp")
                    Dim datecomp1, datecomp As Integer

                    ' Str puts a leading space before positive numbers and Trim removes it. For
                    ' example, imagedest "7" gives CInt 7, then Str " 7", then "7", so the INI
                    ' section is "Image7".
                    datecomp1 = CInt(imagedest.Text)
                    datecomp = CInt(imageinit.Text)
                    ' The type recorded in SolriRen.ini follows the content: the destination
                    ' becomes plain ("B") and the source becomes text ("T").
                    RVProc.Put_Private_Profile_String("Image" & Trim(Str(datecomp1)), "ImageType", "B", Me.chemindossier.Text & "\" & "SolriRen.ini")
                    RVProc.Put_Private_Profile_String("Image" & Trim(Str(datecomp)), "ImageType", "T", Me.chemindossier.Text & "\" & "SolriRen.ini")

                    ' The view stays on the destination, which is now plain, so the checkbox and
                    ' the visible box are switched to the plain layout.
                    CheckBox1.Checked = False


                    Textebox1.Visible = False
                    ImagePrincipale.Visible = True
                Else : MsgBox("Rien à échanger ici")
                End If


            ElseIf TypeInit.Text = TypeDest.Text Then
                ' Both numbers hold plain pairs. This is the same three-step swap through "tmp"
                ' copies, with a forced collection but no wait before each overwrite.
                If File.Exists(nomefichier & "\" & imageinit.Text & ".bmp") _
                  And File.Exists(nomefichier & "\" & imageinit.Text & "+.bmp") _
                   And File.Exists(nomefichier & "\" & imagedest.Text & ".bmp") _
                    And File.Exists(nomefichier & "\" & imagedest.Text & "+.bmp") Then

                    FileCopy(nomefichier & "\" & imageinit.Text & ".bmp", nomefichier & "\tmp" & imageinit.Text & ".bmp")
                    FileCopy(nomefichier & "\" & imageinit.Text & "+.bmp", nomefichier & "\tmp" & imageinit.Text & "+.bmp")

                    ImagePrincipale.Image = Nothing
                    PictureBox1.Image = Nothing
                    GC.Collect()

                    FileCopy(nomefichier & "\" & imagedest.Text & ".bmp", nomefichier & "\" & imageinit.Text & ".bmp")
                    FileCopy(nomefichier & "\" & imagedest.Text & "+.bmp", nomefichier & "\" & imageinit.Text & "+.bmp")

                    ImagePrincipale.Image = Nothing
                    PictureBox1.Image = Nothing
                    GC.Collect()

                    FileCopy(nomefichier & "\tmp" & imageinit.Text & ".bmp", nomefichier & "\" & imagedest.Text & ".bmp")
                    FileCopy(nomefichier & "\tmp" & imageinit.Text & "+.bmp", nomefichier & "\" & imagedest.Text & "+.bmp")

                    ImagePrincipale.Image = Nothing
                    PictureBox1.Image = Nothing
                    GC.Collect()

                    PictureBox1.Image = System.Drawing.Image.FromFile(nomefichier & "\" & ascenseur.Value & ".bmp")
                    ImagePrincipale.Image = System.Drawing.Image.FromFile(nomefichier & "\" & ascenseur.Value & "+.bmp")

                    Kill(nomefichier & "\tmp" & imageinit.Text & ".bmp")
                    Kill(nomefichier & "\tmp" & imageinit.Text & "+.bmp")
                Else : MsgBox("Rien à échanger ici")
                End If

            ElseIf File.Exists(nomefichier & "\Texte" & imageinit.Text & ".bmp") _
              And File.Exists(nomefichier & "\Texte" & imageinit.Text & "+.bmp") _
               And File.Exists(nomefichier & "\" & imagedest.Text & ".bmp") _
                And File.Exists(nomefichier & "\" & imagedest.Text & "+.bmp") Then

                ' Mixed case with CheckBox1 unchecked: the source holds a text pair and the
                ' destination a plain pair. Text content moves to the destination, and plain
                ' content moves to the source.
                FileCopy(nomefichier & "\Texte" & imageinit.Text & ".bmp", nomefichier & "\tmpTexte" & imageinit.Text & ".bmp")
                FileCopy(nomefichier & "\Texte" & imageinit.Text & "+.bmp", nomefichier & "\tmpTexte" & imageinit.Text & "+.bmp")

                ImagePrincipale.Image = Nothing
                PictureBox1.Image = Nothing
                GC.Collect()

                FileCopy(nomefichier & "\" & imagedest.Text & ".bmp", nomefichier & "\" & imageinit.Text & ".bmp")
                FileCopy(nomefichier & "\" & imagedest.Text & "+.bmp", nomefichier & "\" & imageinit.Text & "+.bmp")

                ImagePrincipale.Image = Nothing
                PictureBox1.Image = Nothing
                GC.Collect()

                FileCopy(nomefichier & "\tmpTexte" & imageinit.Text & ".bmp", nomefichier & "\Texte" & imagedest.Text & ".bmp")
                FileCopy(nomefichier & "\tmpTexte" & imageinit.Text & "+.bmp", nomefichier & "\Texte" & imagedest.Text & "+.bmp")

                ImagePrincipale.Image = Nothing
                PictureBox1.Image = Nothing
                GC.Collect()

                ' The destination now holds text content, so it is reloaded from the Texte files
                ' into PictureBox1 and Textebox1.
                PictureBox1.Image = System.Drawing.Image.FromFile(nomefichier & "\" & "Texte" & ascenseur.Value & ".bmp")
                Textebox1.Image = System.Drawing.Image.FromFile(nomefichier & "\" & "Texte" & ascenseur.Value & "+.bmp")

                Kill(nomefichier & "\tmpTexte" & imageinit.Text & ".bmp")
                Kill(nomefichier & "\tmpTexte" & imageinit.Text & "+.bmp")

                Dim datecomp1, datecomp As Integer

                datecomp1 = CInt(imagedest.Text)
                datecomp = CInt(imageinit.Text)
                ' This mirrors the other mixed case: the destination is marked "T" and the source
                ' "B".
                RVProc.Put_Private_Profile_String("Image" & Trim(Str(datecomp1)), "ImageType", "T", Me.chemindossier.Text & "\" & "SolriRen.ini")
                RVProc.Put_Private_Profile_String("Image" & Trim(Str(datecomp)), "ImageType", "B", Me.chemindossier.Text & "\" & "SolriRen.ini")

                ' The view stays on the destination, which now holds text, so the checkbox and
                ' visible box switch to the text layout.
                CheckBox1.Checked = True


                Textebox1.Visible = True
                ImagePrincipale.Visible = False
            Else : MsgBox("Rien à échanger ici")
            End If

        Else : MsgBox("Veuillez SVP sélectionner une image différente de celle source")
        End If
        ' This reset runs after every outcome, including the error messages, so the next swap must
        ' start again from echange_Click.
        avecimage.Visible = False
        imagedest.Visible = False
        TypeDest.Visible = False
        imageinit.Text = ""
        TypeInit.Text = ""
        echange.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the Bibliotheque form and hands it the working folder through its chemin text box.
    ''' This form is only hidden, not closed.
    ''' </summary>
    Public Sub Bibliothèque_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Bibliothèque.Click

        Dim New_Form As System.Windows.Forms.Form
        Dim nomconfig As String

        New_Form = New Bibliotheque
        nomconfig = Me.chemindossier.Text
        Me.Visible = False
        CType(New_Form, Bibliotheque).chemin.Text = nomconfig
        New_Form.Visible = True
    End Sub

    ''' <summary>
    ''' Shows the deuxtiers control exactly while image2tierscheck is checked.
    ''' </summary>
    Private Sub image2tierscheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles image2tierscheck.CheckedChanged
        If image2tierscheck.Checked = True Then
            deuxtiers.Visible = True
        Else
            deuxtiers.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The local ascenseur string shadows the form's scroll bar here, so the scroll bar is reached
    ''' through Me.ascenseur.
    ''' </summary>
    Private Sub importimage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles importimage.Click
        Dim New_Form As System.Windows.Forms.Form
        Dim nomconfig As String
        Dim ascenseur As String

        New_Form = New replacefile
        ' Import is offered only when the current image is of plain type (CheckBox1 unchecked).
        If CheckBox1.Checked = False Then
            Me.Visible = False
            nomconfig = Me.chemindossier.Text
            ascenseur = (Me.ascenseur.Value)
            New_Form.Visible = True
            ' The replacefile form receives the folder and the current image number through its
            ' text boxes.
            CType(New_Form, replacefile).nomconfig.Text = nomconfig
            CType(New_Form, replacefile).asc.Text = ascenseur

            ' All displayed images are released and collected so this hidden form no longer keeps
            ' the image files open while replacefile is in use.
            Textebox1.Image = Nothing
            GC.Collect()
            ImagePrincipale.Image = Nothing
            GC.Collect()
            PictureBox1.Image.Dispose()
            PictureBox1.Image = Nothing

            GC.Collect()
        Else
            MsgBox("Vous ne pouvez pas importer sur une image de type texte")
        End If

    End Sub

    ''' <summary>
    ''' Returns a new bitmap of nouvelleTaille with the source stretched over it. The source is left
    ''' undisposed, and the caller owns the result.
    ''' </summary>
    Public Shared Function RedimImage(ByVal source As Bitmap, ByVal nouvelleTaille As Size) As Bitmap
        Dim VersionSysteme As String

        ' Création d'une image vierge aux dimensions de l'original
        Dim Resultat As New Bitmap(nouvelleTaille.Width, nouvelleTaille.Height)
        Dim graphique As Graphics = Graphics.FromImage(Resultat)

        VersionSysteme = System.Environment.OSVersion.ToString
        ' The first 24 characters of the OS version string decide the drawing origin. That exact
        ' prefix draws at 0,0. Any other system draws at -1,-1, shifting the image one pixel up
        ' and left so its top row and left column fall outside the bitmap.
        If Mid(VersionSysteme, 1, 24) = "Microsoft Windows NT 5.1" Then
            graphique.DrawImage(source, New Rectangle(New Point(0, 0), nouvelleTaille))
        Else
            graphique.DrawImage(source, New Rectangle(New Point(-1, -1), nouvelleTaille))
        End If
        ' Only the Graphics object is disposed here. The bitmap it drew on is returned still
        ' usable.
        graphique.Dispose()

        Return (Resultat)

    End Function


End Class
