' Stand-in for My.Computer.FileSystem of Visual Basic's run-time library, for the one DeleteFile
' form the program calls: Mono's runtime throws DirectoryNotFoundException on it for a plain file.
' There is no recycle bin or dialog here: the file is removed, and a missing file throws
' FileNotFoundException as the runtime's does.
Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New FileSystemSubstitut
    End Class

    Friend Class FileSystemSubstitut
        Public Sub DeleteFile(file As String, showUI As FileIO.UIOption, recycle As FileIO.RecycleOption)
            If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("Could not find file '" & file & "'.", file)
            IO.File.Delete(file)
        End Sub
    End Class
End Namespace
