Imports System.Reflection

''' <summary>
''' Each test starts Form1 through startForm on its own folders, drives it through its controls,
''' reads rows back in shown order, and closes the form so its descriptions and log are written.
''' </summary>
Public Class Form1Tests
    <Fact>
    Public Sub StartListsTheWatchFolderFollowsItAndSavesOnClose()
        Dim watch As String = newFolder()
        Dim a As String = newFile(watch, "a.txt")
        Dim form As Form1 = startForm(watch)
        ' Files already in the folder come from the start-up scan, before any timer tick.
        Assert.Equal(New String() {a}, rows(form))

        Dim b As String = newFile(watch, "b.txt")
        ' This row can come only from the watcher's queue drained by the timer, which waitFor's
        ' message pumping lets run.
        Assert.True(waitFor(Function() rows(form).Contains(b)))
        form.Close()

        ' A fresh table shows what FormClosing saved, folder included, since startForm cleared
        ' LowLevel.watchPath before the form loaded.
        Dim saved As New Hashtable
        DescStorage.loadDesc(saved)
        Assert.Equal(watch, LowLevel.watchPath)
        Assert.True(saved.Contains(a) AndAlso saved.Contains(b))
    End Sub

    <Fact>
    Public Sub FilesArrivingWhileTheTimerDrainsAreAllListed()
        Dim watch As String = newFolder()
        Dim form As Form1 = startForm(watch)
        ' Files keep arriving on another thread while the timer drains the queues, so none of the
        ' 3000 may be lost between the locked drains and the changed flag.
        Dim writer As New Threading.Thread(Sub()
                                               For i As Integer = 1 To 3000
                                                   newFile(watch, i & ".txt")
                                                   Threading.Thread.Sleep(1)
                                               Next
                                           End Sub)
        writer.Start()

        Assert.True(waitFor(Function() rows(form).Count = 3000))
        form.Close()
    End Sub

    <Fact>
    Public Sub TimerDrainsQueuedRenames()
        Dim watch As String = newFolder()
        Dim a As String = newFile(watch, "a.txt")
        ' The entry carries tag "work" to show that a rename keeps an entry's details.
        Dim form As Form1 = startForm(watch, entries(entry(Path.Combine(watch, "a.txt"), "work")))
        Dim rename As New ClsWatcher.RenameType()
        rename.oldPath = a
        rename.path = Path.Combine(watch, "renamed.txt")
        ' Queuing the rename directly and setting changed reaches Timer1_Tick without renaming
        ' anything on disk.
        ClsWatcher.renameList.Enqueue(rename)
        ClsWatcher.changed = True

        Assert.True(waitFor(Function() rows(form).Contains(rename.path)))
        Assert.False(LogicLevel.fileList.Contains(a))
        Assert.Equal("work", LogicLevel.getFile(rename.path).tag)
        form.Close()
    End Sub

    <Fact>
    Public Sub ChoosingATagNarrowsTheListAndAllWidensIt()
        Dim watch As String = newFolder()
        Dim a As String = newFile(watch, "a.txt")
        Dim b As String = newFile(watch, "b.txt")
        Dim c As String = newFile(watch, "c.txt")
        Dim form As Form1 = startForm(watch, entries(entry(a, "work"), entry(c, "home work")))
        ' Counts read home (1) from c and work (2) from a and c, after "(All)".
        Assert.Equal(New Object() {"(All)", "home (1)", "work (2)"}, form.tagListBox.Items.Cast(Of Object)().ToArray())

        ' Setting SelectedIndex raises SelectedIndexChanged, which sets curTag to "work" and
        ' redraws.
        form.tagListBox.SelectedIndex = 2
        Assert.Equal(New String() {a, c}, rows(form).OrderBy(Function(p) p))
        form.tagListBox.SelectedIndex = 0
        Assert.Equal(3, rows(form).Count)
        form.Close()
    End Sub

    <Fact>
    Public Sub TwoSearchWordsShowTheEntriesHoldingBoth()
        Dim watch As String = newFolder()
        Dim a As String = newFile(watch, "a.txt")
        Dim b As String = newFile(watch, "b.txt")
        Dim form As Form1 = startForm(watch, entries(entry(a, "zebra", "quokka"), entry(b, "zebra")))

        ' Leading and doubled spaces must yield no empty words; b lacks quokka, so only a remains.
        form.searchTextBox.Text = " quokka  zebra"

        Assert.Equal(New String() {a}, rows(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub SaveStoresDetailsAndMarksTheEntryNormal()
        Dim watch As String = newFolder()
        Dim a As String = newFile(watch, "a.txt")
        Dim form As Form1 = startForm(watch)
        ' Selecting the row fills the detail controls before they are overwritten below.
        selectRows(form, a)

        form.descTextBox.Text = "tax papers"
        form.actionComboBox.SelectedIndex = 2
        form.actionDatePicker.Value = Today.AddDays(5)
        form.saveButton.PerformClick()

        Dim saved As ClsFileDesc = LogicLevel.getFile(a)
        Assert.Equal("tax papers", saved.desc)
        Assert.Equal(ActionType.Delete, saved.action)
        ' Only the date part is compared, as the picker's value may carry a time of day.
        Assert.Equal(Today.AddDays(5), saved.actionDate.Date)
        Assert.Equal(SystemTag.normal, saved.systemTag)
        form.Close()
    End Sub

    <Fact>
    Public Sub AddTagTwiceGivesItOnceAndRemoveTagTakesItOff()
        Dim watch As String = newFolder()
        Dim a As String = newFile(watch, "a.txt")
        Dim b As String = newFile(watch, "b.txt")
        Dim form As Form1 = startForm(watch)
        selectRows(form, a, b)
        form.tagTextBox.Text = "work"

        form.addTagButton.PerformClick()
        ' The second click must not add the tag again; item 1 follows "(All)".
        form.addTagButton.PerformClick()
        Assert.Equal("work", LogicLevel.getFile(a).tag)
        Assert.Equal("work (2)", form.tagListBox.Items(1))

        selectRows(form, b)
        form.removeTagButton.PerformClick()
        ' Trimmed because removeTag can leave a trailing space.
        Assert.Equal("", LogicLevel.getFile(b).tag.Trim())
        Assert.Equal("work (1)", form.tagListBox.Items(1))
        form.Close()
    End Sub

    <Fact>
    Public Sub CopyAndCutPutTheSelectedPathsOnTheClipboard()
        Dim watch As String = newFolder()
        Dim a As String = newFile(watch, "a.txt")
        Dim b As String = newFile(watch, "b.txt")
        Dim form As Form1 = startForm(watch)
        selectRows(form, a, b)

        ' Copy and cut are checked in turn; each pair holds the first byte expected in the
        ' Preferred DropEffect stream, whose other three bytes are zero.
        For Each item As KeyValuePair(Of ToolStripMenuItem, Byte) In {New KeyValuePair(Of ToolStripMenuItem, Byte)(form.copyMenuItem, 5), New KeyValuePair(Of ToolStripMenuItem, Byte)(form.cutMenuItem, 2)}
            item.Key.PerformClick()
            Dim data As IDataObject = Clipboard.GetDataObject()
            ' Ordered before comparing, as the clipboard need not keep row order.
            Assert.Equal(New String() {a, b}, CType(data.GetData(DataFormats.FileDrop), String()).OrderBy(Function(p) p))
            Assert.Equal(New Byte() {item.Value, 0, 0, 0}, CType(data.GetData("Preferred DropEffect"), MemoryStream).ToArray())
        Next
        form.Close()
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheFileFromDiskAndList()
        Dim watch As String = newFolder()
        Dim a As String = newFile(watch, "a.txt")
        Dim b As String = newFile(watch, "b.txt")
        Dim form As Form1 = startForm(watch)
        selectRows(form, a)

        form.deleteMenuItem.PerformClick()

        Assert.False(File.Exists(a))
        ' The row goes at once, without a timer tick.
        Assert.Equal(New String() {b}, rows(form))
        form.Close()
    End Sub

    <Fact>
    Public Sub FileSizeHeaderSortsByRawSizeAndASecondClickReverses()
        Dim watch As String = newFolder()
        Dim big As String = newFile(watch, "a.bin", 1000)
        Dim small As String = newFile(watch, "b.bin", 900)
        Dim huge As String = newFile(watch, "c.bin")
        Using stream As New FileStream(huge, FileMode.Open)
            ' 3L keeps the product Long: 3 * 1024 * 1024 * 1024 = 3,221,225,472, past Integer's
            ' maximum of 2,147,483,647.
            stream.SetLength(3L * 1024 * 1024 * 1024)
        End Using
        Dim form As Form1 = startForm(watch)
        ' OnColumnClick is protected, so reflection invokes it to raise ColumnClick as a header
        ' click would.
        Dim clickHeader As MethodInfo = GetType(ListView).GetMethod("OnColumnClick", BindingFlags.NonPublic Or BindingFlags.Instance)

        clickHeader.Invoke(form.ListView1, New Object() {New ColumnClickEventArgs(2)})
        Assert.Equal(New String() {small, big, huge}, rows(form))
        clickHeader.Invoke(form.ListView1, New Object() {New ColumnClickEventArgs(2)})
        ' A second click on the same column reverses the order.
        Assert.Equal(New String() {huge, big, small}, rows(form))
        form.Close()
    End Sub
End Class
