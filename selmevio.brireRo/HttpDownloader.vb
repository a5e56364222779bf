Imports System.IO
Imports System.Net
Imports System.Threading

''' <summary>
''' Contains 的结果
''' </summary>
Public Enum ContainsOptions
    ''' <summary>
    ''' 没有这个任务（或已下载的文件不在了），可以下载
    ''' </summary>
    NotExist = 0
    ''' <summary>
    ''' 已下载，文件还在，可以直接安装
    ''' </summary>
    Exist = 1
    ''' <summary>
    ''' 正在下载或等待下载
    ''' </summary>
    Downloaded = 2
End Enum

''' <summary>
''' 软件下载队列：按列表顺序一次下载一个任务，任务和分类保存在下载目录的 DownloadTask.xml 中。
''' 列表只在所有者控件的线程上改动，回调也在那里执行。
''' </summary>
Public Class HttpDownloader
    Private Shared m_Instance As HttpDownloader = Nothing
    Private Shared ReadOnly m_InstanceLock As New Object

    ''' <summary>
    ''' m_Folder is where files are saved and also the value GetInstance compares; the XML store
    ''' sits inside it.
    ''' </summary>
    Private ReadOnly m_Folder As String
    Private ReadOnly m_StoreFile As String
    ''' <summary>
    ''' m_Sync guards both lists, taskDic and m_Store; Save locks it again inside other locked
    ''' methods, which works because SyncLock is re-entrant on the same thread.
    ''' </summary>
    Private ReadOnly m_Sync As New Object
    ''' <summary>
    ''' Nothing while no worker runs. StartDownload starts a thread only then, and Work resets it
    ''' under m_Sync when no task is waiting, so a later StartDownload starts a fresh thread.
    ''' </summary>
    Private m_Worker As Thread = Nothing
    ''' <summary>
    ''' 正在下载的请求，停止或删除时中断它
    ''' </summary>
    Private m_Request As WebRequest = Nothing
    ''' <summary>
    ''' Task rows are rebuilt from the lists on each Save, while Category and CategoryTask rows are
    ''' edited in place.
    ''' </summary>
    Private m_Store As New DataSet("Downloads")

    ''' <summary>
    ''' The downloading list holds waiting, downloading, cancelled and failed tasks in queue order;
    ''' the downloaded list holds successful ones; taskDic indexes the tasks of both lists by ID.
    ''' </summary>
    Public DownloadingTaskList As New List(Of DownloadTask)
    Public DownloadedTaskList As New List(Of DownloadTask)
    Public taskDic As New Dictionary(Of String, DownloadTask)

    ''' <summary>
    ''' 取下载到 folder 的下载器；换了目录就换一个
    ''' </summary>
    Public Shared Function GetInstance(ByVal folder As String) As HttpDownloader
        SyncLock m_InstanceLock
            ' The lock keeps two threads from building two instances; a different folder discards
            ' the old instance and loads the new folder's file.
            If m_Instance Is Nothing OrElse m_Instance.m_Folder <> folder Then
                m_Instance = New HttpDownloader(folder)
            End If
            Return m_Instance
        End SyncLock
    End Function

    Private Sub New(ByVal folder As String)
        m_Folder = folder
        m_StoreFile = Path.Combine(folder, "DownloadTask.xml")
        Dim task As DataTable = m_Store.Tables.Add("Task")
        ' This column order must match TaskValues, because Save adds rows from that array by
        ' position.
        For Each col As String In New String() {"id", "name", "version", "fitto", "source", "destination", "parent", "description", "filesize", "begintick", "pastticks", "state"}
            task.Columns.Add(col, IIf(col = "filesize" OrElse col = "begintick" OrElse col = "pastticks" OrElse col = "state", GetType(Long), GetType(String)))
        Next
        Dim category As DataTable = m_Store.Tables.Add("Category")
        category.Columns.Add("id", GetType(Integer))
        category.Columns.Add("name", GetType(String))
        Dim link As DataTable = m_Store.Tables.Add("CategoryTask")
        link.Columns.Add("categoryid", GetType(Integer))
        link.Columns.Add("taskid", GetType(String))
        Try
            ' A missing file leaves empty tables; an unreadable one empties every table, so
            ' loading continues with no tasks or categories.
            If File.Exists(m_StoreFile) Then m_Store.ReadXml(m_StoreFile)
        Catch ex As Exception
            m_Store.Clear()
        End Try
        ' 上次没下载完的任务作为已取消的任务留在列表中
        For Each row As DataRow In task.Rows
            ' Appending an empty string turns DBNull fields into empty strings; loaded tasks get
            ' an owner and callbacks only when StartDownload reuses them.
            Dim t As New DownloadTask(Nothing, row("id"), row("name") & "", row("version") & "", row("fitto") & "", row("source") & "", row("destination") & "", row("parent") & "", row("description") & "", Nothing, Nothing)
            t.Size = row("filesize")
            t.BeginTicks = row("begintick")
            t.PastTicks = row("pastticks")
            t.State = CType(row("state"), DownloadStates)
            If t.State = DownloadStates.Successful Then
                t.Percentage = 100
                DownloadedTaskList.Add(t)
            Else
                ' Failed stays Failed; both kinds stay in the downloading list, where
                ' StartDownload with the same source queues them again.
                If t.State <> DownloadStates.Failed Then t.State = DownloadStates.Cancelled
                DownloadingTaskList.Add(t)
            End If
            ' Keyed by ID, so if the file holds two rows with one ID, taskDic keeps the last while
            ' both stay in the lists.
            taskDic(t.ID) = t
        Next
    End Sub

