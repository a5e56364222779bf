Imports System


Public Enum DownloadStates
    ''' <summary>
    ''' Unknow sits below Waitting so the known states keep the values 0 to 4.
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
''' Both callbacks receive the task itself rather than separate values.
''' </summary>
Public Delegate Sub DownloadCompletedCallback(ByVal downloadTask As DownloadTask)
Public Delegate Sub DownloadingCallback(ByVal downloadTask As DownloadTask)
