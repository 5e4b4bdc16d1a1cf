' Stand-in for the members of My.Computer.FileSystem that the program calls, compiled in only
' where the build is not on Windows. Mono's VB runtime throws IndexOutOfRangeException for an
' existing path written with "\", though the same path written with "/" works; each member
' turns "\" into "/" and hands on to Microsoft.VisualBasic.FileIO.FileSystem.
Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New SlashFileSystem
    End Class

    Friend Class SlashFileSystem
        Private Shared Function Slash(ByVal path As String) As String
            Return path.Replace("\", "/")
        End Function

        Public Sub DeleteFile(ByVal file As String)
            FileIO.FileSystem.DeleteFile(Slash(file))
        End Sub

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As FileIO.UIOption, ByVal recycle As FileIO.RecycleOption, ByVal onUserCancel As FileIO.UICancelOption)
            FileIO.FileSystem.DeleteFile(Slash(file), showUI, recycle, onUserCancel)
        End Sub

        Public Sub RenameFile(ByVal file As String, ByVal newName As String)
            FileIO.FileSystem.RenameFile(Slash(file), newName)
        End Sub

        Public Sub CopyDirectory(ByVal sourceDirectoryName As String, ByVal destinationDirectoryName As String, ByVal showUI As FileIO.UIOption, ByVal onUserCancel As FileIO.UICancelOption)
            FileIO.FileSystem.CopyDirectory(Slash(sourceDirectoryName), Slash(destinationDirectoryName), showUI, onUserCancel)
        End Sub
    End Class
End Namespace
