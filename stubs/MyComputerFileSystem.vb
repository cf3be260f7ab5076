' Stand-in for one member of Visual Basic's run-time library, compiled into the program only when
' it is not built on Windows: under Mono, My.Computer.FileSystem.DeleteFile with
' RecycleOption.SendToRecycleBin fails on an existing file. This FileSystem shadows My.Computer's
' and does the real work: such a file goes to the desktop's trash (the freedesktop trash under
' the local data folder, Trash/files with a Trash/info/NAME.trashinfo beside it); other deletes
' are plain deletes.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New TrashFileSystem
    End Class

    Friend Class TrashFileSystem

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption)
            Dim sPath As String = Path.GetFullPath(file.Replace("\", "/"))
            If recycle <> RecycleOption.SendToRecycleBin Then
                IO.File.Delete(sPath)
                Return
            End If

            Dim sTrash As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Trash")
            Directory.CreateDirectory(Path.Combine(sTrash, "files"))
            Directory.CreateDirectory(Path.Combine(sTrash, "info"))

            ' A name already in the trash gets a number, as the trash keeps one entry a name.
            Dim sName As String = Path.GetFileName(sPath)
            Dim iCopy As Integer = 1
            Do While IO.File.Exists(Path.Combine(sTrash, "files", sName)) Or IO.File.Exists(Path.Combine(sTrash, "info", sName & ".trashinfo"))
                iCopy += 1
                sName = Path.GetFileNameWithoutExtension(sPath) & "." & iCopy & Path.GetExtension(sPath)
            Loop

            IO.File.WriteAllText(Path.Combine(sTrash, "info", sName & ".trashinfo"),
                "[Trash Info]" & vbLf & "Path=" & Uri.EscapeUriString(sPath) & vbLf & "DeletionDate=" & Now.ToString("yyyy-MM-ddTHH:mm:ss") & vbLf)
            IO.File.Move(sPath, Path.Combine(sTrash, "files", sName))
        End Sub

    End Class

End Namespace
