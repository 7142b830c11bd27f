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
    ''' <summary>
    ''' Reads what saveDesc writes, in its order: the version line is skipped, the watch path set,
    ''' and each entry stored under its path. Nothing happens when desc.dat does not exist.
    ''' </summary>
    Public Sub loadDesc(ByVal list As Hashtable)
        If Not File.Exists(DESC_FILE_NAME) Then Exit Sub
        Dim sr As New StreamReader(DESC_FILE_NAME)
        sr.ReadLine()
        watchPath = sr.ReadLine()
        sr.ReadLine()
        While sr.Peek() <> -1
            Dim v As New ClsFileDesc(sr.ReadLine(), Nothing)
            v.action = CInt(sr.ReadLine())
            v.desc = sr.ReadLine()
            v.systemTag = CInt(sr.ReadLine())
            v.tag = sr.ReadLine()
            v.actionDate = New DateTime(CLng(sr.ReadLine()))
            v.addedDate = New DateTime(CLng(sr.ReadLine()))
            sr.ReadLine()
            list(v.path) = v
        End While
        sr.Close()
    End Sub
End Module
