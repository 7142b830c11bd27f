' Stand-in for the Windows Recycle Bin. Mono's Visual Basic run-time library fails
' My.Computer.FileSystem.DeleteFile and DeleteDirectory with RecycleOption.SendToRecycleBin, so
' these two members move the item into this desktop's trash, laid out as freedesktop.org's trash is,
' and hand DeletePermanently on to the run-time library.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Namespace My
    Partial Friend Class MyComputer
        Private ReadOnly recycleBin As New RecycleBinFileSystem()

        Public Shadows ReadOnly Property FileSystem() As RecycleBinFileSystem
            Get
                Return recycleBin
            End Get
        End Property
    End Class

    Friend Class RecycleBinFileSystem
        Public Sub DeleteFile(ByVal file As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption)
            If recycle = RecycleOption.SendToRecycleBin Then
                moveToTrash(file, AddressOf System.IO.File.Move)
            Else
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(file, showUI, recycle)
            End If
        End Sub

        Public Sub DeleteDirectory(ByVal directory As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption)
            If recycle = RecycleOption.SendToRecycleBin Then
                moveToTrash(directory, AddressOf System.IO.Directory.Move)
            Else
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteDirectory(directory, showUI, recycle)
            End If
        End Sub

        ''' <summary>
        ''' Moves item under Trash/files with a name not yet taken there, then writes its
        ''' Trash/info/NAME.trashinfo. A missing item raises the IOException of the move.
        ''' </summary>
        Private Sub moveToTrash(ByVal item As String, ByVal move As Action(Of String, String))
            Dim trash As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Trash")
            Dim files As String = Path.Combine(trash, "files")
            Dim info As String = Path.Combine(trash, "info")
            System.IO.Directory.CreateDirectory(files)
            System.IO.Directory.CreateDirectory(info)
            Dim name As String = Path.GetFileName(item)
            Dim n As Integer = 1
            While System.IO.File.Exists(Path.Combine(files, name)) OrElse System.IO.Directory.Exists(Path.Combine(files, name)) _
                OrElse System.IO.File.Exists(Path.Combine(info, name & ".trashinfo"))
                n += 1
                name = Path.GetFileName(item) & "." & n
            End While
            move(item, Path.Combine(files, name))
            System.IO.File.WriteAllLines(Path.Combine(info, name & ".trashinfo"), New String() {"[Trash Info]", _
                "Path=" & Path.GetFullPath(item), "DeletionDate=" & Now.ToString("yyyy-MM-dd'T'HH:mm:ss")})
        End Sub
    End Class
End Namespace
