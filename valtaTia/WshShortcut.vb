' Wraps the WScript.Shell COM object to build Windows shortcut files through late binding. Each
' instance creates its shell object when constructed. Create, or the shared CreateIn, must run
' before any property, Save or FullName, since they all act on the shortcut object that Create
' stores. The expected order is create, set properties, Save, then Dispose, which releases the
' shortcut and the shell.
Imports System.Runtime.InteropServices

Public Class WshShortcut
    Implements IDisposable
    Private gComIWshShortcut As Object
    Private gComIWshShell3 As Object = CreateObject("WScript.Shell")

    Public Sub Create(ByVal PathLink As String)
        ' Appends the extension unless it is already present in any letter case: "App" becomes
        ' "App.lnk", while "App.LNK" stays as it is.
        If Not PathLink.ToLower.EndsWith(".lnk") Then PathLink &= ".lnk"
        ' Releases a shortcut from an earlier Create, so reusing the instance keeps only one
        ' shortcut reference.
        OnlyMeDispose()
        ' Nothing is written to disk here; the file appears only when Save runs.
        gComIWshShortcut = gComIWshShell3.CreateShortcut(PathLink)
    End Sub

    Private Sub Load(ByVal PathLink As String)
        gComIWshShortcut.Load(PathLink)
    End Sub

    Public Sub Save()
        gComIWshShortcut.Save()
    End Sub

    Public Property TargetPath() As String
        Get
            Return gComIWshShortcut.TargetPath
        End Get
        Set(ByVal Value As String)
            gComIWshShortcut.TargetPath = Value
        End Set
    End Property

    Public Property Arguments() As String
        Get
            Return gComIWshShortcut.Arguments
        End Get
        Set(ByVal Value As String)
            gComIWshShortcut.Arguments = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return gComIWshShortcut.Description
        End Get
        Set(ByVal Value As String)
            gComIWshShortcut.Description = Value
        End Set
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return gComIWshShortcut.FullName
        End Get
    End Property
    Private Shared KeysConverter As New KeysConverter
    Public Property Hotkey() As System.Windows.Forms.Keys
        Get
            ' Hotkey travels as text on the COM side and as Keys here, converted both ways by the
            ' shared KeysConverter; for example, Keys.Control Or Keys.F is written as Ctrl+F.
            Return KeysConverter.ConvertFromString(gComIWshShortcut.Hotkey)
        End Get
        Set(ByVal value As System.Windows.Forms.Keys)
            gComIWshShortcut.Hotkey = KeysConverter.ConvertTo(value, GetType(String))
        End Set
    End Property

    Public Property IconLocation() As String
        Get
            Return gComIWshShortcut.IconLocation
        End Get
        Set(ByVal Value As String)
            gComIWshShortcut.IconLocation = Value
        End Set
    End Property

    Public WriteOnly Property RelativePath() As String
        Set(ByVal Value As String)
            gComIWshShortcut.RelativePath = Value
        End Set
    End Property

    Public Property WindowStyle() As WshWindowStyle
        Get
            Return gComIWshShortcut.WindowStyle
        End Get
        Set(ByVal Value As WshWindowStyle)
            gComIWshShortcut.WindowStyle = Value
        End Set
    End Property

    Public Property WorkingDirectory() As String
        Get
            Return gComIWshShortcut.WorkingDirectory
        End Get
        Set(ByVal Value As String)
            gComIWshShortcut.WorkingDirectory = Value
        End Set
    End Property

    Private Sub OnlyMeDispose()
        If gComIWshShortcut Is Nothing Then Exit Sub
        Marshal.ReleaseComObject(gComIWshShortcut)
        gComIWshShortcut = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        OnlyMeDispose()
        Marshal.ReleaseComObject(gComIWshShell3)
        gComIWshShell3 = Nothing
    End Sub

    Public Function DefaultIcon() As String
        ' The path keeps its environment variable unexpanded and uses the file,index form that
        ' IconLocation takes.
        Return "%SystemRoot%\system32\SHELL32.dll,30"
    End Function

    Public Sub SetDefaultIcon()
        IconLocation = DefaultIcon()
    End Sub

    Public Function SpecialFolder(ByVal folder As System.Environment.SpecialFolder) As String
        Return Environment.GetFolderPath(folder)
    End Function

    Public Shared Function CreateIn(ByVal folder As System.Environment.SpecialFolder, ByVal name As String) As WshShortcut
        Dim shortcut As WshShortcut = New WshShortcut()
        ' Joins the folder path and name with a backslash, and Create then adds .lnk, so Desktop
        ' with "Tool" yields the desktop path plus \Tool.lnk. The shortcut is returned unsaved and
        ' undisposed.
        Dim LinkName = shortcut.SpecialFolder(folder) + "\" + name
        shortcut.Create(LinkName)
        Return shortcut
    End Function
End Class