#Region "下载"
    ''' <summary>
    ''' 加入下载队列。同一地址的任务重新开始下载（已下载的回到下载列表），否则新建任务，ID 取地址中的 f_id。
    ''' </summary>
    Public Function StartDownload(ByVal owner As Control, ByVal source As String, ByVal name As String, ByVal parent As String, ByVal description As String, ByVal autoInstall As Boolean, ByVal autoRestart As Boolean, ByVal downloading As DownloadingCallback, ByVal completed As DownloadCompletedCallback) As DownloadTask
        Dim task As DownloadTask
        ' Queuing and the worker check share one lock with Work's exit, so a task cannot be queued
        ' just as the worker decides to stop.
        SyncLock m_Sync
            ' An exact match on the source string reuses that task, its ID and its destination
            ' file, whatever its state.
            task = GetDownloadTaskBySource(source)
            If task Is Nothing Then
                Dim id As String = AppCommon.GetRequestValue(source, "f_id")
                ' The f_id value becomes the ID unless it is missing or taken; then NewID gives
                ' one past the largest numeric ID. Example: keys 3, 7 and abc give 8.
                If id = String.Empty OrElse taskDic.ContainsKey(id) Then id = NewID()
                task = New DownloadTask(owner, id, name, "", "", source, Path.Combine(m_Folder, GetFileName(source, id)), parent, description, downloading, completed)
                taskDic(task.ID) = task
            End If
            With task
                .Owner = owner
                .Name = name
                .Parent = parent
                .Description = description
                .AutoInstall = autoInstall
                .AutoRestart = autoRestart
                .DownloadingCallback = downloading
                .DownloadCompletedCallback = completed
                .Speed = -1
                .Percentage = 0
                .LeaverTicks = -1
                ' Setting Waitting on a task the worker is downloading makes Download stop at its
                ' next check; Work then skips Finish and later downloads the task again from the
                ' start.
                .State = DownloadStates.Waitting
            End With
            ' A successful task moves back to the end of the queue; a task already queued keeps
            ' its place.
            DownloadedTaskList.Remove(task)
            If Not DownloadingTaskList.Contains(task) Then DownloadingTaskList.Add(task)
            Save()
            If m_Worker Is Nothing Then
                m_Worker = New Thread(AddressOf Work)
                m_Worker.IsBackground = True
                m_Worker.Start()
            End If
        End SyncLock
        Return task
    End Function

    ''' <summary>
    ''' 依次下载等待中的任务，没有了就结束
    ''' </summary>
    Private Sub Work()
        Do
            Dim task As DownloadTask = Nothing
            SyncLock m_Sync
                ' The first waiting task in list order is taken, so MoveUp and MoveDown change
                ' what downloads next; cancelled and failed tasks are passed over.
                task = DownloadingTaskList.Find(Function(t) t.State = DownloadStates.Waitting)
                If task Is Nothing Then
                    m_Worker = Nothing
                    Return
                End If
                ' The state is set inside the lock, so Cancel and Remove see Downloading and abort
                ' the request.
                task.State = DownloadStates.Downloading
            End SyncLock
            ' The transfer runs outside the lock, so other threads can cancel, reorder or add
            ' tasks meanwhile.
            Dim ok As Boolean = Download(task)
            ' If Cancel, Remove or a restart changed the state during the transfer, nothing is
            ' reported and the task stays as that call left it.
            If task.State = DownloadStates.Downloading Then
                ' With an owner, Finish is posted and not awaited, so the next waiting task may
                ' start before this one's result is recorded.
                RunOnOwner(task, Sub() Finish(task, ok))
            End If
        Loop
    End Sub

    Private Function Download(ByVal task As DownloadTask) As Boolean
        Dim begin As Date = Now
        ' BeginTicks holds the start as DateTime ticks, while PastTicks below counts whole elapsed
        ' seconds.
        task.BeginTicks = begin.Ticks
        task.PastTicks = 0
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(task.Source), HttpWebRequest)
            request.Timeout = 30000
            ' The request is published before the state check, so Cancel can abort it; a cancel
            ' that arrived before this point is caught by the check.
            m_Request = request
            If task.State <> DownloadStates.Downloading Then Return False
            ' FileMode.Create truncates an earlier partial or finished file, so every attempt
            ' starts from byte 0.
            Using response As WebResponse = request.GetResponse(), input As Stream = response.GetResponseStream(), output As New FileStream(task.Destination, FileMode.Create)
                ' ContentLength is -1 when the server sends no length; then percentage and
                ' remaining time are not updated and any byte count is accepted at the end.
                task.Size = response.ContentLength
                Dim buffer(8191) As Byte
                Dim done As Long = 0
                Dim lastReport As Date = Date.MinValue
                Do
                    Dim n As Integer = input.Read(buffer, 0, buffer.Length)
                    If n <= 0 Then Exit Do
                    output.Write(buffer, 0, n)
                    done += n
                    ' 停止或删除时不再继续
                    If task.State <> DownloadStates.Downloading Then Return False
                    Dim seconds As Double = (Now - begin).TotalSeconds
                    task.PastTicks = CLng(Math.Floor(seconds))
                    ' Average speed over the whole transfer in bytes per second; the 0.001 floor
                    ' avoids dividing by zero on the first block.
                    task.Speed = CLng(done / Math.Max(seconds, 0.001))
                    If task.Size > 0 Then
                        task.Percentage = done * 100.0 / task.Size
                        ' Example: 2,000,000 of 8,000,000 bytes at 500,000 bytes per second give
                        ' 25 percent and 6,000,000 \ 500,000 = 12 seconds left.
                        task.LeaverTicks = IIf(task.Speed > 0, (task.Size - done) \ Math.Max(task.Speed, 1), -1)
                    End If
                    ' At most one progress callback per 250 ms; lastReport starts at MinValue, so
                    ' the first block reports at once.
                    If (Now - lastReport).TotalMilliseconds >= 250 Then
                        lastReport = Now
                        ' The task's values are read when the posted action runs, not at this
                        ' block.
                        RunOnOwner(task, Sub() If task.DownloadingCallback IsNot Nothing Then task.DownloadingCallback.Invoke(task))
                    End If
                Loop
                ' A known length that was not reached counts as failure, and the partial file
                ' stays on disk.
                If task.Size > 0 AndAlso done <> task.Size Then Return False
                task.Size = done
                task.Percentage = 100
                task.LeaverTicks = 0
                Return True
            End Using
        Catch ex As Exception
            ' Network, HTTP status and file errors, including the one an aborted request throws,
            ' all end as False; Work then uses the state to decide whether to report it.
            Return False
        Finally
            ' Cleared on every exit, so a later Abort cannot reach a finished request.
            m_Request = Nothing
        End Try
    End Function

    ''' <summary>
    ''' 下载结束：成功的任务移到已下载列表，然后回调
    ''' </summary>
    Private Sub Finish(ByVal task As DownloadTask, ByVal ok As Boolean)
        SyncLock m_Sync
            ' Finish was posted, so the task may have been cancelled, removed or restarted
            ' meanwhile; then nothing is recorded or called back.
            If task.State <> DownloadStates.Downloading Then Return
            ' A failed task stays in the downloading list; the worker never retries it by itself.
            task.State = IIf(ok, DownloadStates.Successful, DownloadStates.Failed)
            task.Speed = -1
            If ok Then
                DownloadingTaskList.Remove(task)
                If Not DownloadedTaskList.Contains(task) Then DownloadedTaskList.Add(task)
            End If
            Save()
        End SyncLock
        ' The callback runs outside the lock, so the worker thread is not held while it runs.
        If task.DownloadCompletedCallback IsNot Nothing Then task.DownloadCompletedCallback.Invoke(task)
    End Sub

    ''' <summary>
    ''' 在所有者控件的线程上执行（不等它执行完）；没有所有者时就地执行
    ''' </summary>
    Private Sub RunOnOwner(ByVal task As DownloadTask, ByVal action As Action)
        Dim owner As Control = task.Owner
        Try
            ' BeginInvoke needs a live handle; otherwise the action runs on the calling thread,
            ' which for progress and completion is the worker thread.
            If owner IsNot Nothing AndAlso owner.IsHandleCreated AndAlso Not owner.IsDisposed Then
                owner.BeginInvoke(action)
            Else
                action()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Cancel(ByVal id As String)
        SyncLock m_Sync
            Dim task As DownloadTask = Nothing
            ' Appending an empty string keeps a Nothing id from throwing in TryGetValue; finished,
            ' failed and cancelled tasks are left as they are.
            If taskDic.TryGetValue(id & "", task) AndAlso (task.State = DownloadStates.Waitting OrElse task.State = DownloadStates.Downloading) Then
                ' Abort must run before the state changes, since it acts only while the task is
                ' still Downloading.
                Abort(task)
                ' A cancelled task stays in the downloading list and keeps its partial file.
                task.State = DownloadStates.Cancelled
                task.Speed = -1
                Save()
            End If
        End SyncLock
    End Sub

    Private Sub Abort(ByVal task As DownloadTask)
        Dim request As WebRequest = m_Request
        ' Only a Downloading task has a request in flight, and with a single worker m_Request
        ' belongs to it.
        If task.State = DownloadStates.Downloading AndAlso request IsNot Nothing Then request.Abort()
    End Sub

    Public Sub CancelAll()
        ' Iterates a snapshot; Cancel skips any task no longer waiting or downloading.
        For Each task As DownloadTask In DownloadingTaskList.ToArray()
            Cancel(task.ID)
        Next
    End Sub

    ''' <summary>
    ''' 删除任务和它下载的文件，也从各分类中去掉
    ''' </summary>
    Public Sub Remove(ByVal id As String)
        SyncLock m_Sync
            Dim task As DownloadTask = Nothing
            If Not taskDic.TryGetValue(id & "", task) Then Return
            Abort(task)
            task.State = DownloadStates.Cancelled
            ' Taking the task out of taskDic and both lists keeps Finish and Save from restoring
            ' it, and the Cancelled state stops the worker if it is downloading this task.
            taskDic.Remove(task.ID)
            DownloadingTaskList.Remove(task)
            DownloadedTaskList.Remove(task)
            ' Apostrophes are doubled so the ID forms a valid filter expression.
            For Each row As DataRow In m_Store.Tables("CategoryTask").Select("taskid = '" & task.ID.Replace("'", "''") & "'")
                row.Delete()
            Next
            Try
                ' A file that cannot be deleted is left in place; the task is removed either way.
                If File.Exists(task.Destination) Then File.Delete(task.Destination)
            Catch ex As Exception
            End Try
            Save()
        End SyncLock
    End Sub

    Public Sub MoveUp(ByVal task As DownloadTask)
        Move(task, -1)
    End Sub

    Public Sub MoveDown(ByVal task As DownloadTask)
        Move(task, 1)
    End Sub

    Private Sub Move(ByVal task As DownloadTask, ByVal offset As Integer)
        SyncLock m_Sync
            Dim index As Integer = DownloadingTaskList.IndexOf(task)
            ' Moving past either end, or moving a task not in the queue, does nothing.
            If index < 0 OrElse index + offset < 0 OrElse index + offset >= DownloadingTaskList.Count Then Return
            ' Swaps with the neighbour. Example: MoveUp(C) on A, B, C gives A, C, B.
            DownloadingTaskList(index) = DownloadingTaskList(index + offset)
            DownloadingTaskList(index + offset) = task
            Save()
        End SyncLock
    End Sub

    ''' <summary>
    ''' 已下载且文件还在为 Exist，正在下载或等待为 Downloaded
    ''' </summary>
    Public Function Contains(ByVal url As String) As ContainsOptions
        Dim task As DownloadTask = GetDownloadTaskBySource(url)
        If task Is Nothing Then Return ContainsOptions.NotExist
        ' A successful task whose file is gone, and any failed or cancelled task, fall through to
        ' NotExist.
        If task.State = DownloadStates.Successful AndAlso File.Exists(task.Destination) Then Return ContainsOptions.Exist
        If task.State = DownloadStates.Waitting OrElse task.State = DownloadStates.Downloading Then Return ContainsOptions.Downloaded
        Return ContainsOptions.NotExist
    End Function

    Public Function GetDownloadTaskBySource(ByVal url As String) As DownloadTask
        ' Linear scan of every task, downloaded ones included.
        For Each task As DownloadTask In taskDic.Values
            If task.Source = url Then Return task
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 已下载的适用于 fitTo 平台（ppc 或 sp）的任务
    ''' </summary>
    Public Function GetDownloadedTaskFitTo(ByVal fitTo As String) As List(Of DownloadTask)
        ' The comparison ignores case, so PPC and ppc match.
        Return DownloadedTaskList.FindAll(Function(t) String.Equals(t.Fitto, fitTo, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Sub UpdateSoftwareName(ByVal taskId As String, ByVal name As String)
        Dim task As DownloadTask = Nothing
        If taskDic.TryGetValue(taskId & "", task) Then
            task.Name = name
            Save()
        End If
    End Sub

    Private Function NewID() As String
        ' Only numeric IDs count; with none, the first generated ID is 1.
        Dim max As Long = 0
        For Each key As String In taskDic.Keys
            Dim n As Long
            If Long.TryParse(key, n) AndAlso n > max Then max = n
        Next
        Return (max + 1).ToString
    End Function

    ''' <summary>
    ''' 保存的文件名：f_name_f_version.ext，地址中没有时用地址的文件名
    ''' </summary>
    Private Function GetFileName(ByVal source As String, ByVal id As String) As String
        Dim item As New WindowsMobile.AppFileItem(source)
        Dim file As String
        If item.Name <> String.Empty AndAlso item.Ext <> String.Empty Then
            ' Example: name app, version 1.2 and Ext .cab give app_1.2.cab; an empty version gives
            ' app.cab.
            file = item.Name & IIf(item.Version = String.Empty, "", "_" & item.Version) & "." & item.Ext.TrimStart("."c)
        Else
            Try
                ' Otherwise the URL's last path segment is used; an invalid URL or one ending in a
                ' slash gives an empty name, and the ID is used instead.
                file = Path.GetFileName(New Uri(source).AbsolutePath)
            Catch ex As Exception
                file = String.Empty
            End Try
            If file = String.Empty Then file = id
        End If
        Return PriviZo.SDK.Utility.Common.GetLegalWinName(file)
    End Function
