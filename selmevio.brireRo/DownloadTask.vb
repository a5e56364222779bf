' Defines the download states, two callback delegates and the DownloadTask record that holds a
' task's source, destination, progress and state. The constructor turns Nothing string arguments
' into empty strings by appending "". When Version or Fitto is empty, it reads it from the
' f_version or f_psys request value of Source. Identifier is always read from Source's
' f_identifier value, since the constructor takes no identifier argument. The two callbacks are
' stored with Friend access, so only code in the same assembly can reach them.
Imports System


Public Enum DownloadStates
    ''' <summary>
    ''' Unknow sits outside the numbered states, and a new task's State starts as Waitting, not
    ''' Unknow.
    ''' </summary>
    Unknow = -1
    ''' <summary>
    ''' 等待下载
    ''' </summary>
    Waitting = 0
    ''' <summary>
    ''' 正在下载
    ''' </summary>
    Downloading = 1
    ''' <summary>
    ''' 下载失败
    ''' </summary>
    Failed = 2
    ''' <summary>
    ''' 下载成功
    ''' </summary>
    Successful = 3
    ''' <summary>
    ''' 下载取消
    ''' </summary>
    Cancelled = 4
End Enum

''' <summary>
''' Both delegates receive the task itself, so a handler reads progress and state from its
''' properties.
''' </summary>
Public Delegate Sub DownloadCompletedCallback(ByVal downloadTask As DownloadTask)
Public Delegate Sub DownloadingCallback(ByVal downloadTask As DownloadTask)

''' <summary>
''' 一个下载任务：来源地址、保存位置、进度和状态。Identifier、Version 和 Fitto 没有给出时从来源地址的
''' f_identifier、f_version、f_psys 读出。
''' </summary>
Public Class DownloadTask
    ''' <summary>
    ''' The field starts empty and the setter appends "", so Name never returns Nothing.
    ''' </summary>
    Private m_Name As String = String.Empty

    Public Sub New(ByVal owner As Control, ByVal id As String, ByVal name As String, ByVal version As String, ByVal fitto As String, ByVal source As String, ByVal destination As String, ByVal parent As String, ByVal description As String, ByVal downloading As DownloadingCallback, ByVal completed As DownloadCompletedCallback)
        Me.Owner = owner
        Me.ID = id & ""
        Me.Name = name
        ' Source must be set before the next three lines, because they parse it.
        Me.Source = source & ""
        ' IIf evaluates both branches, so GetRequestValue runs even when a version is passed; the
        ' Object result is converted back to String.
        Me.Version = IIf(String.IsNullOrEmpty(version), AppCommon.GetRequestValue(Me.Source, "f_version"), version)
        Me.Fitto = IIf(String.IsNullOrEmpty(fitto), AppCommon.GetRequestValue(Me.Source, "f_psys"), fitto)
        Me.Identifier = AppCommon.GetRequestValue(Me.Source, "f_identifier")
        Me.Destination = destination & ""
        ' An empty or Nothing parent becomes "0", which marks the whole package.
        Me.Parent = IIf(String.IsNullOrEmpty(parent), "0", parent)
        Me.Description = description & ""
        Me.DownloadingCallback = downloading
        Me.DownloadCompletedCallback = completed
    End Sub

    ''' <summary>
    ''' 回调在这个控件的线程上执行
    ''' </summary>
    Public Property Owner As Control
    Public Property ID As String
    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value & ""
        End Set
    End Property
    Public Property Version As String
    Public Property Identifier As String
    ''' <summary>
    ''' 适用平台：ppc 或 sp
    ''' </summary>
    Public Property Fitto As String
    Public Property Source As String
    ''' <summary>
    ''' 下载到电脑上的文件
    ''' </summary>
    Public Property Destination As String
    ''' <summary>
    ''' 0 表示整包
    ''' </summary>
    Public Property Parent As String
    Public Property Description As String
    ''' <summary>
    ''' 字节数，-1 为未知
    ''' </summary>
    Public Property Size As Long = -1
    ''' <summary>
    ''' 每秒字节数，-1 为未知
    ''' </summary>
    Public Property Speed As Long = -1
    Public Property Percentage As Double
    ''' <summary>
    ''' 开始下载的时刻（DateTime.Ticks）
    ''' </summary>
    Public Property BeginTicks As Long
    ''' <summary>
    ''' 已用秒数
    ''' </summary>
    Public Property PastTicks As Long
    ''' <summary>
    ''' 剩余秒数，-1 为未知
    ''' </summary>
    Public Property LeaverTicks As Long = -1
    Public Property State As DownloadStates = DownloadStates.Waitting
    Public Property AutoInstall As Boolean
    Public Property AutoRestart As Boolean
    Friend Property DownloadingCallback As DownloadingCallback
    Friend Property DownloadCompletedCallback As DownloadCompletedCallback
End Class
