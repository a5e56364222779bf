/*
 * Holds the backup service address as a user-scoped setting whose default comes from the attribute
 * on the property. Default returns one shared instance wrapped by Synchronized, so reads and
 * writes through it are synchronized across threads.
 */
namespace WebBackup.Properties
{
    /// <summary>
    /// WebBackup 的设置。WebBackup_WebReference_ResBackupService 是网络备份服务（ResBackupService）的地址，
    /// 可在程序的 .config 中（userSettings）改写。
    /// </summary>
    public sealed class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = (Settings)global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://mobile-backup.example/service/ResBackupService.asmx")]
        public string WebBackup_WebReference_ResBackupService
        {
            get { return (string)this["WebBackup_WebReference_ResBackupService"]; }
            set { this["WebBackup_WebReference_ResBackupService"] = value; }
        }
    }
}