#End Region

#Region "分类"
    ''' <summary>
    ''' 所有分类：第 0 列 id，第 1 列 name
    ''' </summary>
    Public Function GetAllCategory() As DataTable
        Dim dt As DataTable = m_Store.Tables("Category").Copy()
        ' Sorting a copy by the Integer id orders 2 before 10 without changing the store.
        dt.DefaultView.Sort = "id"
        Return dt.DefaultView.ToTable()
    End Function

    Public Function IsContainCategory(ByVal name As String) As Boolean
        Return FindCategory(name) IsNot Nothing
    End Function

    Private Function FindCategory(ByVal value As String, Optional ByVal column As String = "name") As DataRow
        For Each row As DataRow In m_Store.Tables("Category").Rows
            ' The stored value is compared as a string with the trimmed input, so lookups by id
            ' pass the id as text.
            If CStr(row(column)) = (value & "").Trim Then Return row
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' 新建分类，返回它的 id；已有同名分类时返回 -1
    ''' </summary>
    Public Function AddCategory(ByVal name As String) As Integer
        SyncLock m_Sync
            ' Blank names, and names already present after trimming, return -1.
            If String.IsNullOrEmpty((name & "").Trim) OrElse IsContainCategory(name) Then Return -1
            ' The new id is one above the largest, starting at 1. Example: ids 1 and 4 give 5.
            Dim id As Integer = 1
            For Each row As DataRow In m_Store.Tables("Category").Rows
                id = Math.Max(id, CInt(row("id")) + 1)
            Next
            m_Store.Tables("Category").Rows.Add(id, name.Trim)
            Save()
            Return id
        End SyncLock
    End Function

    ''' <summary>
    ''' 把任务加入分类（isNew 时先新建分类）。返回分类 id；分类不存在（或要新建的已存在）、任务不存在或已在分类中时返回 -1。
    ''' </summary>
    Public Function InsertTaskByCategory(ByVal taskId As String, ByVal categoryName As String, ByVal isNew As Boolean) As Integer
        SyncLock m_Sync
            ' With isNew the category must not exist yet; a name in use fails here rather than
            ' being reused.
            If isNew AndAlso AddCategory(categoryName) < 0 Then Return -1
            Dim category As DataRow = FindCategory(categoryName)
            If category Is Nothing OrElse Not taskDic.ContainsKey(taskId & "") Then Return -1
            ' A task already linked to this category is refused, so each pair is stored once.
            If GetAllTaskIDByID(category("id")).Contains(taskId) Then Return -1
            m_Store.Tables("CategoryTask").Rows.Add(category("id"), taskId)
            Save()
            Return CInt(category("id"))
        End SyncLock
    End Function

    ''' <summary>
    ''' 分类中所有任务的 id
    ''' </summary>
    Public Function GetAllTaskIDByID(ByVal categoryId As String) As List(Of String)
        Dim list As New List(Of String)
        For Each row As DataRow In m_Store.Tables("CategoryTask").Rows
            ' Rows deleted but not yet saved are skipped, since reading a deleted row's fields
            ' throws.
            If row.RowState <> DataRowState.Deleted AndAlso CStr(row("categoryid")) = (categoryId & "").Trim Then list.Add(CStr(row("taskid")))
        Next
        Return list
    End Function

    ''' <summary>
    ''' 分类中的任务：id, name, version, fitto, source, parent, description, filesize, begintick, pastticks
    ''' </summary>
    Public Function GetCategoryInfo(ByVal categoryName As String) As DataTable
        ' Clone gives the Task table's columns with no rows, so an unknown category returns an
        ' empty table of the same layout.
        Dim dt As DataTable = m_Store.Tables("Task").Clone()
        Dim category As DataRow = FindCategory(categoryName)
        If category Is Nothing Then Return dt
        For Each id As String In GetAllTaskIDByID(category("id"))
            Dim task As DownloadTask = Nothing
            ' IDs linked to the category but no longer in taskDic are skipped.
            If taskDic.TryGetValue(id, task) Then dt.Rows.Add(TaskValues(task))
        Next
        Return dt
    End Function

    ''' <summary>
    ''' 改分类名，返回分类 id；没有这个分类或新名已被用时返回空
    ''' </summary>
    Public Function UpdateCategory(ByVal oldName As String, ByVal newName As String) As String
        SyncLock m_Sync
            Dim category As DataRow = FindCategory(oldName)
            ' Renaming to the same name also fails, because IsContainCategory finds the category
            ' itself.
            If category Is Nothing OrElse String.IsNullOrEmpty((newName & "").Trim) OrElse IsContainCategory(newName) Then Return String.Empty
            category("name") = newName.Trim
            Save()
            Return CStr(category("id"))
        End SyncLock
    End Function

    ''' <summary>
    ''' 删除分类（任务本身留下），返回分类名；没有这个分类时返回空
    ''' </summary>
    Public Function DeleteCategoryByID(ByVal categoryId As String) As String
        SyncLock m_Sync
            Dim category As DataRow = FindCategory(categoryId, "id")
            If category Is Nothing Then Return String.Empty
            Dim name As String = CStr(category("name"))
            ' Links go first, then the category; the tasks stay in their lists.
            For Each row As DataRow In m_Store.Tables("CategoryTask").Select("categoryid = " & CInt(category("id")))
                row.Delete()
            Next
            category.Delete()
            Save()
            Return name
        End SyncLock
    End Function

    ''' <summary>
    ''' 把任务从分类中去掉，返回分类名；分类不存在或任务不在其中时返回空
    ''' </summary>
    Public Function DeleteTaskFromCategoryByID(ByVal categoryId As String, ByVal taskId As String) As String
        SyncLock m_Sync
            Dim category As DataRow = FindCategory(categoryId, "id")
            If category Is Nothing Then Return String.Empty
            Dim found As Boolean = False
            For Each row As DataRow In m_Store.Tables("CategoryTask").Select("categoryid = " & CInt(category("id")))
                ' Every link with that task ID is deleted.
                If CStr(row("taskid")) = taskId & "" Then
                    row.Delete()
                    found = True
                End If
            Next
            If Not found Then Return String.Empty
            Save()
            Return CStr(category("name"))
        End SyncLock
    End Function
