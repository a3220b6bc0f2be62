' Stand-in for the MSComm ActiveX control (AxMSCommLib.AxMSComm), which cannot be hosted here.
' It does the real serial work on the port file "COM<CommPort>" of the current directory (a link
' to one end of a pty pair), with the members that the program calls. Mono's SerialPort cannot
' open a pty, so the file is opened, read and written through the C library.
Imports System.ComponentModel
Imports System.Text
Imports System.Threading

Namespace AxMSCommLib

    Public Class AxMSComm
        Inherits Control
        Implements ISupportInitialize

        Private Declare Function open Lib "libc" (ByVal chemin As String, ByVal options As Integer) As Integer
        Private Declare Function read Lib "libc" (ByVal fd As Integer, ByVal tampon As Byte(), ByVal taille As IntPtr) As IntPtr
        Private Declare Function write Lib "libc" (ByVal fd As Integer, ByVal tampon As Byte(), ByVal taille As IntPtr) As IntPtr
        Private Declare Function close Lib "libc" (ByVal fd As Integer) As Integer

        ' O_RDWR | O_NOCTTY | O_NONBLOCK: the reader never blocks, so closing the port stops it.
        Private Const OuvertureLectureEcriture As Integer = &H2 Or &H100 Or &H800

        Private fd As Integer = -1
        Private lecteur As Thread
        Private ReadOnly recu As New StringBuilder()

        Public Property CommPort As Short = 1
        ''' <summary>
        ''' Settings is only stored and the port is never configured from it, whereas MSComm sets
        ''' the baud rate, parity, data bits and stop bits from this string.
        ''' </summary>
        Public Property Settings As String
        ''' <summary>
        ''' RThreshold is only stored and no OnComm event is ever raised, whereas MSComm raises one
        ''' once the input buffer holds that many characters.
        ''' </summary>
        Public Property RThreshold As Short
        Public Property OcxState As AxHost.State

        Public Property PortOpen As Boolean
            Get
                Return fd >= 0
            End Get
            Set(ByVal valeur As Boolean)
                If valeur Then
                    If fd >= 0 Then Throw New InvalidOperationException("Port déjà ouvert")
                    Dim nouveau As Integer = open("COM" & CommPort, OuvertureLectureEcriture)
                    If nouveau < 0 Then Throw New System.IO.IOException("Port COM" & CommPort & " indisponible")
                    SyncLock recu
                        recu.Clear()
                    End SyncLock
                    fd = nouveau
                    lecteur = New Thread(AddressOf Lire)
                    lecteur.IsBackground = True
                    lecteur.Start(nouveau)
                ElseIf fd >= 0 Then
                    Dim ancien As Integer = fd
                    fd = -1
                    lecteur.Join()
                    close(ancien)
                    SyncLock recu
                        recu.Clear()
                    End SyncLock
                End If
            End Set
        End Property

        Public WriteOnly Property Output As String
            Set(ByVal valeur As String)
                VerifierOuvert()
                Dim octets As Byte() = Encoding.GetEncoding(28591).GetBytes(valeur)
                Dim envoyes As Integer = 0
                While envoyes < octets.Length
                    Dim reste As Byte() = octets.Skip(envoyes).ToArray()
                    Dim n As Integer = write(fd, reste, New IntPtr(reste.Length)).ToInt32()
                    If n > 0 Then envoyes += n Else Thread.Sleep(1)
                End While
            End Set
        End Property

        Public ReadOnly Property Input As String
            Get
                VerifierOuvert()
                SyncLock recu
                    Dim texte As String = recu.ToString()
                    recu.Clear()
                    Return texte
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property InBufferCount As Short
            Get
                If fd < 0 Then Return 0
                SyncLock recu
                    Return CShort(recu.Length)
                End SyncLock
            End Get
        End Property

        Private Sub VerifierOuvert()
            If fd < 0 Then Throw New InvalidOperationException("Port fermé")
        End Sub

        ' Fills the input buffer until the port is closed.
        Private Sub Lire(ByVal descripteur As Object)
            Dim tampon(4095) As Byte
            While fd = CInt(descripteur)
                Dim n As Integer = read(CInt(descripteur), tampon, New IntPtr(tampon.Length)).ToInt32()
                If n > 0 Then
                    SyncLock recu
                        recu.Append(Encoding.GetEncoding(28591).GetString(tampon, 0, n))
                    End SyncLock
                Else
                    Thread.Sleep(5)
                End If
            End While
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
