' Switches a numbered slot in a folder of bitmaps between a text page and an image page, and draws
' typed text onto a preview label. The checkbox handler builds file names from the folder path and
' the slider value, loads the previews, and records the slot's type as T or B in SolriRen.ini
' inside that folder. The send handler reads the font name and two sizes from the same ini file
' and renders the typed text at one of them. Entering text mode disables the save button, and
' sending text enables it again.
Imports System.IO
Partial Public Class Menu_General

    Inherits System.Windows.Forms.Form

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Dim imageBN As String
        Dim imageici As String
        Dim imageici2 As String
        imageici = chemindossier.Text + "\0.bmp"
        If CheckBox1.Checked = True Then
            ImagePrincipale.Visible = False
            Textebox1.Visible = True
            Textebox1.Text = vbNullString
            ' In text mode names carry a Texte prefix, so slider value 5 gives Texte5.bmp for
            ' PictureBox1 and Texte5+.bmp for the preview label.
            imageBN = chemindossier.Text + "\Texte" & ascenseur.Value & ".bmp"
            imageici2 = chemindossier.Text + "\Texte" & ascenseur.Value & "+.bmp"
            ' Both files are tested; when either is missing, both previews fall back to 0.bmp.
            If File.Exists(imageBN) And File.Exists(imageici2) Then
                Textebox1.Image = Image.FromFile(imageici2)
                ImagePrincipale.Image = Nothing
                PictureBox1.Image = Image.FromFile(imageBN)
            Else
                Textebox1.Image = Image.FromFile(imageici)
                ImagePrincipale.Image = Nothing
                PictureBox1.Image = Image.FromFile(imageici)
            End If
            Texte.Enabled = True
            Texte.Text = ""
            editsave.Enabled = False
            ' Str(5) yields " 5" with a leading sign space; Trim turns the section name into
            ' Image5, one section per slot.
            RVProc.Put_Private_Profile_String("Image" &
                Trim(Str(ascenseur.Value)), "ImageType", "T", chemindossier.Text & "\SolriRen.ini")
        Else
            ImagePrincipale.Visible = True
            Textebox1.Visible = False
            Textebox1.Text = vbNullString
            ' Image mode uses bare numbers, so value 5 needs 5.bmp and 5+.bmp; the + file goes to
            ' ImagePrincipale, the other to PictureBox1, and 0.bmp replaces both when either is
            ' missing.
            imageBN = chemindossier.Text + "\" & ascenseur.Value & ".bmp"
            imageici2 = chemindossier.Text + "\" & ascenseur.Value & "+.bmp"
            If File.Exists(imageBN) And File.Exists(imageici2) Then
                Textebox1.Image = Nothing
                ImagePrincipale.Image = Image.FromFile(imageici2)
                PictureBox1.Image = Image.FromFile(imageBN)
            Else
                Textebox1.Image = Nothing
                ImagePrincipale.Image = Image.FromFile(imageici)
                PictureBox1.Image = Image.FromFile(imageici)
            End If
            ' The text box is locked and save is enabled at once, since an image slot has no text
            ' to send first.
            Texte.Enabled = False
            Texte.Text = ""
            editsave.Enabled = True
            RVProc.Put_Private_Profile_String("Image" &
                Trim(Str(ascenseur.Value)), "ImageType", "B", chemindossier.Text & "\SolriRen.ini")
        End If

    End Sub

    Private Sub envoitext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles envoitext.Click
        Dim polices As String
        Dim normaltaille As String
        Dim _2tierstaille As String
        ' The background bitmap is cleared so that only the rendered text appears on the label.
        Textebox1.Image = Nothing
        Textebox1.Text = ""
        ' A missing key comes back as the empty default, and CSng on an empty size throws before
        ' anything is drawn.
        RVProc.Get_Private_Profile_String("Font", "police", "", polices, chemindossier.Text & "\SolriRen.ini")
        RVProc.Get_Private_Profile_String("Font", "taillenormale", "", normaltaille, chemindossier.Text & "\SolriRen.ini")
        RVProc.Get_Private_Profile_String("Font", "taille2tiers", "", _2tierstaille, chemindossier.Text & "\SolriRen.ini")

        ' Padding brings each input to three characters: "A" becomes "A  " and "AB" becomes "AB ".
        ' Text longer than three characters matches no branch and leaves the label blank.
        If Texte.Text.Length = 1 Then
            ' The two-thirds checkbox selects taille2tiers instead of taillenormale as the point
            ' size.
            If image2tierscheck.Checked = True Then
                Textebox1.Font = New Font(polices, CSng(_2tierstaille))
                Textebox1.Text = Texte.Text & "  "
                Textebox1.TextAlign = ContentAlignment.MiddleLeft
            Else
                Textebox1.Font = New Font(polices, CSng(normaltaille))
                Textebox1.Text = Texte.Text & "  "
                Textebox1.TextAlign = ContentAlignment.MiddleLeft
            End If
        ElseIf Texte.Text.Length = 2 Then
            If image2tierscheck.Checked = True Then
                Textebox1.Font = New Font(polices, CSng(_2tierstaille))
                Textebox1.Text = Texte.Text & " "
                Textebox1.TextAlign = ContentAlignment.MiddleLeft
            Else
                Textebox1.Font = New Font(polices, CSng(normaltaille))
                Textebox1.Text = Texte.Text & " "
                Textebox1.TextAlign = ContentAlignment.MiddleLeft
            End If
        ElseIf Texte.Text.Length = 3 Then
            If image2tierscheck.Checked = True Then
                Textebox1.Font = New Font(polices, CSng(_2tierstaille))
                Textebox1.Text = Texte.Text
                Textebox1.TextAlign = ContentAlignment.MiddleLeft
            Else
                Textebox1.Font = New Font(polices, CSng(normaltaille))
                Textebox1.Text = Texte.Text
                Textebox1.TextAlign = ContentAlignment.MiddleLeft
            End If
        ElseIf Texte.Text.Length = 0 Then
            MsgBox("Veuillez saisir du Texte SVP")
            Exit Sub
        End If
        ' This runs for every length but empty input, which leaves after the message.
        editsave.Enabled = True

    End Sub
End Class