#End Region

    Private Function TaskValues(ByVal task As DownloadTask) As Object()
        ' The positions must match the Task columns built in the constructor; the state is widened
        ' to Long for its column.
        Return New Object() {task.ID, task.Name, task.Version, task.Fitto, task.Source, task.Destination, task.Parent, task.Description, task.Size, task.BeginTicks, task.PastTicks, CLng(task.State)}
    End Function

    ''' <summary>
    ''' 任务（先下载列表，再已下载列表）和分类写入 DownloadTask.xml
    ''' </summary>
    Private Sub Save()
        SyncLock m_Sync
            Try
                ' Accepting first turns earlier Delete calls into real removals before anything is
                ' written.
                m_Store.AcceptChanges()
                Dim tasks As DataTable = m_Store.Tables("Task")
                ' Task rows are rebuilt in queue order, then downloaded tasks, which is the order
                ' the constructor reloads.
                tasks.Rows.Clear()
                For Each task As DownloadTask In DownloadingTaskList.Concat(DownloadedTaskList)
                    tasks.Rows.Add(TaskValues(task))
                Next
                m_Store.AcceptChanges()
                ' The folder is created if needed; any write error is swallowed, and the in-memory
                ' lists keep their changes.
                Directory.CreateDirectory(m_Folder)
                m_Store.WriteXml(m_StoreFile)
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub
End Class
