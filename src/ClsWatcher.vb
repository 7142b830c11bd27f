' Records file and folder creations, deletions and renames in one folder, not its subfolders, into
' shared queues for other code to drain. Each instance's watcher raises events on its own threads;
' the shared handlers enqueue full paths, or old and new path pairs for renames, and set changed
' so a poller can tell something arrived.
Imports System.IO
Imports System.Security.Permissions

Public Class ClsWatcher
    Public Class RenameType
        Public oldPath As String
        Public path As String
    End Class
    ''' <summary>
    ''' Shared, so every instance feeds the same queues and flag. Each queue is locked while it is
    ''' used, since the handlers run on the watcher's threads.
    ''' </summary>
    Public Shared createList As New Queue(Of String)
    Public Shared deleteList As New Queue(Of String)
    Public Shared renameList As New Queue(Of RenameType)
    Public Shared changed As Boolean
    Private watcher As New FileSystemWatcher()
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")> _
    Sub New(ByVal path As String)
        ' Clears the shared flag for all instances, not just this one.
        changed = False
        watcher.Path = path
        watcher.NotifyFilter = (NotifyFilters.LastAccess Or NotifyFilters.LastWrite Or NotifyFilters.FileName Or NotifyFilters.DirectoryName)
        watcher.Filter = ""
        watcher.IncludeSubdirectories = False
        AddHandler watcher.Created, AddressOf OnCreated
        AddHandler watcher.Deleted, AddressOf OnDeleted
        AddHandler watcher.Renamed, AddressOf OnRenamed
        ' Enabled only after the handlers are attached, so no event is raised before they can
        ' queue it.
        watcher.EnableRaisingEvents = True
    End Sub
    Private Shared Sub OnCreated(ByVal source As Object, ByVal e As FileSystemEventArgs)
        SyncLock createList
            createList.Enqueue(e.FullPath)
        End SyncLock
        ' Set outside the lock, after the path is queued.
        changed = True
    End Sub
    Private Shared Sub OnDeleted(ByVal source As Object, ByVal e As FileSystemEventArgs)
        SyncLock deleteList
            deleteList.Enqueue(e.FullPath)
        End SyncLock
        changed = True
    End Sub
    Private Shared Sub OnRenamed(ByVal source As Object, ByVal e As RenamedEventArgs)
        Dim r As RenameType
        r = New RenameType()
        r.oldPath = e.OldFullPath
        r.path = e.FullPath
        SyncLock renameList
            renameList.Enqueue(r)
        End SyncLock
        changed = True
    End Sub
End Class
