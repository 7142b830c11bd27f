' Wraps the file-system and shell operations that the catalogue code relies on. Permanent and
' recycle-bin removal pick the directory or file API by checking whether the path is an existing
' directory. It also places files on the clipboard for pasting and checks for a second running
' instance. actionLogWriter is shared state that LogicLevel.checkAction writes to and flushes.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Diagnostics
Imports ShellContextMenu
Imports System.Windows.Forms

Module LowLevel
    Public watchPath As String
    Public actionLogWriter As StreamWriter

    Sub recycleFileDir(ByVal filename As String)
        ' A path that is not an existing directory, including one that no longer exists, goes to
        ' the file branch.
        If checkDirectory(filename) Then
            My.Computer.FileSystem.DeleteDirectory(filename, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
        Else
            My.Computer.FileSystem.DeleteFile(filename, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
        End If
    End Sub

    Function checkDirectory(ByVal filename As String) As Boolean
        Return Directory.Exists(filename)
    End Function

    Sub deleteFileDir(ByVal filename As String)
        If checkDirectory(filename) Then
            My.Computer.FileSystem.DeleteDirectory(filename, UIOption.OnlyErrorDialogs, RecycleOption.DeletePermanently)
        Else
            File.Delete(filename)
        End If
    End Sub


    Sub copy_to_clipboard(ByVal cut As Boolean, ByVal files() As String)
        ' Besides the path list, a four-byte "Preferred DropEffect" stream is attached; only its
        ' first byte differs between cut and copy.
        Dim data As IDataObject = New DataObject(DataFormats.FileDrop, files)
        Dim moveEffect As New MemoryStream(4)
        Dim dropEffect() As Byte = New Byte() {0, 0, 0, 0}
        If cut Then
            dropEffect(0) = 2
        Else
            dropEffect(0) = 5
        End If
        moveEffect.Write(dropEffect, 0, dropEffect.Length)
        data.SetData("Preferred DropEffect", moveEffect)
        Clipboard.SetDataObject(data)
    End Sub

    Function CheckInstanceOfApp()
        Dim moduleName As String = Process.GetCurrentProcess().MainModule.ModuleName
        Dim processName As String = Path.GetFileNameWithoutExtension(moduleName)
        Dim processes() As Process = Process.GetProcessesByName(processName)
        ' The count includes this process, so any second process with the same executable name
        ' makes this return False.
        If processes.Length > 1 Then
            Return False
        End If
        Return True
    End Function
End Module
