' Defines the application's main window: a Windows Forms form with a trackbar, a classic main
' menu, and a group box of buttons, all declared WithEvents so that Handles clauses can bind to
' their events. Main starts the message loop with a new instance, and the constructor builds the
' controls through InitializeComponent. The class also imports user32 calls for system cursors and
' gdi32 calls for brush-based flood fills on a device context.
Partial Public Class Menu_General
    Inherits System.Windows.Forms.Form

#Region " Declarations internes to handle controls "
    Friend WithEvents ascenseur As System.Windows.Forms.TrackBar
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents newbuton As System.Windows.Forms.Button
    Friend WithEvents openbuton As System.Windows.Forms.Button
    Friend WithEvents exitbuton As System.Windows.Forms.Button
    Friend WithEvents editbuton As System.Windows.Forms.Button
    Friend WithEvents downloadbuton As System.Windows.Forms.Button
    Friend WithEvents settingsbuton As System.Windows.Forms.Button
    Friend WithEvents helpbuton As System.Windows.Forms.Button
    Friend WithEvents newmenu As System.Windows.Forms.MenuItem
#End Region

    Private nouveau As Nouvconf
    ''' <summary>
    ''' Being a Byte, the selected port number is limited to 0 to 255.
    ''' </summary>
    Public PortSelectionné As Byte
    ''' <summary>
    ''' Win32 id of the standard arrow cursor, the slot that SetSystemCursor replaces.
    ''' </summary>
    Private Const OCR_NORMAL As Integer = 32512

    ''' <summary>
    ''' ExtFloodFill mode that spreads across pixels matching crColor, rather than stopping at a
    ''' border of that color.
    ''' </summary>
    Private Const FLOODFILLSURFACE As Integer = 1

    ''' <summary>
    ''' Stays Nothing unless components are added to it; it is released in Dispose.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Public PreviousPoint As System.Drawing.Point
    Public ThePen As New System.Drawing.Pen(System.Drawing.Color.Black)

#Region " Windows Form Designer generated code "
    Private Declare Function LoadCursorFromFile Lib "user32" Alias "LoadCursorFromFileA" _
    (ByVal lpFileName As String) As Int32

    Private Declare Function SetSystemCursor Lib "user32" _
    (ByVal hcur As Int32, _
    ByVal id As Int32) As Int32
#End Region

    ''' <summary>
    ''' crColor is a COLORREF laid out as &amp;H00BBGGRR, so pure red is &amp;HFF. The returned
    ''' brush needs DeleteObject.
    ''' </summary>
    Private Declare Function CreateSolidBrush Lib "gdi32.dll" _
   (ByVal crColor As Integer) As IntPtr

    Private Declare Function DeleteObject Lib "gdi32.dll" _
       (ByVal hObject As IntPtr) As Integer

    Private Declare Function ExtFloodFill Lib "gdi32" _
       (ByVal hdc As IntPtr, _
       ByVal nXStart As Integer, _
       ByVal nYStart As Integer, _
       ByVal crColor As Integer, _
       ByVal fuFillType As Integer) As Integer

    ''' <summary>
    ''' Returns the object that was previously selected, which lets the caller restore the device
    ''' context afterwards.
    ''' </summary>
    Private Declare Function SelectObject Lib "gdi32.dll" _
      (ByVal hdc As IntPtr, _
      ByVal hObject As IntPtr) As IntPtr

    ''' <summary>
    ''' Fills outward from x,y until it reaches the border color crColor.
    ''' </summary>
    Public Declare Function FloodFill Lib "gdi32" _
                (ByVal hDC As Integer, _
                ByVal x As Integer, _
                ByVal y As Integer, _
                ByVal crColor As Integer) As Integer

    <STAThread()> _
    Public Shared Sub Main()
        ' Blocks until the form closes, which ends the program.
        Application.Run(New Menu_General())
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, never from the finalizer
        ' path.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
