Imports System.IO

''' <summary>
''' The main window: lists the watched folder's entries and gives the module commands to the user.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Set only after Load passes the single-instance check and the folder choice, so Nothing in
    ''' FormClosing marks a start that never began watching.
    ''' </summary>
    Private watcher As ClsWatcher
    ''' <summary>
    ''' The day of the last checkAction, so that the timer runs it again once the date changes.
    ''' </summary>
    Private lastCheckDate As Date
    ''' <summary>
    ''' ListView1 gets this sorter only on the first header click, so until then rows keep the order
    ''' Explorer.showListView builds.
    ''' </summary>
    Private sorter As New RowSorter()
    ''' <summary>
    ''' The path whose entry the detail controls show, so that a row selected again after the list
    ''' is shown keeps what the user typed.
    ''' </summary>
    Private detailsPath As String

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Not LowLevel.CheckInstanceOfApp() Then
            MsgBox("Download Secretary is already running.", MsgBoxStyle.Exclamation)
            Me.Close()
            Return
        End If
        ' Opened to append in the current directory, so each start adds to action.log rather than
        ' replacing it; checkAction writes its lines here.
        LowLevel.actionLogWriter = New StreamWriter("action.log", True)
        DescStorage.loadDesc(LogicLevel.fileList)
        ' loadDesc also restores LowLevel.watchPath from the saved descriptions, so the folder
        ' dialog comes after it and appears only when no folder was saved.
        If String.IsNullOrEmpty(LowLevel.watchPath) Then
            Dim dialog As New FolderBrowserDialog()
            dialog.Description = "Choose the folder to watch"
            ' Cancelling leaves watcher Nothing, so FormClosing saves nothing.
            If dialog.ShowDialog() <> DialogResult.OK Then
                Me.Close()
                Return
            End If
            LowLevel.watchPath = dialog.SelectedPath
        End If
        watcher = New ClsWatcher(LowLevel.watchPath)
        ' The scan marks entries whose item is gone as deletedFile and gives items on disk that
        ' are new or have come back the newFile tag.
        LogicLevel.directoryRefresh(LowLevel.watchPath)
        LogicLevel.checkAction()
        ' Recording today here keeps the timer from running checkAction a second time on the same
        ' day.
        lastCheckDate = Today
        ' Explorer is bound to ListView1 before refreshTags, whose showList fills the list through
        ' Explorer.showListView; the timer starts last, so no tick runs before that.
        Explorer.init(ListView1)
        refreshTags()
        Timer1.Start()
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' A start that stopped before watching has nothing of its own to save.
        If watcher Is Nothing Then Return
        DescStorage.saveDesc(LogicLevel.fileList)
        LowLevel.actionLogWriter.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' The flag is cleared before the queues are drained, so a set made while they drain is
        ' still seen on a later tick; each queue is locked only while it is emptied.
        If ClsWatcher.changed Then
            ClsWatcher.changed = False
            SyncLock ClsWatcher.createList
                ' Creations are drained before deletions, so a file made and removed between two
                ' ticks is added and then handed to attemptRemoveFile in the same tick.
                While ClsWatcher.createList.Count > 0
                    Dim path As String = ClsWatcher.createList.Dequeue()
                    LogicLevel.addFile(path, CInt(LowLevel.checkDirectory(path)))
                End While
            End SyncLock
            SyncLock ClsWatcher.deleteList
                While ClsWatcher.deleteList.Count > 0
                    LogicLevel.attemptRemoveFile(ClsWatcher.deleteList.Dequeue())
                End While
            End SyncLock
            SyncLock ClsWatcher.renameList
                While ClsWatcher.renameList.Count > 0
                    LogicLevel.renameFile(ClsWatcher.renameList.Dequeue())
                End While
            End SyncLock
            ' One recount and redraw after all three queues, not one per path.
            refreshTags()
        End If
        ' Clearing the flag before showList keeps a request made during the redraw for the next
        ' tick.
        If Explorer.requireRefresh Then
            Explorer.requireRefresh = False
            showList()
        End If
        ' Comparing dates rather than times runs checkAction once after midnight while the program
        ' stays open.
        If lastCheckDate <> Today Then
            LogicLevel.checkAction()
            lastCheckDate = Today
            refreshTags()
        End If
    End Sub

    ''' <summary>
    ''' Shows the entries that are not deleted, carry curTag when it is set, and hold every search
    ''' word.
    ''' </summary>
    Private Sub showList()
        ' RemoveEmptyEntries drops the gaps from leading or doubled spaces, so " quokka  zebra"
        ' gives two words; an empty box gives none, which isStringFound accepts for every entry.
        Dim words() As String = searchTextBox.Text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim paths As New List(Of String)
        For Each flDesc As ClsFileDesc In LogicLevel.fileList.Values
            If flDesc.systemTag = SystemTag.deletedFile Then Continue For
            ' Tags match as whole space-separated tokens: with tag "home work", curTag "work"
            ' matches, while a tag "homework" would not.
            If LogicLevel.curTag <> "" AndAlso Array.IndexOf(flDesc.tag.Split(" "c), LogicLevel.curTag) = -1 Then Continue For
            If flDesc.isStringFound(words) Then paths.Add(flDesc.path)
        Next
        ' Selected paths are read before showListView rebuilds the rows, then reselected by Tag,
        ' so a redraw keeps the user's selection.
        Dim selected() As String = selectedPaths()
        Explorer.showListView(paths, ListView1)
        For Each item As ListViewItem In ListView1.Items
            item.Selected = Array.IndexOf(selected, item.Tag) <> -1
        Next
        ' A column order picked earlier is applied again to the rebuilt rows; before any header
        ' click the sorter is Nothing and rows stay as built.
        If ListView1.ListViewItemSorter IsNot Nothing Then ListView1.Sort()
    End Sub

    Private Sub showTagList()
        tagListBox.Items.Clear()
        ' Index 0 is "(All)", so tagList entry i sits at index i + 1, and each item reads "tag
        ' (count)", e.g. "work (2)".
        tagListBox.Items.Add("(All)")
        For Each pair As KeyValuePair(Of String, Integer) In LogicLevel.tagList
            tagListBox.Items.Add(pair.Key & " (" & pair.Value & ")")
        Next
    End Sub

    ''' <summary>
    ''' Recounts tags from fileList, then redraws the tag list and the rows; used after any change
    ''' to entries or tags.
    ''' </summary>
    Private Sub refreshTags()
        LogicLevel.refreshTag()
        showTagList()
        showList()
    End Sub

    Private Function selectedPaths() As String()
        Dim paths As New List(Of String)
        For Each item As ListViewItem In ListView1.SelectedItems
            paths.Add(CStr(item.Tag))
        Next
        Return paths.ToArray()
    End Function

    Private Sub tagListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tagListBox.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is chosen, as after showTagList clears the items;
        ' curTag is then left unchanged.
        If tagListBox.SelectedIndex < 0 Then Return
        ' Tags hold no spaces, so an item "tag (count)" starts with its tag.
        LogicLevel.curTag = If(tagListBox.SelectedIndex = 0, "", CStr(tagListBox.SelectedItem).Split(" "c)(0))
        showList()
    End Sub

    Private Sub searchTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles searchTextBox.TextChanged
        showList()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.SelectedIndexChanged
        ' Only the first selected row feeds the detail controls; with no selection they keep their
        ' last values.
        If ListView1.SelectedItems.Count = 0 OrElse ListView1.SelectedItems(0).Tag = detailsPath Then Return
        detailsPath = ListView1.SelectedItems(0).Tag
        Dim flDesc As ClsFileDesc = LogicLevel.getFile(detailsPath)
        descTextBox.Text = flDesc.desc
        ' The index is the ActionType value cast to Integer, so the combo's items must follow the
        ' enum's order; saveButton casts it back.
        actionComboBox.SelectedIndex = CInt(flDesc.action)
        actionDatePicker.Value = flDesc.actionDate
    End Sub

    Private Sub saveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles saveButton.Click
        If ListView1.SelectedItems.Count = 0 Then Return
        ' Only the first selected row is saved, however many are selected.
        Dim path As String = CStr(ListView1.SelectedItems(0).Tag)
        Dim flDesc As ClsFileDesc = LogicLevel.getFile(path)
        flDesc.desc = descTextBox.Text
        ' Index 2 becomes ActionType.Delete, as the save test expects.
        flDesc.action = CType(actionComboBox.SelectedIndex, ActionType)
        flDesc.actionDate = actionDatePicker.Value
        ' The user has dealt with it, so a removal keeps it as deletedFile.
        flDesc.systemTag = SystemTag.normal
        LogicLevel.renewFile(path, flDesc)
        showList()
    End Sub

    ''' <summary>
    ''' One handler serves both buttons, told apart by sender; the text in tagTextBox is added to or
    ''' removed from every selected row before tag counts are rebuilt.
    ''' </summary>
    Private Sub tagButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles addTagButton.Click, removeTagButton.Click
        For Each path As String In selectedPaths()
            Dim flDesc As ClsFileDesc = LogicLevel.getFile(path)
            If sender Is addTagButton Then flDesc.addTag(tagTextBox.Text) Else flDesc.removeTag(tagTextBox.Text)
            LogicLevel.renewFile(path, flDesc)
        Next
        refreshTags()
    End Sub

    Private Sub clipboardMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles copyMenuItem.Click, cutMenuItem.Click
        ' Cut versus copy is chosen by sender; both put the selected paths on the clipboard as a
        ' file drop.
        LowLevel.copy_to_clipboard(sender Is cutMenuItem, selectedPaths())
    End Sub

    Private Sub removeMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles recycleMenuItem.Click, deleteMenuItem.Click
        For Each path As String In selectedPaths()
            ' Recycle or permanent delete is chosen by sender; refreshTags then drops the rows at
            ' once, without waiting for the watcher.
            If sender Is recycleMenuItem Then LogicLevel.userRecycleFileDir(path) Else LogicLevel.userDeleteFileDir(path)
        Next
        refreshTags()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' A click on the sorted column flips order between 1 and -1; another column starts
        ' ascending. Two clicks on column 2 give 900, 1000, 3 GiB, then the reverse.
        If sorter.column = e.Column Then
            sorter.order = -sorter.order
        Else
            sorter.column = e.Column
            sorter.order = 1
        End If
        ListView1.ListViewItemSorter = sorter
        ListView1.Sort()
    End Sub

    ''' <summary>
    ''' Orders rows by one column: File Size by the raw size and Date Modified by the ticks that
    ''' Explorer.showListView keeps in the subitem's Tag, the others by their text.
    ''' </summary>
    Private Class RowSorter
        Implements IComparer
        ''' <summary>
        ''' -1 until the first header click, which sets it before Compare is ever called.
        ''' </summary>
        Public column As Integer = -1
        Public order As Integer = 1
        ''' <summary>
        ''' Multiplying by order flips the sign for a descending sort; Tags compare as Long, so a
        ''' 3,221,225,472-byte size past Integer's range still sorts after 1000.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim a As ListViewItem.ListViewSubItem = CType(x, ListViewItem).SubItems(column)
            Dim b As ListViewItem.ListViewSubItem = CType(y, ListViewItem).SubItems(column)
            Select Case column
                Case 2, 3
                    Return order * CLng(a.Tag).CompareTo(CLng(b.Tag))
                Case Else
                    Return order * String.Compare(a.Text, b.Text)
            End Select
        End Function
    End Class
End Class
