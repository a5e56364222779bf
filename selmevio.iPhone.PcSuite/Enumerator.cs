namespace selmevio.iPhone.PcSuite
{
    #region 下载
    /// <summary>
    /// 当前下载状态
    /// </summary>
    public enum DownloadStates
    {
        /// <summary>
        /// 未知
        /// </summary>
        Unknow = -1,
        /// <summary>
        /// 排队等待中
        /// </summary>
        Waitting = 0,
        /// <summary>
        /// 下载中
        /// </summary>
        Downloading = 1,
        /// <summary>
        /// 失败
        /// </summary>
        Failed = 2,
        /// <summary>
        /// 下载完成
        /// </summary>
        Successful = 3,
        /// <summary>
        /// 取消下载
        /// </summary>
        Cancelled = 4
    }

    /// <summary>
    /// Handler signature for events raised while a download is in progress.
    /// </summary>
    public delegate void DownloadingEvent(object sender, DownloadingEventArgs e);
    #endregion

    #region 取消或完成下载
    /// <summary>
    /// A single handler signature serves both the cancelled and the completed case.
    /// </summary>
    public delegate void DownloadCompletionEvent(object sender, DownloadCompletionEventArgs e);
    #endregion

    #region 界面
    /// <summary>
    /// 设备类型
    /// </summary>
    public enum DeviceModel
    {
        /// <summary>
        /// Zero and below describe only whether a device is connected. Specific models start at 1,
        /// with a separate group from 101.
        /// </summary>
        CommonDisconnect = -1,
        CommonConnected = 0,
        iPhone_1 = 1,
        iPhone_2 = 2,
        S1 = 101,
        Diamond = 102

    }


    #endregion

    #region 添加、编辑收藏夹、书签
    /// <summary>
    /// Selects whether a folder or a bookmark is being added or edited.
    /// </summary>
    public enum ShowMode
    {
        /// <summary>
        /// 新建收藏夹
        /// </summary>
        FolderAdd,
        /// <summary>
        /// 编辑收藏夹
        /// </summary>
        FolderEdit,
        /// <summary>
        /// 新建书签
        /// </summary>
        BookmarkAdd,
        /// <summary>
        /// 编辑书签
        /// </summary>
        BookmarkEdit,
    }
    #endregion

    public enum ArgsType_String
    {
        /// <summary>
        /// Explicit values keep these numbers fixed even if members are reordered.
        /// </summary>
        IMEI = 0,
        DeviceName = 1
    }
}
