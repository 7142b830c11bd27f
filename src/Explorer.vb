Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.text
Imports System.Drawing
Imports ShellContextMenu


''' <summary>
''' Builds ListView rows for paths and fills their small icons from a background worker, caching
''' file details and icons by key.
''' </summary>
Module Explorer
    ' Holds our small file icons
    Public fileIconList As New ImageList()

    ' A HashTable to store whether a certain file icon already
    ' exists in the ImageList so we don't have to extract it again
    Private fileIconListHash As New Hashtable()

    'Keep filenfo in a table for faster query
    Private fileItemInfoTable As New Hashtable()


    ' This worker thread resolves icons in the background
    Dim WithEvents iconResolveWorker As New BackgroundWorker()

    ' In this list we store the pending work for the background thread
    Public workerTodoList As New List(Of String)

    ''' <summary>
    ''' Next index into workerTodoList for the worker. It returns to 0 after each pass.
    ''' </summary>
    Private workerTodoPointer As Integer = 0

    ' Indicates whether the calling code shold call Refresh() of our
    ' associated ListView control. The Background thread sets this flag
    ' when it requires a refresh. The calling code has to reset the flag
    ' once it acts on it. Therefore we use a public field here. 
    Public requireRefresh As Boolean = False

    ''' <summary>
    ''' Auto lets the platform choose the ANSI or Unicode entry point, matching the ByValTStr
    ''' fields.
    ''' </summary>
    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, _
     ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, _
     ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Const SHGFI_ICON As Integer = 256 ' get icon
    Private Const SHGFI_SMALLICON As Integer = 1 ' get small icon
    Private Const SHGFI_LARGEICON As Integer = 0
    Private Const MAX_PATH As Integer = 260
    Private Structure SHFILEINFO
        Public hIcon As IntPtr ' : icon
        Public iIcon As Integer ' : icoIndex in system ImageList
        Public dwAttributes As Integer ' : SFGAO_ flags
        ''' <summary>
        ''' These fixed sizes must match the native structure, or Marshal.SizeOf and the returned
        ''' fields go wrong.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    Private Structure fileItemInfo
        Public lastWriteTime As DateTime
        Public fileLen As Long
        Public ext As String
        Public isDir As Boolean
    End Structure

    Public Sub init(ByVal listview1 As ListView)
        listview1.SmallImageList = fileIconList
        listview1.View = View.Details
        listview1.Columns.Add("File Name", 150, HorizontalAlignment.Left)
        listview1.Columns.Add("File Type", 80, HorizontalAlignment.Left)
        listview1.Columns.Add("File Size", 80, HorizontalAlignment.Right)
        listview1.Columns.Add("Date Modified", 150, HorizontalAlignment.Left)
        listview1.Columns.Add("Description", 150, HorizontalAlignment.Left)
        listview1.Columns.Add("Tags", 150, HorizontalAlignment.Left)
    End Sub
    ' Fill the listview with files and icons.
    ' The icons are extracted in the background.
    Public Sub showListView(ByVal pathList As List(Of String), ByVal listview1 As ListView)

        ' Load the needed items into our pending list for 
        ' the background thread.
        Dim iconList As New List(Of String)
        Dim itemsArray(0 To pathList.Count - 1) As ListViewItem
        Dim itemCount = 0
        Dim itemInfo As fileItemInfo
        For Each itemPath As String In pathList
            Try
                ' Entries are only added here, never refreshed, so size and date stay as first
                ' read for a path.
                If fileItemInfoTable.Contains(itemPath) Then
                    itemInfo = fileItemInfoTable(itemPath)
                Else
                    itemInfo.ext = Path.GetExtension(itemPath)
                    itemInfo.isDir = checkDirectory(itemPath)
                    itemInfo.lastWriteTime = File.GetLastWriteTime(itemPath)
                    Try
                        ' Size falls back to 0 whenever FileLen throws.
                        itemInfo.fileLen = FileLen(itemPath)
                    Catch ex As Exception
                        itemInfo.fileLen = 0
                    End Try
                    fileItemInfoTable(itemPath) = itemInfo

                End If

                Dim item1 As ListViewItem = New ListViewItem
                ' Most files share one key per extension, so each type's icon is extracted once.
                Dim key = getFileIconListKey(itemPath)
                If fileIconListHash.Contains(key) Then
                    item1.ImageKey = key
                Else
                    ' The row gets no ImageKey now and shows its icon only after the worker adds
                    ' it and the list is refreshed.
                    iconList.Add(itemPath)
                End If
                item1.Tag = itemPath
                item1.Text = itemPath.Substring(itemPath.LastIndexOf("\"c) + 1)

                If itemInfo.isDir = True Then
                    item1.SubItems.Add("Folder")
                Else
                    'extention may be null for some file

                    item1.SubItems.Add(itemInfo.ext.ToString + " File")
                End If
                ' N0 adds group separators, e.g. 1234567 shows as "1,234,567" in en-US. Tag keeps
                ' the raw integer.
                Dim sub2 As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem(item1, String.Format("{0:N0}", itemInfo.fileLen))
                sub2.Tag = itemInfo.fileLen
                item1.SubItems.Add(sub2)
                Dim sub3 As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem(item1, itemInfo.lastWriteTime.ToString)
                ' Tag keeps ticks as a string beside the display text.
                sub3.Tag = itemInfo.lastWriteTime.Ticks.ToString()
                item1.SubItems.Add(sub3)
                ' Description and tag columns are added only for paths with a record, so other
                ' rows have four subitems.
                If fileList.Contains(itemPath) Then
                    Dim filedesc = CType(fileList(itemPath), ClsFileDesc)
                    item1.SubItems.Add(filedesc.desc)
                    item1.SubItems.Add(filedesc.tag)
                End If
                itemsArray(itemCount) = item1
                itemCount += 1
            Catch ex As Exception
                MsgBox(itemPath + ":" + ex.Message)
            End Try
        Next
        listview1.BeginUpdate()
        listview1.Items.Clear()
        listview1.AutoArrange = False

        ' Add the previously created array of items, without the slots of paths that failed
        ReDim Preserve itemsArray(itemCount - 1)
        If itemCount > 0 Then listview1.Items.AddRange(itemsArray)
        listview1.EndUpdate()

        If iconList.Count > 0 Then
            workerTodoList.AddRange(iconList)

            ' A busy worker still sees the appended paths, because its loop rereads Count.
            If Not iconResolveWorker.IsBusy Then iconResolveWorker.RunWorkerAsync()
        End If
        ' The above code will trigger iconResolveWorker.DoWork(...)
    End Sub

    ' A helper to query an icon from the OS
    Private Sub AddImages(ByVal key As String, ByVal strFileName As String)
        If fileIconListHash.Contains(key) Then Return

        Try
            ' Store the insert index for this file icon - 'ImageList.Add(...) does not return it
            fileIconListHash.Add(key, fileIconList.Images.Count)

            ' Create and query a new Struct
            Dim shinfo As New SHFILEINFO
            ' Buffers are prefilled to the marshalled lengths of MAX_PATH and 80.
            shinfo.szDisplayName = New String(Chr(0), MAX_PATH)
            shinfo.szTypeName = New String(Chr(0), 80)

            ' ICON Or SMALLICON (257) puts a small icon handle into hIcon.
            SHGetFileInfo(strFileName, _
             0, shinfo, _
             Marshal.SizeOf(shinfo), _
             SHGFI_ICON Or SHGFI_SMALLICON)

            ' Retrieve icon
            Dim iconTmp As Icon = Icon.FromHandle(shinfo.hIcon)

            ' Copy icon into ImageList
            fileIconList.Images.Add(key, iconTmp.ToBitmap())
            ' The shell's icon handle is ours to free once the bitmap is copied.
            DestroyIcon(shinfo.hIcon)
        Catch
        End Try
    End Sub

    ' The background thread procedure
    Private Sub iconResolveWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles iconResolveWorker.DoWork

        Dim todoFile As String
        ' Count is read on every pass, so paths added while running are handled too.
        While workerTodoPointer < workerTodoList.Count
            ' Resolve a pending item
            todoFile = workerTodoList.Item(workerTodoPointer)
            AddImages(getFileIconListKey(todoFile), todoFile)
            workerTodoPointer += 1
        End While

        ' Indicate to the calling procedure that a refresh is needed
        workerTodoPointer = 0
        requireRefresh = True
    End Sub
    'get different key for exe,ico,others based on extension.

    Function getFileIconListKey(ByVal filepath As String) As String
        Dim dotPos As Integer = filepath.LastIndexOf(".")
        If dotPos = -1 Then Return filepath
        Dim extension = filepath.Substring(dotPos + 1, filepath.Length - dotPos - 1)
        If String.Compare(extension, "exe", StringComparison.OrdinalIgnoreCase) = 0 Or String.Compare(extension, "ico", StringComparison.OrdinalIgnoreCase) = 0 Then
            Return filepath
        Else
            Return "." + extension
        End If
    End Function
End Module
