''' <summary>
''' Temporary folders, clean module state and a Form1 started the way the program starts it.
''' </summary>
Friend Module TestFolders
    Function newFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Function newFile(ByVal folder As String, ByVal name As String, Optional ByVal size As Integer = 1) As String
        Dim file As String = Path.Combine(folder, name)
        System.IO.File.WriteAllBytes(file, New Byte(size - 1) {})
        Return file
    End Function

    Sub resetModules()
        LogicLevel.fileList.Clear()
        LogicLevel.tagList.Clear()
        LogicLevel.curTag = ""
        ClsWatcher.createList.Clear()
        ClsWatcher.deleteList.Clear()
        ClsWatcher.renameList.Clear()
    End Sub

    ''' <summary>
    ''' Makes a new folder the current one, with a desc.dat that names watch and holds entries, and
    ''' shows a Form1 there.
    ''' </summary>
    Function startForm(ByVal watch As String, Optional ByVal entries As Hashtable = Nothing) As Form1
        resetModules()
        Directory.SetCurrentDirectory(newFolder())
        LowLevel.watchPath = watch
        DescStorage.saveDesc(If(entries, New Hashtable))
        LowLevel.watchPath = Nothing
        Dim form As New Form1()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Function entry(ByVal path As String, ByVal tag As String, Optional ByVal desc As String = "") As ClsFileDesc
        Dim flDesc As New ClsFileDesc(path, Today.AddMonths(1))
        flDesc.tag = tag
        flDesc.desc = desc
        Return flDesc
    End Function

    Function entries(ByVal ParamArray list() As ClsFileDesc) As Hashtable
        Dim table As New Hashtable
        For Each flDesc As ClsFileDesc In list
            table(flDesc.path) = flDesc
        Next
        Return table
    End Function

    ''' <summary>
    ''' The paths of the rows shown, in their order.
    ''' </summary>
    Function rows(ByVal form As Form1) As List(Of String)
        Dim paths As New List(Of String)
        For Each item As ListViewItem In form.ListView1.Items
            paths.Add(CStr(item.Tag))
        Next
        Return paths
    End Function

    Sub selectRows(ByVal form As Form1, ByVal ParamArray paths() As String)
        For Each item As ListViewItem In form.ListView1.Items
            item.Selected = Array.IndexOf(paths, item.Tag) <> -1
        Next
    End Sub

    ''' <summary>
    ''' Pumps the form's messages, its timer among them, until done gives True or ten seconds pass.
    ''' </summary>
    Function waitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Now.AddSeconds(10)
        While Not done() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        Return done()
    End Function
End Module
