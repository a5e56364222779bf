namespace WebBackup.MobileWebReference
{
    /// <summary>
    /// ResBackupService.ExistNeedBackupAsync 完成
    /// </summary>
    public delegate void ExistNeedBackupCompletedEventHandler(object sender, ExistNeedBackupCompletedEventArgs e);

    /// <summary>
    /// ResBackupService.ExistCanBackupAsync 完成
    /// </summary>
    public delegate void ExistCanBackupCompletedEventHandler(object sender, ExistCanBackupCompletedEventArgs e);

    /// <summary>
    /// ResBackupService.ExistSuccessBackupAsync 完成
    /// </summary>
    public delegate void ExistSuccessBackupCompletedEventHandler(object sender, ExistSuccessBackupCompletedEventArgs e);
}
