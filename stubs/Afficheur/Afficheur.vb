' Stand-in for the LCD display (a device): reads the stream of its end of a pty pair (the path
' given as argument) byte by byte and answers each command as the display does: connect,
' disconn, write frames (it keeps the bands written for each page), read frames (it sends them
' back, 128 "00" for a band never written) and the control frame. One reply per command, ended
' by CR. It prints one line for each command handled.
Imports System.IO
Imports System.Text

Module Afficheur

    Private ReadOnly Commandes As String() = {"connect", "disconn", "trame__", "control"}
    Private ReadOnly Bandes As New Dictionary(Of String, String)
    Private sortie As FileStream

    Sub Main(ByVal arguments As String())
        ' Two streams: Mono's FileStream writes back what it read when one stream does both.
        Dim flux As New FileStream(arguments(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        sortie = New FileStream(arguments(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim recu As New StringBuilder()
        Dim entete As String = Nothing
        Do
            Dim octet As Integer = flux.ReadByte()
            If octet < 0 Then Exit Do
            recu.Append(ChrW(octet))
            Dim texte As String = recu.ToString()
            If texte.EndsWith("connect") Then
                ' A "connect" resets the session, even in the middle of a frame.
                entete = Nothing
                recu.Clear()
                Repondre("connect", "connect")
            ElseIf entete IsNot Nothing Then
                If octet = 10 Then
                    Donnees(entete, texte.TrimEnd(ChrW(13), ChrW(10)))
                    entete = Nothing
                    recu.Clear()
                End If
            ElseIf texte = "disconn" Then
                recu.Clear()
                Repondre("disconn", "disconn")
            ElseIf texte.Length = 12 Then
                recu.Clear()
                If texte.StartsWith("control") OrElse texte(10) <> "0"c And texte(9) = "w"c Then
                    entete = texte
                Else
                    Entete12(texte)
                End If
            Else
                ' Anything that starts no command is dropped, one character at a time.
                While recu.Length > 0 AndAlso Not Commandes.Any(Function(c) c.StartsWith(recu.ToString()) OrElse recu.ToString().StartsWith(c))
                    recu.Remove(0, 1)
                End While
            End If
        Loop
    End Sub

    ' A frame header without data: "trame__NNw00", "trame__NNr00" or a read of band K.
    Private Sub Entete12(ByVal entete As String)
        Dim bande As Integer = AscW(entete(10)) - AscW("0"c)
        If entete(9) = "r"c AndAlso bande >= 1 Then
            Dim hexa As String = Nothing
            If Not Bandes.TryGetValue(entete.Substring(7, 2) & "-" & bande, hexa) Then hexa = ""
            Repondre(entete, entete & hexa.PadRight(256, "0"c))
        Else
            Repondre(entete, entete)
        End If
    End Sub

    ' The data that followed a write header ("trame__NNwK0") or the control header.
    Private Sub Donnees(ByVal entete As String, ByVal hexa As String)
        If entete.StartsWith("trame__") Then
            Bandes(entete.Substring(7, 2) & "-" & entete(10)) = hexa
        End If
        Repondre(entete & " " & hexa, entete)
    End Sub

    Private Sub Repondre(ByVal commande As String, ByVal reponse As String)
        Console.WriteLine(commande)
        Dim octets As Byte() = Encoding.ASCII.GetBytes(reponse & ChrW(13))
        sortie.Write(octets, 0, octets.Length)
        sortie.Flush()
    End Sub

End Module
