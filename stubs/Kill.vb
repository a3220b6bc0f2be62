' Stand-in for Visual Basic's Kill (Microsoft.VisualBasic.FileSystem.Kill), which under Mono
' splits its argument at "/" only and so finds no file for a Windows path. The files' Kill(...)
' calls reach this one first, as it stands in the root namespace.
Module FileSystemWindows

    Public Sub Kill(ByVal PathName As String)
        If Not IO.File.Exists(PathName) Then Throw New IO.FileNotFoundException("Fichier introuvable", PathName)
        IO.File.Delete(PathName)
    End Sub

End Module
