/*
 * Two enums: window display states and a file-or-folder item kind.
 */
namespace PriviZo.SDK.Utility
{
    /// <summary>
    /// Values start at 1, so default(WindowStyle) is 0 and matches no named member.
    /// </summary>
    public enum WindowStyle
    {
        Normal = 1,
        Minimized = 2,
        Maximized = 3
    }
    public enum enmFileType
    {
        File = 0,
        Folder = 1
    }
}
