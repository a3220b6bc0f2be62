Imports System.Drawing.Imaging

''' <summary>
''' Copies the screen pixels of a control's rectangle, so the strokes drawn with CreateGraphics
''' and, on text pages, the Textebox1 label lying on the same rectangle come out as they are seen.
''' </summary>
Public Class ScreenCapture

    Public Function CaptureWindow(ByVal handle As IntPtr) As Image
        Dim fenetre As Control = Control.FromHandle(handle)
        Dim zone As Rectangle = fenetre.RectangleToScreen(fenetre.ClientRectangle)
        Dim capture As New Bitmap(zone.Width, zone.Height)
        Using g As Graphics = Graphics.FromImage(capture)
            g.CopyFromScreen(zone.Location, Point.Empty, zone.Size)
        End Using
        Return capture
    End Function

    ''' <summary>
    ''' Writes the capture to filename, replacing it, and closes the file before returning.
    ''' </summary>
    Public Sub CaptureWindowToFile(ByVal handle As IntPtr, ByVal filename As String, ByVal format As ImageFormat)
        Using capture As Image = CaptureWindow(handle)
            capture.Save(filename, format)
        End Using
    End Sub

End Class
