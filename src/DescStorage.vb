Imports System.IO

Module DescStorage
    Private Const DESC_FILE_NAME As String = "desc.dat"
    ''' <summary>
    ''' Writes a version line, the watch path and a blank line. Each entry then gets seven lines and
    ''' a blank, and readers must keep this order.
    ''' </summary>
    Public Sub saveDesc(ByVal list As Hashtable)
        Dim sw As New StreamWriter(DESC_FILE_NAME)
        sw.WriteLine(Application.ProductVersion)
        sw.WriteLine(watchPath)
        sw.WriteLine()
        For Each v As ClsFileDesc In list.Values
            sw.WriteLine(v.path)
            sw.WriteLine(CInt(v.action))
            sw.WriteLine(v.desc)
            sw.WriteLine(CInt(v.systemTag))
            sw.WriteLine(v.tag)
            sw.WriteLine(v.actionDate.Ticks)
            sw.WriteLine(v.addedDate.Ticks)
            sw.WriteLine()
        Next
        sw.Close()
    End Sub
End Module
