Option Strict Off
Option Explicit On
Module RVProc

    ' LES FICHIERS .INI ==================================================================
    Declare Function GetPrivateProfileString Lib "Kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Short, ByVal lpFileName As String) As Integer
    Declare Function WritePrivateProfileString Lib "Kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lplFileName As String) As Integer
    Public Function Get_Private_Profile_String(ByVal cAppName As String, ByVal cKeyName As String, ByVal cKeyDefault As String, ByRef cKeyValue As String, ByVal cProfName As String) As Integer

        Dim nLenResult As Integer

        ' An empty key name asks the API for the section's key names, separated by nulls, so a
        ' larger 1024-character buffer is used; otherwise one value is read into 255 characters.
        If cKeyName = "" Then
            cKeyValue = Space(1025)
            nLenResult = GetPrivateProfileString(cAppName, "", "", cKeyValue, 1024, cProfName)
        Else
            cKeyValue = Space(255)

            nLenResult = GetPrivateProfileString(cAppName, cKeyName, cKeyDefault, cKeyValue, 255, cProfName)
        End If

        ' The API leaves a null terminator followed by padding spaces. Trim removes the spaces,
        ' and leading ones too, and the Mid drops the trailing null, so an absent value comes back
        ' empty.
        cKeyValue = Trim(cKeyValue)

        If Len(cKeyValue) <> 0 Then
            cKeyValue = Mid(cKeyValue, 1, Len(cKeyValue) - 1)
        End If

        ' The result is the API's character count, not the trimmed length.
        Get_Private_Profile_String = nLenResult
    End Function

    Public Function Put_Private_Profile_String(ByVal cAppName As String, ByVal cKeyName As String, ByVal cKeyValue As String, ByVal cProfName As String) As Boolean

        Dim nLenResult As Long

        ' Ecrit ou modifie la valeur définie à la cle(cKeyName) de la section (cAppName).
        nLenResult = WritePrivateProfileString(cAppName, cKeyName, cKeyValue, cProfName)

        ' The API returns nonzero on success.
        If nLenResult Then
            Put_Private_Profile_String = True
        Else
            Put_Private_Profile_String = False
        End If
    End Function

    Public Function Attente(ByVal Duree As Integer)
        Dim Maintenant As Date

        Dim DateFin As Date

        DateFin = Now
        DateFin = DateFin.AddMilliseconds(Duree)

        ' Spins on the clock, keeping the calling thread busy for Duree milliseconds; no value is
        ' returned.
        Do
            Maintenant = Now
        Loop While Maintenant < DateFin

    End Function
    Public Function HexCharToInt(ByVal Chaine As String) As Integer

        ' Only uppercase digits match; lowercase letters and any other string give -1.
        Select Case Chaine
            Case "0"
                HexCharToInt = 0
            Case "1"
                HexCharToInt = 1
            Case "2"
                HexCharToInt = 2
            Case "3"
                HexCharToInt = 3
            Case "4"
                HexCharToInt = 4
            Case "5"
                HexCharToInt = 5
            Case "6"
                HexCharToInt = 6
            Case "7"
                HexCharToInt = 7
            Case "8"
                HexCharToInt = 8
            Case "9"
                HexCharToInt = 9
            Case "A"
                HexCharToInt = 10
            Case "B"
                HexCharToInt = 11
            Case "C"
                HexCharToInt = 12
            Case "D"
                HexCharToInt = 13
            Case "E"
                HexCharToInt = 14
            Case "F"
                HexCharToInt = 15
            Case Else
                HexCharToInt = -1
        End Select
    End Function

    Public Function HexStrToInt(ByVal chaine As String) As Integer

        ' Reads just the first two characters as a byte, for example "3F" gives 3*16+15 = 63;
        ' further characters are ignored, and a shorter or invalid string gives -1.
        If chaine.Length >= 2 Then
            Dim ValPoids16 As Integer
            ValPoids16 = HexCharToInt(Mid(chaine, 1, 1))
            If 0 <= ValPoids16 Then
                Dim ValPoids1 As Integer
                ValPoids1 = HexCharToInt(Mid(chaine, 2, 1))
                If 0 <= ValPoids1 Then
                    HexStrToInt = ValPoids16 * &H10 + ValPoids1
                Else
                    HexStrToInt = -1
                End If
            Else
                HexStrToInt = -1
            End If
        Else
            HexStrToInt = -1
        End If

    End Function

    Public Function IntToarrBin(ByVal Nombre As Integer)

        Dim n As Integer
        Dim P2 As Integer
        ' Nine elements, indices 0 to 8. Index 0 stays 0 and bit n is stored at index n+1, so 5
        ' sets indices 1 and 3; only the low eight bits are read.
        Dim arrBin(8) As Integer

        For n = 0 To 7
            P2 = 2 ^ n
            If Nombre And P2 Then
                arrBin(n + 1) = 1
            Else
                arrBin(n + 1) = 0
            End If
        Next n

        IntToarrBin = arrBin
    End Function


End Module
