' When either erase control is clicked, the erase pair switches to its second control, and the
' pencil, line, empty and full rectangle, empty and full circle, and filling pairs each go back to
' their first control.
Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' After this handler runs, exactly one control of each pair is visible, and the erase pair
    ''' shows its second one.
    ''' </summary>
    Private Sub editerase1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editerase1.Click
        editerase1.Visible = False
        editerase2.Visible = True

        ' Reset every other pair to its first control so that no other tool still shows its second
        ' control.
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
        editfilling1.Visible = True
        editfilling2.Visible = False


    End Sub

    ''' <summary>
    ''' Sets the same state as editerase1_Click, so clicking the already visible editerase2 changes
    ''' nothing; edit both handlers together to keep them matching.
    ''' </summary>
    Private Sub editerase2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editerase2.Click
        editerase1.Visible = False
        editerase2.Visible = True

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
        editfilling1.Visible = True
        editfilling2.Visible = False
    End Sub
    Private Sub Textebox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Textebox1.Click


    End Sub

    Private Sub PictureBox1_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DockChanged

    End Sub
End Class
