<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ModuleTests
    ''' <summary>
    ''' xUnit makes a new instance per test, so each test starts with empty module lists and queues;
    ''' the assembly attribute runs tests one at a time because they share this static state and the
    ''' current directory.
    ''' </summary>
    Public Sub New()
        resetModules()
    End Sub

    <Fact>
    Public Sub SaveDescThenLoadDescGivesBackWatchPathAndEntries()
        ' saveDesc and loadDesc work in the current directory, so a new folder keeps runs apart.
        Directory.SetCurrentDirectory(newFolder())
        LowLevel.watchPath = "/downloads"
        Dim saved As ClsFileDesc = entry("/downloads/a.zip", "work tax", "invoice")
        saved.action = ActionType.RecycleBin
        saved.systemTag = SystemTag.normal
        saved.actionDate = New DateTime(2027, 3, 5, 10, 20, 30)
        saved.addedDate = New DateTime(2026, 12, 1, 8, 0, 0)
        DescStorage.saveDesc(entries(saved, entry("/downloads/b.txt", "")))
        ' Clearing watchPath shows that loadDesc restores it rather than it being left over.
        LowLevel.watchPath = Nothing

        Dim loaded As New Hashtable
        DescStorage.loadDesc(loaded)

        Assert.Equal("/downloads", LowLevel.watchPath)
        Assert.Equal(2, loaded.Count)
        Dim a As ClsFileDesc = loaded("/downloads/a.zip")
        ' Every saved field must come back equal, the dates to the second.
        Assert.Equal(New Object() {"/downloads/a.zip", ActionType.RecycleBin, "invoice", SystemTag.normal, "work tax", saved.actionDate, saved.addedDate},
                     New Object() {a.path, a.action, a.desc, a.systemTag, a.tag, a.actionDate, a.addedDate})
        ' An entry whose systemTag was never set loads as newFile.
        Assert.Equal(SystemTag.newFile, CType(loaded("/downloads/b.txt"), ClsFileDesc).systemTag)
    End Sub

    <Fact>
    Public Sub DirectoryRefreshMarksVanishedEntriesAndRevivesReturnedOnes()
        Dim watch As String = newFolder()
        Dim kept As String = newFile(watch, "kept.txt")
        Dim returned As String = newFile(watch, "returned.txt")
        Dim added As String = newFile(watch, "added.txt")
        Directory.CreateDirectory(Path.Combine(watch, "folder"))
        Dim vanished As String = Path.Combine(watch, "vanished.txt")
        For Each p As String In New String() {kept, returned, vanished}
            ' Each entry is made normal first; returned is then marked deletedFile although its
            ' file exists.
            LogicLevel.renewFile(p, entry(p, "t"))
            LogicLevel.getFile(p).systemTag = SystemTag.normal
        Next
        LogicLevel.getFile(returned).systemTag = SystemTag.deletedFile

        ' The scan must keep kept, revive returned as newFile, mark vanished deletedFile, and add
        ' added and the subfolder, five entries in all.
        LogicLevel.directoryRefresh(watch)

        Assert.Equal(SystemTag.normal, LogicLevel.getFile(kept).systemTag)
        Assert.Equal(SystemTag.newFile, LogicLevel.getFile(returned).systemTag)
        Assert.Equal(SystemTag.deletedFile, LogicLevel.getFile(vanished).systemTag)
        Assert.Equal(SystemTag.newFile, LogicLevel.getFile(added).systemTag)
        Assert.True(LogicLevel.fileList.Contains(Path.Combine(watch, "folder")))
        Assert.Equal(5, LogicLevel.fileList.Count)
    End Sub

    <Fact>
    Public Sub AttemptRemoveFileForgetsNewEntriesAndKeepsOthersAsDeleted()
        LogicLevel.addFile("/w/new.txt", 0)
        ' Setting normal marks the entry as one the user has dealt with.
        LogicLevel.addFile("/w/described.txt", 0).systemTag = SystemTag.normal

        LogicLevel.attemptRemoveFile("/w/new.txt")
        LogicLevel.attemptRemoveFile("/w/described.txt")

        Assert.False(LogicLevel.fileList.Contains("/w/new.txt"))
        Assert.Equal(SystemTag.deletedFile, LogicLevel.getFile("/w/described.txt").systemTag)
    End Sub

    <Fact>
    Public Sub RefreshTagCountsTagsOfEntriesNotDeleted()
        ' The doubled space in "work  tax" must not count an empty tag; c is deleted, so its tags
        ' are skipped, leaving tax 1 and work 2 in name order.
        LogicLevel.renewFile("/w/a", entry("/w/a", "work  tax"))
        LogicLevel.renewFile("/w/b", entry("/w/b", "work "))
        LogicLevel.renewFile("/w/c", entry("/w/c", "work home"))
        LogicLevel.getFile("/w/c").systemTag = SystemTag.deletedFile

        LogicLevel.refreshTag()

        Assert.Equal(New KeyValuePair(Of String, Integer)() {New KeyValuePair(Of String, Integer)("tax", 1), New KeyValuePair(Of String, Integer)("work", 2)},
                     LogicLevel.tagList.ToArray())
    End Sub

    <Fact>
    Public Sub CheckActionCarriesOutDueActionsAndLogsThem()
        Dim watch As String = newFolder()
        ' On Linux, .NET and Mono take LocalApplicationData from XDG_DATA_HOME, so moveToTrash's
        ' Trash folder lands in a temp folder.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", newFolder())
        Dim doomed As String = Path.Combine(watch, "doomed")
        Directory.CreateDirectory(doomed)
        newFile(doomed, "inside.txt")
        Dim reminded As String = newFile(watch, "reminded.txt")
        Dim notDue As String = newFile(watch, "notdue.txt")
        Dim missing As String = Path.Combine(watch, "missing.txt")
        Dim due As Date = Today.AddDays(-1)
        ' All four are due yesterday; notDue is then moved to today, so checkAction must act on
        ' yesterday's date but not on today's.
        For Each p As String In New String() {doomed, reminded, notDue, missing}
            LogicLevel.renewFile(p, New ClsFileDesc(p, due))
        Next
        LogicLevel.getFile(doomed).action = ActionType.Delete
        LogicLevel.getFile(notDue).action = ActionType.Delete
        LogicLevel.getFile(notDue).actionDate = Today
        LogicLevel.getFile(missing).action = ActionType.RecycleBin
        Dim log As String = Path.Combine(watch, "action.log")
        LowLevel.actionLogWriter = New StreamWriter(log)

        LogicLevel.checkAction()
        ' With the reminder due again, the second run must still leave a single reminder note and
        ' the date a month ahead.
        LogicLevel.getFile(reminded).actionDate = due
        LogicLevel.checkAction()
        LowLevel.actionLogWriter.Close()

        Assert.False(Directory.Exists(doomed))
        Assert.Contains("(Deleted on", LogicLevel.getFile(doomed).desc)
        Assert.True(File.Exists(notDue))
        Assert.Equal("", LogicLevel.getFile(notDue).desc)
        Dim remind As ClsFileDesc = LogicLevel.getFile(reminded)
        Assert.Equal(Today.AddMonths(1), remind.actionDate)
        ' Splitting on the note and subtracting one counts its occurrences.
        Assert.Equal(1, remind.desc.Split(New String() {"(Reminded on"}, StringSplitOptions.None).Length - 1)
        Dim failed As ClsFileDesc = LogicLevel.getFile(missing)
        ' missing.txt does not exist, so its recycle fails: the failure is noted in desc and the
        ' date moved a month ahead.
        Assert.Contains("(Action failed on", failed.desc)
        Assert.Equal(Today.AddMonths(1), failed.actionDate)
        Dim lines() As String = File.ReadAllLines(log)
        Assert.StartsWith("Checking action at ", lines(0))
        Assert.Contains("Delete File: " & doomed, lines)
        Assert.Contains("Recycle File: " & missing, lines)
        Assert.Contains(lines, Function(l) l.Contains("failed: ") AndAlso l.Contains("missing.txt"))
        ' Entries not acted on write nothing to the log.
        Assert.DoesNotContain(lines, Function(l) l.Contains(notDue) OrElse l.Contains(reminded))
    End Sub

    <Fact>
    Public Sub UserRecycleFileDirMovesTheFileIntoTheTrash()
        Dim trash As String = newFolder()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", trash)
        Dim file As String = newFile(newFolder(), "report.pdf")
        LogicLevel.addFile(file, 0)

        LogicLevel.userRecycleFileDir(file)

        Assert.False(System.IO.File.Exists(file))
        Assert.True(System.IO.File.Exists(Path.Combine(trash, "Trash", "files", "report.pdf")))
        Dim info() As String = System.IO.File.ReadAllLines(Path.Combine(trash, "Trash", "info", "report.pdf.trashinfo"))
        Assert.Equal("[Trash Info]", info(0))
        ' newFolder builds on GetTempPath, which is absolute, so Path= matches the path as given.
        Assert.Equal("Path=" & file, info(1))
        Assert.StartsWith("DeletionDate=" & Now.ToString("yyyy-MM-dd"), info(2))
        ' Recycling also drops the entry from fileList.
        Assert.False(LogicLevel.fileList.Contains(file))
    End Sub

    <Fact>
    Public Sub AddTagAndRemoveTagKeepSpaceSeparatedTokens()
        Dim flDesc As ClsFileDesc = entry("/w/a", "")
        flDesc.addTag("a")
        flDesc.addTag("b")
        flDesc.addTag("c")
        flDesc.addTag("b")
        Assert.Equal("a b c", flDesc.tag)
        flDesc.removeTag("b")
        ' removeTag leaves a trailing space, which the next addTag fills rather than doubling.
        Assert.Equal("a c ", flDesc.tag)
        flDesc.addTag("d")
        Assert.Equal("a c d", flDesc.tag)
    End Sub

    <Fact>
    Public Sub IsStringFoundNeedsEveryTermInSomeFieldIgnoringCase()
        Dim flDesc As ClsFileDesc = entry("/w/Report.pdf", "work", "March invoice")
        ' Each term must appear in some field, case ignored and part of a word allowed: report in
        ' the path, INVOICE in desc, wor in the tag.
        Assert.True(flDesc.isStringFound(New String() {"report", "INVOICE", "wor"}))
        Assert.False(flDesc.isStringFound(New String() {"report", "april"}))
        ' No terms at all is a match, which lets an empty search box show every entry.
        Assert.True(flDesc.isStringFound(New String() {}))
    End Sub
End Class
