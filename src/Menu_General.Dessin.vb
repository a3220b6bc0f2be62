' Runs a black-and-white drawing surface on the picture box ImagePrincipale, with one tool active
' at a time. Each tool has a pair of buttons: its "1" button shows while the tool is off and its
' "2" button while it is on, and the mouse handlers test which "2" button is visible rather than
' any stored mode. MouseDown stores the press point in PreviousPoint, or flood-fills at once for
' the bucket. MouseMove draws pencil and eraser strokes segment by segment, and MouseUp draws
' lines and shapes from that anchor to the release point through Cadre. The shared pen ThePen
' takes its width from RadioButton1 to RadioButton5 and its colour from whether editblack2 is
' shown, and every stroke goes through CreateGraphics straight onto the control's surface rather
' than into its Image. The settings button hands the folder path and port text to a new paramètres
' form, drops the displayed images, and hides this form before showing that one.
Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The new form receives the text of chemindossier and port before it becomes visible, so it
    ''' opens on the values this form currently displays.
    ''' </summary>
    Public Sub settingsbuton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles settingsbuton.Click
        Dim Param As New paramètres
        Param.Label1.Text = chemindossier.Text
        Param.portrecup.Text = port.Text

        'on enlève les menus (menu historique + menu edition)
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

        'on libère les images
        Textebox1.Image = Nothing
        ' Each GC.Collect follows right after a box lets go of its image, so bitmaps that nothing
        ' else references can be reclaimed then rather than at a later collection.
        GC.Collect()

        ImagePrincipale.Image = Nothing
        GC.Collect()

        PictureBox1.Image = Nothing
        GC.Collect()

        ' Hiding instead of closing keeps this form and its fields alive while the settings form
        ' is up; Param is shown without waiting on it, so this handler returns at once.
        Me.Visible = False
        Param.Visible = True
    End Sub

    ''' <summary>
    ''' Handles the press side of each tool: pencil, line and the shapes only store the press point
    ''' as the anchor that MouseMove or MouseUp draw from, while the bucket does all its work here.
    ''' The If blocks are independent, so several may run for one press, but the tool handlers keep
    ''' at most one "2" button visible.
    ''' </summary>
    Public Sub ImagePrincipale_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImagePrincipale.MouseDown
        ' Radio buttons 1 to 5 give widths 1 to 5; with none checked, ThePen keeps whatever width
        ' it last had.
        If editpencil2.Visible = True Then
            If RadioButton1.Checked = True Then
                ThePen.Width = 1
            ElseIf RadioButton2.Checked = True Then
                ThePen.Width = 2
            ElseIf RadioButton3.Checked = True Then
                ThePen.Width = 3
            ElseIf RadioButton4.Checked = True Then
                ThePen.Width = 4
            ElseIf RadioButton5.Checked = True Then
                ThePen.Width = 5
            End If
            PreviousPoint = New Point(e.X, e.Y)
        End If
        If editline2.Visible = True Then
            'si mode "Droite"
            ImagePrincipale.Cursor = Cursors.Cross
            PreviousPoint = New Point(e.X, e.Y)
        End If
        If editemptyrectangle2.Visible = True Then
            'si mode "Rectangle vide"
            ImagePrincipale.Cursor = Cursors.Cross
            PreviousPoint = New Point(e.X, e.Y)
        End If
        ' Runs whenever the empty rectangle tool is not selected, which covers the filled
        ' rectangle, filled circle and eraser. This block is where MouseDown stores the anchor
        ' that those tools later draw from.
        If editemptyrectangle1.Visible = True Then
            ImagePrincipale.Cursor = Cursors.Cross
            PreviousPoint = New Point(e.X, e.Y)
        End If
        If editemptycircle2.Visible = True Then
            'si mode "Cercle vide"
            ImagePrincipale.Cursor = Cursors.Cross
            PreviousPoint = New Point(e.X, e.Y)
        End If
        If editfilling2.Visible = True Then
            'si mode "Seau"
            ImagePrincipale.Cursor = New Cursor("remplirhand.cur")
            ' The fill works through GDI on the window's device context, so it recolours what is
            ' on screen at the click, not the bitmap in ImagePrincipale.Image.
            Dim zdp1 As Graphics = ImagePrincipale.CreateGraphics
            Dim hdc1 As IntPtr = zdp1.GetHdc
            ' Black ink uses a black brush (COLORREF 0), and FLOODFILLSURFACE makes ExtFloodFill
            ' spread from the click over connected pixels that are exactly white (16777215,
            ' &HFFFFFF). A white area under the click turns black, and a click on any other colour
            ' fills nothing. The Else branch is the mirror image: a connected black area turns
            ' white.
            If editblack2.Visible = True Then
                Try
                    'Création "non visible" d'un pinceau intitulé hBrush
                    Dim hBrush As IntPtr = CreateSolidBrush(0)
                    'Mise en mémoire virtuelle du pinceau
                    hBrush = SelectObject(hdc1, hBrush)
                    'Utilisation du pinceau et creation de l'objet graphique remplissage
                    ExtFloodFill(hdc1, e.X, e.Y, 16777215, FLOODFILLSURFACE)
                    'Suppression du pinceau en mémoire pour éviter fuites
                    DeleteObject(SelectObject(hdc1, hBrush))
                    RVProc.Attente(200)
                    'Fin d'utilisation pour libérer la ressource
                    zdp1.ReleaseHdc(hdc1)
                Catch ex As Exception
                    Exit Sub
                End Try
            Else
                'editblack2 non visible -> couleur blanche
                Try
                    'Création "non visible" d'un pinceau intitulé hBrush
                    Dim hBrush As IntPtr = CreateSolidBrush(16777215)
                    'Mise en mémoire virtuelle du pinceau
                    hBrush = SelectObject(hdc1, hBrush)
                    'Utilisation du pinceau et creation de l'objet graphique remplissage
                    ExtFloodFill(hdc1, e.X, e.Y, 0, FLOODFILLSURFACE)
                    'Suppression du pinceau en mémoire pour éviter fuites
                    DeleteObject(SelectObject(hdc1, hBrush))
                    RVProc.Attente(200)
                    'Fin d'utilisation pour libérer la ressource
                    zdp1.ReleaseHdc(hdc1)
                Catch ex As Exception
                    Exit Sub
                End Try
            End If
        Else
            'Si autre mode
            ImagePrincipale.Cursor = Cursors.Cross
        End If
    End Sub

    ''' <summary>
    ''' Draws while the button is held: the press on the image sets ImagePrincipale.Capture, and
    ''' each event joins PreviousPoint to the new point and then moves PreviousPoint there, so a
    ''' stroke is a chain of short segments.
    ''' </summary>
    Public Sub ImagePrincipale_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImagePrincipale.MouseMove
        If editerase2.Visible = True Then
            If ImagePrincipale.Capture Then
                ' The eraser paints white at ten times the pencil's widths, 10 to 50 for buttons 1
                ' to 5, and leaves ThePen white afterwards.
                ThePen.Color = Color.White
                If RadioButton1.Checked = True Then
                    ThePen.Width = 10
                ElseIf RadioButton2.Checked = True Then
                    ThePen.Width = 20
                ElseIf RadioButton3.Checked = True Then
                    ThePen.Width = 30
                ElseIf RadioButton4.Checked = True Then
                    ThePen.Width = 40
                ElseIf RadioButton5.Checked = True Then
                    ThePen.Width = 50
                End If
                Dim gfx As Graphics
                Dim myPoint As New Point(e.X, e.Y)
                gfx = ImagePrincipale.CreateGraphics
                ' For the eraser, the first segment starts from the point stored by the MouseDown
                ' block keyed on editemptyrectangle1.
                gfx.DrawLine(ThePen, PreviousPoint, myPoint)
                gfx.Dispose()
                PreviousPoint = myPoint
            End If
        End If
        If editpencil2.Visible = True Then
            'Pour eviter que l'utilisateur efface l'image en rentrant dans le crayon lorsque le mode Effacer est déjà sélectionné
            If editblack2.Visible = True Then
                ThePen.Color = Color.Black
            Else
                ThePen.Color = Color.White
            End If
            If ImagePrincipale.Capture Then
                If RadioButton1.Checked = True Then
                    ThePen.Width = 1
                ElseIf RadioButton2.Checked = True Then
                    ThePen.Width = 2
                ElseIf RadioButton3.Checked = True Then
                    ThePen.Width = 3
                ElseIf RadioButton4.Checked = True Then
                    ThePen.Width = 4
                ElseIf RadioButton5.Checked = True Then
                    ThePen.Width = 5
                End If
                Dim gfx As Graphics
                Dim myPoint As New Point(e.X, e.Y)
                gfx = ImagePrincipale.CreateGraphics
                gfx.DrawLine(ThePen, PreviousPoint, myPoint)
                gfx.Dispose()
                PreviousPoint = myPoint
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shape tools draw once on release, from the anchor stored at mouse down to the release point.
    ''' Lines and outlines take the chosen ink, as the pencil does: black while editblack2 is shown,
    ''' else white. Filled shapes ignore ThePen and use a new black or white brush.
    ''' </summary>
    Public Sub imageprincipale_Mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImagePrincipale.MouseUp
        ' The colour is chosen once for every outline tool below. The filled tools test editblack2
        ' or editwhite2 in their own conditions, so with neither shown a filled drag draws
        ' nothing.
        If editblack2.Visible = True Then
            ThePen.Color = Color.Black
        Else
            ThePen.Color = Color.White
        End If
        'Draw a Line
        If editline2.Visible = True Then
            ' Drawing needs the press to have started on the image; Capture is still set while
            ' MouseUp runs. Afterwards the release point becomes PreviousPoint and the cursor
            ' returns to the default arrow.
            If ImagePrincipale.Capture Then
                If RadioButton1.Checked = True Then
                    ThePen.Width = 1
                ElseIf RadioButton2.Checked = True Then
                    ThePen.Width = 2
                ElseIf RadioButton3.Checked = True Then
                    ThePen.Width = 3
                ElseIf RadioButton4.Checked = True Then
                    ThePen.Width = 4
                ElseIf RadioButton5.Checked = True Then
                    ThePen.Width = 5
                End If
                Dim gfx As Graphics
                Dim myPoint As New Point(e.X, e.Y)
                gfx = ImagePrincipale.CreateGraphics
                gfx.DrawLine(ThePen, PreviousPoint.X, PreviousPoint.Y, myPoint.X, myPoint.Y)
                gfx.Dispose()
                PreviousPoint = myPoint
                ImagePrincipale.Cursor = Cursors.Default
            End If
        End If


        'Draw a Empty Rectangle
        If editemptyrectangle2.Visible = True Then
            If ImagePrincipale.Capture Then
                If RadioButton1.Checked = True Then
                    ThePen.Width = 1
                ElseIf RadioButton2.Checked = True Then
                    ThePen.Width = 2
                ElseIf RadioButton3.Checked = True Then
                    ThePen.Width = 3
                ElseIf RadioButton4.Checked = True Then
                    ThePen.Width = 4
                ElseIf RadioButton5.Checked = True Then
                    ThePen.Width = 5
                End If
                Dim gfx As Graphics
                Dim myPoint As New Point(e.X, e.Y)
                gfx = ImagePrincipale.CreateGraphics
                ' The box starts at the smaller corner, so a drag left or up draws too. An
                ' anchor of (50,40) and a release at (20,60) give a box at (20,40), 30 by 20.
                gfx.DrawRectangle(ThePen, Cadre(PreviousPoint, myPoint))
                gfx.Dispose()
                PreviousPoint = myPoint
                ImagePrincipale.Cursor = Cursors.Default
            End If
        End If

        'Draw a Full Rectangle (Black)
        If editfullrectangle2.Visible = True And editblack2.Visible = True Then
            If ImagePrincipale.Capture Then
                If RadioButton1.Checked = True Then
                    ThePen.Width = 1
                ElseIf RadioButton2.Checked = True Then
                    ThePen.Width = 2
                ElseIf RadioButton3.Checked = True Then
                    ThePen.Width = 3
                ElseIf RadioButton4.Checked = True Then
                    ThePen.Width = 4
                ElseIf RadioButton5.Checked = True Then
                    ThePen.Width = 5
                End If
                Dim gfx As Graphics
                Dim myPoint As New Point(e.X, e.Y)
                gfx = ImagePrincipale.CreateGraphics
                ' A press and release at one point give Cadre a box of width and height 0, so the
                ' fill covers no area.
                gfx.FillRectangle(New SolidBrush(Color.Black), Cadre(PreviousPoint, myPoint))
                gfx.Dispose()
                PreviousPoint = myPoint
                ImagePrincipale.Cursor = Cursors.Default
            End If
        End If

        'Draw a Full Rectangle (White)
        If editfullrectangle2.Visible = True And editwhite2.Visible = True Then
            If ImagePrincipale.Capture Then
                If RadioButton1.Checked = True Then
                    ThePen.Width = 1
                ElseIf RadioButton2.Checked = True Then
                    ThePen.Width = 2
                ElseIf RadioButton3.Checked = True Then
                    ThePen.Width = 3
                ElseIf RadioButton4.Checked = True Then
                    ThePen.Width = 4
                ElseIf RadioButton5.Checked = True Then
                    ThePen.Width = 5
                End If
                Dim gfx As Graphics
                Dim myPoint As New Point(e.X, e.Y)
                gfx = ImagePrincipale.CreateGraphics
                gfx.FillRectangle(New SolidBrush(Color.White), Cadre(PreviousPoint, myPoint))
                gfx.Dispose()
                PreviousPoint = myPoint
                ImagePrincipale.Cursor = Cursors.Default
            End If
        End If

        'Draw a Empty Circle
        If editemptycircle2.Visible = True Then
            If ImagePrincipale.Capture = True Then
                If RadioButton1.Checked = True Then
                    ThePen.Width = 1
                ElseIf RadioButton2.Checked = True Then
                    ThePen.Width = 2
                ElseIf RadioButton3.Checked = True Then
                    ThePen.Width = 3
                ElseIf RadioButton4.Checked = True Then
                    ThePen.Width = 4
                ElseIf RadioButton5.Checked = True Then
                    ThePen.Width = 5
                End If
                Dim gfx As Graphics
                Dim myPoint As New Point(e.X, e.Y)
                gfx = ImagePrincipale.CreateGraphics
                gfx.DrawEllipse(ThePen, Cadre(PreviousPoint, myPoint))
                gfx.Dispose()
                PreviousPoint = myPoint
                ImagePrincipale.Cursor = Cursors.Default
            End If
        End If

        'Draw a Full Circle (Black)
        If editfullcircle2.Visible = True And editblack2.Visible = True Then
            If ImagePrincipale.Capture = True Then
                If RadioButton1.Checked = True Then
                    ThePen.Width = 1
                ElseIf RadioButton2.Checked = True Then
                    ThePen.Width = 2
                ElseIf RadioButton3.Checked = True Then
                    ThePen.Width = 3
                ElseIf RadioButton4.Checked = True Then
                    ThePen.Width = 4
                ElseIf RadioButton5.Checked = True Then
                    ThePen.Width = 5
                End If
                Dim gfx As Graphics
                Dim myPoint As New Point(e.X, e.Y)
                gfx = ImagePrincipale.CreateGraphics
                ' The fills cover exactly the box, while the DrawRectangle and DrawEllipse
                ' outlines are centred on its edge, so a wide pen spills about half its width
                ' outside.
                gfx.FillEllipse(New SolidBrush(Color.Black), Cadre(PreviousPoint, myPoint))
                gfx.Dispose()
                PreviousPoint = myPoint
                ImagePrincipale.Cursor = Cursors.Default
            End If
        End If

        'Draw a Full Circle (White)
        If editfullcircle2.Visible = True And editwhite2.Visible = True Then
            If ImagePrincipale.Capture = True Then
                If RadioButton1.Checked = True Then
                    ThePen.Width = 1
                ElseIf RadioButton2.Checked = True Then
                    ThePen.Width = 2
                ElseIf RadioButton3.Checked = True Then
                    ThePen.Width = 3
                ElseIf RadioButton4.Checked = True Then
                    ThePen.Width = 4
                ElseIf RadioButton5.Checked = True Then
                    ThePen.Width = 5
                End If
                Dim gfx As Graphics
                Dim myPoint As New Point(e.X, e.Y)
                gfx = ImagePrincipale.CreateGraphics
                gfx.FillEllipse(New SolidBrush(Color.White), Cadre(PreviousPoint, myPoint))
                gfx.Dispose()
                PreviousPoint = myPoint
                ImagePrincipale.Cursor = Cursors.Default
            End If
        End If

        ' The bucket has no release action; this only swaps the custom cursor set on press back to
        ' the cross.
        If editfilling2.Visible = True Then
            ImagePrincipale.Cursor = Cursors.Cross
        End If

    End Sub


    ''' <summary>
    ''' The box of a shape dragged from a to b, from its smaller corner, whichever way the drag
    ''' runs.
    ''' </summary>
    Private Shared Function Cadre(ByVal a As Point, ByVal b As Point) As Rectangle
        ' Width and height are absolute differences, so they are never negative; a press and
        ' release at the same point give a 0 by 0 box at that point.
        Return New Rectangle(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(b.X - a.X), Math.Abs(b.Y - a.Y))
    End Function

    'Gestions diverses/visibilité des autres menus (edit/aide/historique) 
    Public Sub editpencil1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editpencil1.Click
        editpencil1.Visible = False
        editpencil2.Visible = True
        editerase1.Visible = True
        editerase2.Visible = False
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
    ''' Clicking the selected pencil unselects it: pencil goes back to its "1" button, and every
    ''' other tool stays on its "1" button, so no tool is selected. The other "2" handlers below do
    ''' the same for their own tool.
    ''' </summary>
    Public Sub editpencil2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editpencil2.Click
        editpencil1.Visible = True
        editpencil2.Visible = False
        editerase1.Visible = True
        editerase2.Visible = False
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
    ''' Selecting the bucket changes nothing until the next press on the image. There MouseDown
    ''' loads the custom cursor and fills immediately, so no drag is needed.
    ''' </summary>
    Public Sub editfilling1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editfilling1.Click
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
    ''' Unselecting the bucket leaves no tool selected. MouseDown then only sets the cross cursor
    ''' and an anchor, MouseMove draws nothing, and MouseUp only sets the pen colour.
    ''' </summary>
    Public Sub editfilling2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editfilling2.Click
        editerase1.Visible = True
        editerase2.Visible = False
        editfilling1.Visible = True
        editfilling2.Visible = False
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
    ''' With the line tool nothing appears while dragging; the whole segment is drawn at release,
    ''' from the press point stored by MouseDown.
    ''' </summary>
    Public Sub editline1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editline1.Click
        editline1.Visible = False
        editline2.Visible = True
        editerase1.Visible = True
        editerase2.Visible = False
        editfilling1.Visible = True
        editfilling2.Visible = False
        editpencil1.Visible = True
        editpencil2.Visible = False
        editemptyrectangle1.Visible = True
        editemptyrectangle2.Visible = False
        editfullrectangle1.Visible = True
        editfullrectangle2.Visible = False
        editemptycircle1.Visible = True
        editemptycircle2.Visible = False
        editfullcircle1.Visible = True
        editfullcircle2.Visible = False
    End Sub

    Public Sub editline2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editline2.Click
        editline1.Visible = True
        editline2.Visible = False
        editerase1.Visible = True
        editerase2.Visible = False
        editfilling1.Visible = True
        editfilling2.Visible = False
        editpencil1.Visible = True
        editpencil2.Visible = False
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
    ''' The outline tools (line, empty rectangle, empty circle) stroke with ThePen, so the width
    ''' buttons apply to them, while the filled tools paint with a brush.
    ''' </summary>
    Public Sub editemptyrectangle1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editemptyrectangle1.Click
        editemptyrectangle1.Visible = False
        editemptyrectangle2.Visible = True
        editerase1.Visible = True
        editerase2.Visible = False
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

    Public Sub editemptyrectangle2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editemptyrectangle2.Click
        editemptyrectangle1.Visible = True
        editemptyrectangle2.Visible = False
        editerase1.Visible = True
        editerase2.Visible = False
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
    ''' This handler makes editemptyrectangle1 visible, which is what lets the MouseDown block keyed
    ''' on that button store the anchor for the filled rectangle; the filled circle relies on the
    ''' same block.
    ''' </summary>
    Public Sub editfullrectangle1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editfullrectangle1.Click
        editfullrectangle1.Visible = False
        editfullrectangle2.Visible = True
        editerase1.Visible = True
        editerase2.Visible = False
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

    Public Sub editfullrectangle2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editfullrectangle2.Click
        editfullrectangle1.Visible = True
        editfullrectangle2.Visible = False
        editerase1.Visible = True
        editerase2.Visible = False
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
    ''' Selecting the empty circle also shows editemptyrectangle1, so MouseDown stores the anchor
    ''' twice, in its own block and in that one, both times with the same press point.
    ''' </summary>
    Public Sub editemptycircle1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editemptycircle1.Click
        editemptycircle1.Visible = False
        editemptycircle2.Visible = True
        editerase1.Visible = True
        editerase2.Visible = False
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

    Public Sub editemptycircle2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editemptycircle2.Click
        editemptycircle1.Visible = True
        editemptycircle2.Visible = False
        editerase1.Visible = True
        editerase2.Visible = False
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
    ''' A filled circle also needs editblack2 or editwhite2 shown, because MouseUp checks the colour
    ''' button in the same condition as the tool.
    ''' </summary>
    Public Sub editfullcircle1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editfullcircle1.Click
        editfullcircle1.Visible = False
        editfullcircle2.Visible = True
        editerase1.Visible = True
        editerase2.Visible = False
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

End Class
