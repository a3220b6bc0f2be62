' Lets the user step through numbered page images kept in a folder, and marks which drawing tool
' is selected. The two arrow handlers move the ascenseur counter between 1 and 77 and read the
' page's ImageType from SolriRen.ini through RVProc.Get_Private_Profile_String. A value of "B"
' gives a bitmap layout; anything else gives a text layout, and each layout loads its own pair of
' files by page number, falling back to 0.bmp. Each tool menu handler shows the "2" control of one
' tool and the "1" control of the others. MenuItem11 clears the views, hides this form and opens
' the paramètres form with the folder and port.
Imports System.IO
Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Moves to the next page, stopping at 77, then reloads the page type from SolriRen.ini and
    ''' the page bitmaps from the folder.
    ''' </summary>
    Private Sub ascensup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ascensup.Click
        ' The first three names hold the page bitmap, its "+" variant and the shared 0.bmp
        ' fallback; the "x" pair holds the Texte-prefixed files used by text pages.
        Dim chemineffacesup, cheminimgsup, changebgremove As String
        Dim chemindossiersupx, changebgremovex As String
        ' Receives the ImageType value read from the ini file; only its trimmed value is compared.
        Dim test As String
        ' The bound is checked before the increment, so this button never takes the value past 77;
        ' at 77 only the message appears and nothing is reloaded.
        If ascenseur.Value <> 77 Then
            ascenseur.Value = ascenseur.Value + 1
            ' This text is overwritten at once by the padded form below.
            Etage.Text = "Image " & ascenseur.Value
            ' Save starts disabled on every page change and is re-enabled only in the bitmap
            ' branch.
            editsave.Enabled = False

            ' Pads the label only: page 7 shows "Image 07" but still loads 7.bmp, while page 12
            ' shows "Image 12".
            If ascenseur.Value < 10 Then
                Etage.Text = "Image " & "0" & ascenseur.Value
            Else
                Etage.Text = "Image " & ascenseur.Value
            End If

            ' The plain file fills the small preview and the "+" file fills the main view; 0.bmp
            ' is shown in both when either file is missing.
            cheminimgsup = Me.chemindossier.Text & "\" & ascenseur.Value & ".bmp"
            changebgremove = Me.chemindossier.Text & "\" & ascenseur.Value & "+.bmp"
            chemineffacesup = Me.chemindossier.Text & "\" & "0.bmp"

            ' Text pages use their own pair, for example Texte7.bmp and Texte7+.bmp for page 7.
            chemindossiersupx = Me.chemindossier.Text & "\" & "Texte" & ascenseur.Value & ".bmp"
            changebgremovex = Me.chemindossier.Text & "\" & "Texte" & ascenseur.Value & "+.bmp"

            ' Str puts a leading space before positive numbers, which Trim removes, so page 7
            ' reads section "Image7" of SolriRen.ini in the chosen folder.
            Call RVProc.Get_Private_Profile_String("Image" & Trim(Str(ascenseur.Value)), "ImageType", "T", test, Me.chemindossier.Text & "\" & "SolriRen.ini")
            ' Only an exact "B" after trimming selects the bitmap layout; an empty or any other
            ' value falls through to the text layout.
            If Trim(test) = "B" Then
                CheckBox1.Checked = False
                ImagePrincipale.Visible = True
                Textebox1.Image = Nothing
                Textebox1.Text = Nothing
                Textebox1.Visible = False
                Texte.Enabled = False
                Texte.Text = ""
                ' Records the current page number and its type letter in the form's controls.
                imagedest.Text = ascenseur.Value
                TypeDest.Text = "B"
                editsave.Enabled = True
                ' Both files are tested, since Bitmap.FromFile throws on an absent file.
                If File.Exists(cheminimgsup) And File.Exists(changebgremove) Then

                    Textebox1.Image = Nothing
                    ImagePrincipale.Image = Bitmap.FromFile(changebgremove)

                    PictureBox1.Image = Bitmap.FromFile(cheminimgsup)

                Else
                    Textebox1.Image = Nothing
                    ' The fallback needs 0.bmp in the folder; if it is absent, FromFile throws
                    ' FileNotFoundException and the handler stops partway through.
                    ImagePrincipale.Image = Bitmap.FromFile(chemineffacesup)

                    PictureBox1.Image = Bitmap.FromFile(chemineffacesup)
                End If

            Else
                ' Text layout: the main bitmap view is hidden and cleared, and Textebox1 becomes
                ' the main view, showing the Texte "+" bitmap as its image.
                CheckBox1.Checked = True
                ImagePrincipale.Visible = False
                ImagePrincipale.Image = Nothing
                Textebox1.Text = Nothing
                Textebox1.Visible = True
                Texte.Enabled = True
                Texte.Text = ""
                imagedest.Text = ascenseur.Value
                TypeDest.Text = "T"
                ' Save stays disabled for text pages.
                editsave.Enabled = False

                ' Same pairing rule as bitmap pages: both Texte files must exist, otherwise 0.bmp
                ' fills both views.
                If File.Exists(chemindossiersupx) And File.Exists(changebgremovex) Then
                    ImagePrincipale.Image = Nothing
                    Textebox1.Image = Bitmap.FromFile(changebgremovex)
                    PictureBox1.Image = Bitmap.FromFile(chemindossiersupx)

                Else
                    ImagePrincipale.Image = Nothing
                    Textebox1.Image = Bitmap.FromFile(chemineffacesup)
                    PictureBox1.Image = Bitmap.FromFile(chemineffacesup)
                End If

            End If
        Else
            ' Shown at the upper bound of 77.
            MsgBox("Vous n'irez pas plus haut")
        End If

    End Sub

    ''' <summary>
    ''' Mirror of ascensup_Click that steps down and stops at 1; everything after the step is the
    ''' same code, so a change to page loading has to be made in both handlers.
    ''' </summary>
    Private Sub ascensdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ascensdown.Click
        Dim chemineffacedown, cheminimg, changebgremove As String
        Dim chemindossiersupx, changebgremovex As String
        Dim test As String
        ' Checked before the decrement, so this button never takes the value below 1.
        If ascenseur.Value <> 1 Then
            ascenseur.Value = ascenseur.Value - 1
            Etage.Text = "Image " & ascenseur.Value


            editsave.Enabled = False

            ' Same label padding as the upward handler.
            If ascenseur.Value < 10 Then
                Etage.Text = "Image " & "0" & ascenseur.Value
            Else
                Etage.Text = "Image " & ascenseur.Value
            End If

            cheminimg = Me.chemindossier.Text & "\" & ascenseur.Value & ".bmp"
            changebgremove = Me.chemindossier.Text & "\" & ascenseur.Value & "+.bmp"
            chemineffacedown = Me.chemindossier.Text & "\" & "0.bmp"

            chemindossiersupx = Me.chemindossier.Text & "\" & "Texte" & ascenseur.Value & ".bmp"
            changebgremovex = Me.chemindossier.Text & "\" & "Texte" & ascenseur.Value & "+.bmp"

            ' Same section lookup as the upward handler; for example, page 3 reads "Image3".
            Call RVProc.Get_Private_Profile_String("Image" & Trim(Str(ascenseur.Value)), "ImageType", "T", test, Me.chemindossier.Text & "\" & "SolriRen.ini")
            If Trim(test) = "B" Then

                CheckBox1.Checked = False
                ImagePrincipale.Visible = True
                Textebox1.Image = Nothing
                Textebox1.Text = Nothing
                Textebox1.Visible = False
                Texte.Enabled = False
                Texte.Text = ""
                imagedest.Text = ascenseur.Value
                TypeDest.Text = "B"
                editsave.Enabled = True
                ' Both the plain and "+" file must exist; otherwise 0.bmp is loaded into both
                ' views.
                If File.Exists(cheminimg) And File.Exists(changebgremove) Then
                    Textebox1.Image = Nothing
                    ImagePrincipale.Image = Bitmap.FromFile(changebgremove)

                    PictureBox1.Image = Bitmap.FromFile(cheminimg)
                Else
                    Textebox1.Image = Nothing
                    ImagePrincipale.Image = Bitmap.FromFile(chemineffacedown)

                    PictureBox1.Image = Bitmap.FromFile(chemineffacedown)
                End If
            Else
                CheckBox1.Checked = True
                ImagePrincipale.Visible = False
                ImagePrincipale.Image = Nothing
                Textebox1.Text = Nothing
                Textebox1.Visible = True
                Texte.Enabled = True
                Texte.Text = ""
                imagedest.Text = ascenseur.Value
                TypeDest.Text = "T"
                editsave.Enabled = False
                ' The Texte pair is treated the same way: both files or the fallback.
                If File.Exists(chemindossiersupx) And File.Exists(changebgremovex) Then
                    ImagePrincipale.Image = Nothing
                    Textebox1.Image = Bitmap.FromFile(changebgremovex)
                    PictureBox1.Image = Bitmap.FromFile(chemindossiersupx)

                Else
                    ImagePrincipale.Image = Nothing
                    Textebox1.Image = Bitmap.FromFile(chemineffacedown)
                    PictureBox1.Image = Bitmap.FromFile(chemineffacedown)
                End If

            End If

        Else

            ' Shown at the lower bound of 1.
            MsgBox("Vous n'irez pas plus bas")
        End If

    End Sub


    ''' <summary>
    ''' Pencil selected. Each tool has two controls, and the "2" control marks the selected tool.
    ''' The eraser is reset to its "1" control. The black and white controls are not touched.
    ''' </summary>
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        editerase1.Visible = True
        editerase2.Visible = False

        editpencil1.Visible = False
        editpencil2.Visible = True
        editline1.Visible = True
        editline2.Visible = False
        editemptyrectangle1.Visible = True
        editemptyrectangle2.Visible = False
        editfullrectangle1.Visible = True
        editfullrectangle2.Visible = False
        editemptycircle1.Visible = True
        editemptycircle2.Visible = False
        editfullcircle1.Visible = True
        editfullcircle2.Visible = False
        editfilling1.Visible = True
        editfilling2.Visible = False


    End Sub

    ''' <summary>
    ''' Line tool selected.
    ''' </summary>
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        editerase1.Visible = True
        editerase2.Visible = False
        ' The integers 0 and 1 are implicitly converted to False and True, so this follows the
        ' same pattern as the other tool handlers.
        editline1.Visible = 0
        editline2.Visible = 1
        editfilling1.Visible = 1
        editfilling2.Visible = 0
        editpencil1.Visible = 1
        editpencil2.Visible = 0
        editemptyrectangle1.Visible = 1
        editemptyrectangle2.Visible = 0

        editfullrectangle1.Visible = 1
        editfullrectangle2.Visible = 0

        editemptycircle1.Visible = 1
        editemptycircle2.Visible = 0
        editfullcircle1.Visible = 1
        editfullcircle2.Visible = 0

    End Sub

    ''' <summary>
    ''' Empty circle selected.
    ''' </summary>
    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        editerase1.Visible = True
        editerase2.Visible = False

        editemptycircle1.Visible = False
        editemptycircle2.Visible = True

        editfullrectangle1.Visible = True
        editfullrectangle2.Visible = False
        editemptyrectangle1.Visible = True
        editemptyrectangle2.Visible = False


        editline1.Visible = True
        editline2.Visible = False
        editfilling1.Visible = True
        editfilling2.Visible = False
        editpencil1.Visible = True
        editpencil2.Visible = False
        editfullcircle1.Visible = True
        editfullcircle2.Visible = False

    End Sub

    ''' <summary>
    ''' Full circle selected.
    ''' </summary>
    Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        editerase1.Visible = True
        editerase2.Visible = False
        editfullcircle1.Visible = False
        editfullcircle2.Visible = True
        editemptycircle1.Visible = True
        editemptycircle2.Visible = False

        editfullrectangle1.Visible = True
        editfullrectangle2.Visible = False
        editemptyrectangle1.Visible = True
        editemptyrectangle2.Visible = False


        editline1.Visible = True
        editline2.Visible = False
        editfilling1.Visible = True
        editfilling2.Visible = False
        editpencil1.Visible = True
        editpencil2.Visible = False

    End Sub

    ''' <summary>
    ''' Empty rectangle selected.
    ''' </summary>
    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        editerase1.Visible = True
        editerase2.Visible = False
        editemptyrectangle1.Visible = False
        editemptyrectangle2.Visible = True

        editline1.Visible = True
        editline2.Visible = False
        editfilling1.Visible = True
        editfilling2.Visible = False
        editpencil1.Visible = True
        editpencil2.Visible = False
        editfullrectangle1.Visible = True
        editfullrectangle2.Visible = False

        editemptycircle1.Visible = True
        editemptycircle2.Visible = False
        editfullcircle1.Visible = True
        editfullcircle2.Visible = False
    End Sub

    ''' <summary>
    ''' Full rectangle selected.
    ''' </summary>
    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        editerase1.Visible = True
        editerase2.Visible = False
        editfullrectangle1.Visible = False
        editfullrectangle2.Visible = True
        editemptyrectangle1.Visible = True
        editemptyrectangle2.Visible = False

        editline1.Visible = True
        editline2.Visible = False
        editfilling1.Visible = True
        editfilling2.Visible = False
        editpencil1.Visible = True
        editpencil2.Visible = False

        editemptycircle1.Visible = True
        editemptycircle2.Visible = False
        editfullcircle1.Visible = True
        editfullcircle2.Visible = False
    End Sub

    ''' <summary>
    ''' Filling tool selected.
    ''' </summary>
    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        editerase1.Visible = True
        editerase2.Visible = False
        editfilling1.Visible = False
        editfilling2.Visible = True
        editpencil1.Visible = True
        editpencil2.Visible = False
        editline1.Visible = True
        editline2.Visible = False
        editemptyrectangle1.Visible = True
        editemptyrectangle2.Visible = False
        editfullrectangle1.Visible = True
        editfullrectangle2.Visible = False
        editemptycircle1.Visible = True
        editemptycircle2.Visible = False
        editfullcircle1.Visible = True
        editfullcircle2.Visible = False

    End Sub

    ''' <summary>
    ''' Passes the folder path and port to the new paramètres form by writing into its controls
    ''' before it is shown.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim menupref As New paramètres
        menupref.Label1.Text = Me.chemindossier.Text
        menupref.portrecup.Text = Me.port.Text
        ' Hides save and every "1" tool control, including black and white. The "2" controls keep
        ' their current state.
        editsave.Visible = False
        editerase1.Visible = False
        editfilling1.Visible = False
        editblack1.Visible = False
        editwhite1.Visible = False
        editpencil1.Visible = False
        editline1.Visible = False
        editemptyrectangle1.Visible = False
        editfullrectangle1.Visible = False
        editemptycircle1.Visible = False
        editfullcircle1.Visible = False

        ' Each image reference is dropped and a collection is requested. Bitmaps from
        ' Bitmap.FromFile keep their files open until released, so this lets them be reclaimed.
        Me.Textebox1.Image = Nothing
        GC.Collect()
        Me.ImagePrincipale.Image = Nothing
        GC.Collect()
        Me.PictureBox1.Image = Nothing
        GC.Collect()
        ' The form is hidden, not closed, so its controls and their values stay in place.
        Me.Visible = False
        menupref.Visible = True


    End Sub
End Class
