' Keeps an in-memory catalogue that maps watched paths to ClsFileDesc entries and keeps it in step
' with the disk. addFile, attemptRemoveFile and renameFile each apply a single change.
' directoryRefresh reconciles the whole catalogue against one directory listing by flagging what
' it finds. attemptRemoveFile drops only entries still tagged newFile and soft-deletes the rest
' through systemTag, which refreshTag and checkAction then skip. checkAction runs due actions
' through LowLevel and writes to its log, so LowLevel.actionLogWriter must be open before it runs.
Imports System.IO
Imports System.Collections
Imports System.Collections.Generic

Module LogicLevel
    ''' <summary>
    ''' Keyed by full path; each value is that path's ClsFileDesc.
    ''' </summary>
    Public fileList As New Hashtable
    ''' <summary>
    ''' Maps each tag word to the number of live entries carrying it. refreshTag rebuilds it
    ''' wholesale, and it is sorted so tags enumerate alphabetically.
    ''' </summary>
    Public tagList As New Generic.SortedDictionary(Of String, Integer)
    Public curTag As String = ""

    Private Function getDefaultActionDate() As Date
        ' AddMonths clamps to the last day of a shorter target month rather than rolling into the
        ' next one.
        Return DateAndTime.Today.AddMonths(1)
    End Function

    Function addFile(ByVal path As String, ByVal isDirectory As Integer)
        Dim flnDesc As ClsFileDesc
        ' A path that is added again has its existing entry reset as if newly added; fields this
        ' branch does not touch are kept.
        If fileList.Contains(path) Then
            flnDesc = fileList(path)
            flnDesc.actionDate = getDefaultActionDate()
            flnDesc.addedDate = Now
            flnDesc.systemTag = SystemTag.newFile
            flnDesc.isDirectory = (isDirectory <> 0)
        Else
            flnDesc = New ClsFileDesc(path, getDefaultActionDate())
            fileList.Add(path, flnDesc)
        End If
        Return flnDesc
    End Function

    Sub removeFile(ByVal path As String)
        fileList.Remove(path)
    End Sub

    Sub attemptRemoveFile(ByVal path As String)
        If fileList.Contains(path) Then
            Dim flnDesc As ClsFileDesc = fileList(path)
            ' Entries still tagged newFile are dropped outright. Any other entry is kept and
            ' marked deletedFile, so its user data survives if the path reappears. An unknown path
            ' is ignored.
            If flnDesc.systemTag = SystemTag.newFile Then
                removeFile(path)
            Else
                flnDesc.systemTag = SystemTag.deletedFile
            End If
        End If
    End Sub

    Function getFile(ByVal path As String) As ClsFileDesc
        If fileList.Contains(path) Then
            Return fileList(path)
        Else
            ' The fresh description is not stored; callers must pass it to renewFile to keep it.
            Return New ClsFileDesc(path, getDefaultActionDate())
        End If
    End Function

    Sub renewFile(ByVal path As String, ByVal desc As ClsFileDesc)
        fileList(path) = desc
    End Sub

    Sub renameFile(ByVal paths As ClsWatcher.RenameType)
        If fileList.Contains(paths.oldPath) Then
            Dim flnDesc As ClsFileDesc = fileList(paths.oldPath)
            fileList.Remove(paths.oldPath)
            ' Moving the same object keeps its tags, action and dates under the new key and
            ' overwrites any entry already there.
            flnDesc.path = paths.path
            fileList(paths.path) = flnDesc
        Else
            ' An unknown old path is treated as a plain addition of the new one.
            Call addFile(paths.path, CInt(checkDirectory(paths.path)))
        End If
    End Sub

    Sub directoryRefresh(ByVal strPath As String)
        Dim direct As New DirectoryInfo(strPath)
        Dim stKey As String
        ' Mark-and-sweep: every entry is unflagged first. GetFiles and GetDirectories list only
        ' the top level of strPath, so any other catalogued path, including entries from other
        ' directories, ends up marked deletedFile below.
        For Each stKey In fileList.Keys
            CType(fileList.Item(stKey), ClsFileDesc).flag = False
        Next

        Dim flInfo As FileInfo
        Dim flnDesc As ClsFileDesc
        Dim dirInfo As DirectoryInfo

        For Each flInfo In direct.GetFiles ' file
            If Not fileList.Contains(flInfo.FullName) Then ' not contains this item
                flnDesc = addFile(flInfo.FullName, CInt(checkDirectory(flInfo.FullName)))
            Else
                flnDesc = getFile(flInfo.FullName)
                If flnDesc.systemTag = SystemTag.deletedFile Then
                    flnDesc.systemTag = SystemTag.newFile
                End If
                fileList(flInfo.FullName) = flnDesc
            End If
            flnDesc.flag = True
        Next

        For Each dirInfo In direct.GetDirectories ' directory
            If Not fileList.Contains(dirInfo.FullName) Then ' not contains this item
                flnDesc = addFile(dirInfo.FullName, CInt(checkDirectory(dirInfo.FullName)))
            Else
                flnDesc = fileList(dirInfo.FullName)
                If flnDesc.systemTag = SystemTag.deletedFile Then
                    flnDesc.systemTag = SystemTag.newFile
                End If
                fileList(dirInfo.FullName) = flnDesc
            End If
            flnDesc.flag = True
        Next

        ' Write-backs are gathered first because storing into fileList while enumerating its
        ' Values would invalidate the enumerator. A flagged entry that was deletedFile comes back
        ' as newFile.
        Dim tempList As New ArrayList
        For Each flnDesc In fileList.Values
            If Not flnDesc.flag Then
                flnDesc.systemTag = SystemTag.deletedFile
            ElseIf flnDesc.systemTag = SystemTag.deletedFile Then
                flnDesc.systemTag = SystemTag.newFile
            End If
            tempList.Add(flnDesc)
        Next
        For Each flnDesc In tempList
            fileList(flnDesc.path) = flnDesc
        Next flnDesc
    End Sub

    Sub refreshTag()
        ' Counts are rebuilt from scratch. Tags are space-separated, so "a  b a" gives a=2 and
        ' b=1; the empty piece from the double space is skipped.
        tagList.Clear()
        For Each flDesc As ClsFileDesc In fileList.Values
            If flDesc.tag Is Nothing Then Continue For
            If flDesc.systemTag = SystemTag.deletedFile Then Continue For
            For Each stTag As String In flDesc.tag.Split(" "c)
                If stTag.Length = 0 Then Continue For
                If tagList.ContainsKey(stTag) Then
                    tagList(stTag) += 1
                Else
                    tagList.Add(stTag, 1)
                End If
            Next
        Next
    End Sub

    Sub checkAction()
        Dim flList As New ArrayList
        Dim flDesc As ClsFileDesc

        ' Compare > 0 means today is after the action date, so an entry comes due the day after
        ' its date, not on it. Due entries are collected first because the actions below write
        ' back into fileList.
        For Each flDesc In fileList.Values
            If Date.Compare(Today, flDesc.actionDate.Date) > 0 And _
                Not flDesc.systemTag = SystemTag.deletedFile Then
                flList.Add(flDesc)
            End If
        Next
        ' Nothing is logged when nothing is due.
        If flList.Count = 0 Then Exit Sub

        LowLevel.actionLogWriter.WriteLine("Checking action at " + Now.ToString())
        For Each flDesc In flList
            Try
                Select Case flDesc.action
                    Case ActionType.Delete
                        LowLevel.actionLogWriter.WriteLine("Delete File: " + flDesc.path)
                        LowLevel.deleteFileDir(flDesc.path)
                        flDesc.desc &= " (Deleted on " & Today.Date.ToString() & ")"
                        fileList(flDesc.path) = flDesc
                    Case ActionType.RecycleBin
                        LowLevel.actionLogWriter.WriteLine("Recycle File: " + flDesc.path)
                        LowLevel.recycleFileDir(flDesc.path)
                        flDesc.desc &= " (Recycled on " & (Today.Date).ToString() & ")"
                        fileList(flDesc.path) = flDesc
                    Case ActionType.Remind
                        flDesc.actionDate = getDefaultActionDate()
                        flDesc.systemTag = SystemTag.newFile
                        ' The reminder note is appended only once, while the date moves a month
                        ' ahead on every trigger.
                        If flDesc.desc.IndexOf("(Reminded on") = -1 Then
                            flDesc.desc &= " (Reminded on " & (Today.Date).ToString() & ")"
                        End If
                        fileList(flDesc.path) = flDesc
                End Select
            Catch ex As IOException
                LowLevel.actionLogWriter.WriteLine("Aciton failed: " + ex.Message())
                flDesc.actionDate = getDefaultActionDate()
                flDesc.desc &= " (Action failed on " & Now.ToString() & ")"
                fileList(flDesc.path) = flDesc
            End Try
        Next
        LowLevel.actionLogWriter.Flush()
    End Sub

    Sub userRecycleFileDir(ByVal filename As String)
        Try
            ' The catalogue is updated only after the disk operation succeeds. An IOException
            ' leaves the entry untouched and is reported to the user.
            LowLevel.recycleFileDir(filename)
            LogicLevel.attemptRemoveFile(filename)
        Catch Ex As IOException
            MsgBox("Error occur when recycling file: " + filename + vbCrLf + Ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Sub userDeleteFileDir(ByVal filename As String)
        Try
            ' Same order as userRecycleFileDir, but the removal is permanent.
            LowLevel.deleteFileDir(filename)
            LogicLevel.attemptRemoveFile(filename)
        Catch Ex As IOException
            MsgBox("Error occur when deleting file: " + filename + vbCrLf + Ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Module
