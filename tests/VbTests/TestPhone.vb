Imports System.IO
Imports System.Reflection

''' <summary>
''' What the tests share: a fresh copy of the sample phone (stubs/WindowsMobilePhone/sample) as
''' the connected phone, the stubs folder, the forms' own members and handlers, and answers to the
''' modal windows a job opens.
''' </summary>
Friend Module TestPhone
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>
    ''' Connects a copy of the sample phone, with the suite's agent started as on connecting; what
    ''' was read from an earlier phone is dropped. Returns the phone's folder.
    ''' </summary>
    Function Connect() As String
        Dim phone As String = Path.Combine(Path.GetTempPath(), "vbphone-" & Guid.NewGuid().ToString("N"))
        Copy(StubsFolder(Path.Combine("WindowsMobilePhone", "sample")), phone)
        Environment.SetEnvironmentVariable("PCSUITE_PHONE", phone)
        ' The stand-in takes the new phone as plugged in, so that the cable can go out and in.
        Assert.True(Stubs.Phone.Phone.IsConnected)
        Reconnect()
        Return phone
    End Function

    ''' <summary>
    ''' Cable out and in: the contacts read before are read again when next used.
    ''' </summary>
    Sub Reconnect()
        Dim cache As WindowsComputer.ContactCache = WindowsComputer.ContactCache.Instance
        Stubs.Phone.Phone.Plug(False)
        Stubs.Phone.Phone.Plug(True)
        Assert.True(WindowsMobile.Device.Instance.Agent.Check())
    End Sub

    ''' <summary>
    ''' Closes the forms the test left open and removes the phone's folder.
    ''' </summary>
    Sub Disconnect(ByVal phone As String)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        Directory.Delete(phone, True)
    End Sub

    ''' <summary>
    ''' A folder of the repository's stubs folder, looked for upwards from the test's build folder.
    ''' </summary>
    Function StubsFolder(ByVal name As String) As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return Path.Combine(dir, "stubs", name)
    End Function

    ''' <summary>
    ''' Copies a folder with its subfolders, over files of the same name.
    ''' </summary>
    Sub Copy(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each file As String In Directory.GetFiles(source)
            IO.File.Copy(file, Path.Combine(target, Path.GetFileName(file)), True)
        Next
        For Each folder As String In Directory.GetDirectories(source)
            Copy(folder, Path.Combine(target, Path.GetFileName(folder)))
        Next
    End Sub

    ''' <summary>
    ''' Adds records to one of the phone's stores, e.g. messages.txt.
    ''' </summary>
    Sub AddRecords(ByVal phone As String, ByVal store As String, ByVal records As IEnumerable(Of String))
        IO.File.AppendAllText(Path.Combine(phone, store), vbLf & String.Join(vbLf & vbLf, records) & vbLf)
    End Sub

    ''' <summary>
    ''' The messages now on the phone in the top folder with this name (or the path "Inbox\Work").
    ''' </summary>
    Function Messages(ByVal folderPath As String) As List(Of WindowsMobile.SMSItem)
        Dim list As List(Of WindowsMobile.SMSFolderItem) = New WindowsMobile.SMS().SMSFolderList
        Dim folder As WindowsMobile.SMSFolderItem = Nothing
        For Each name As String In folderPath.Split("\"c)
            folder = list.Find(Function(f) f.Name = name)
            list = folder.SubFolderList
        Next
        Return folder.SMSList
    End Function

    Function Bodies(ByVal items As IEnumerable(Of WindowsMobile.SMSItem)) As String()
        Return items.Select(Function(m) m.MessageBody).OrderBy(Function(b) b).ToArray()
    End Function

    ''' <summary>
    ''' Shows the form as the program does and lets it finish loading.
    ''' </summary>
    Function Open(Of T As Form)(ByVal form As T) As T
        form.Show()
        Pump(100)
        Return form
    End Function

    Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    ''' <summary>
    ''' A Friend WithEvents member (compiled as a property) or a field of the form.
    ''' </summary>
    Function Part(ByVal owner As Object, ByVal name As String) As Object
        Dim t As Type = owner.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(owner)
            Dim f As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(owner)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(name)
    End Function

    ''' <summary>
    ''' Calls a method of the object, public or not: a control's On* event raiser (OnClick,
    ''' OnLinkClicked ...) or a form's handler.
    ''' </summary>
    Function Fire(ByVal target As Object, ByVal method As String, ParamArray args As Object()) As Object
        Dim t As Type = target.GetType()
        Do While t IsNot Nothing
            For Each m As MethodInfo In t.GetMethods(Flags Or BindingFlags.DeclaredOnly)
                If m.Name = method AndAlso m.GetParameters().Length = args.Length Then
                    Return m.Invoke(target, args)
                End If
            Next
            t = t.BaseType
        Loop
        Throw New MissingMethodException(method)
    End Function

    Sub Click(ByVal control As Control)
        Fire(control, "OnClick", EventArgs.Empty)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A context menu entry, dispatched by its name as the forms' ToolStripMenuItem_Click does.
    ''' </summary>
    Sub Menu(ByVal form As Form, ByVal name As String, Optional ByVal tag As String = "")
        Dim item As New ToolStripMenuItem()
        item.Name = name
        item.Tag = tag
        Fire(form, "ToolStripMenuItem_Click", item, EventArgs.Empty)
        Application.DoEvents()
    End Sub

    Function OpenSendForms() As List(Of selmevio.brireRo.SendSMSForm)
        Return Application.OpenForms.OfType(Of selmevio.brireRo.SendSMSForm)().ToList()
    End Function

    ''' <summary>
    ''' Fills the file name in Mono's file dialog and presses Save or Open.
    ''' </summary>
    Sub ChooseFile(ByVal dialog As Form, ByVal file As String)
        For Each c As Control In dialog.Controls
            If c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList Then
                c.Text = file
            End If
        Next
        For Each c As Control In dialog.Controls
            If TypeOf c Is Button AndAlso (c.Text = "Save" OrElse c.Text = "Open") Then
                CType(c, Button).PerformClick()
            End If
        Next
    End Sub

    Function IsMessageBox(ByVal form As Form) As Boolean
        Return form.GetType().Name = "MessageBoxForm"
    End Function
End Module

''' <summary>
''' Answers the modal windows that open while it runs: each one is handed once to the answer,
''' which closes it (e.g. sets DialogResult) and returns True, or returns False to look again.
''' </summary>
Friend Class Answerer
    Implements IDisposable

    Private ReadOnly timer As New Timer()
    Private ReadOnly answered As New List(Of Form)
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(ByVal answer As Func(Of Form, Boolean))
        timer.Interval = 100
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       ' Answered after the tick: answering may open the next modal
                                       ' window, and the timer ticks again only once this tick is done.
                                       If f.Modal AndAlso f.Visible AndAlso Not answered.Contains(f) Then
                                           answered.Add(f)
                                           Seen.Add(f.Text)
                                           Dim form As Form = f
                                           form.BeginInvoke(Sub()
                                                                If Not answer(form) Then
                                                                    answered.Remove(form)
                                                                    Seen.Remove(form.Text)
                                                                End If
                                                            End Sub)
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
