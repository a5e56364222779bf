Imports selmevio.brireRo

''' <summary>
''' The process manager (008 ProcessForm) and the shutdown dialog (008 ShutdownForm) on a copy of
''' the sample phone, whose windows are Messaging, Panda Reader and Desktop.
''' </summary>
Public Class ProcessTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own fresh copy of the
    ''' sample phone from Connect. The folder path is kept so that Dispose can delete it afterwards.
    ''' </summary>
    Private ReadOnly phone As String = Connect()

    ''' <summary>
    ''' xUnit calls this after each test. Disconnect first disposes every form the test left open
    ''' and only then deletes the phone folder, so no open form still points at it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Disconnect(phone)
    End Sub

    ''' <summary>
    ''' Builds one string per row, in the list's current order: the item text, a space, then the
    ''' first subitem (the path column). For example, "Messaging \Windows\tmail.exe".
    ''' </summary>
    Private Shared Function Rows(ByVal form As ProcessForm) As String()
        Return CType(Part(form, "lvwList"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray()
    End Function

    ''' <summary>
    ''' Selects the first row whose text matches the name exactly. First throws when no row matches,
    ''' so a window missing from the list fails the test right here. DoEvents lets the selection
    ''' handlers run before a button reads the selection.
    ''' </summary>
    Private Shared Sub Pick(ByVal form As ProcessForm, ByVal name As String)
        CType(Part(form, "lvwList"), ListView).Items.Cast(Of ListViewItem)().First(Function(i) i.Text = name).Selected = True
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The tree is held as Object, so Nodes, ChildNodes and Item are resolved late-bound at run
    ''' time. Clicking a child of the "ProcessInfo" node switches the list to that view; the key
    ''' "process" switches it to executables.
    ''' </summary>
    Private Shared Sub View(ByVal form As ProcessForm, ByVal key As String)
        Dim tree As Object = Part(form, "ndtvwTree")
        Click(tree.Nodes("ProcessInfo").ChildNodes.Item(key))
    End Sub

    <Fact>
    Public Sub ListsThePhonesWindowsAndProcesses()
        Dim form As ProcessForm = Open(New ProcessForm())
        ' The form opens on the window view: window names with their executable paths, in the
        ' phone's window order. The process view lists file names instead, in a different order.
        Assert.Equal({"Messaging \Windows\tmail.exe", "Panda Reader \Program Files\PriviZo\Panda Reader\Panda Reader.exe", "Desktop \Windows\shell32.exe"}, Rows(form))
        View(form, "process")
        Assert.Equal({"shell32.exe \Windows\shell32.exe", "tmail.exe \Windows\tmail.exe", "Panda Reader.exe \Program Files\PriviZo\Panda Reader\Panda Reader.exe"}, Rows(form))
    End Sub

    <Fact>
    Public Sub ShowBringsTheWindowToTheFront()
        Dim form As ProcessForm = Open(New ProcessForm())
        Pick(form, "Panda Reader")
        ' After Show, the chosen window must be first in the phone's window list. The form's own
        ' list only picks up that order after Refresh.
        Click(CType(Part(form, "btnShow"), Control))
        Assert.Equal("Panda Reader", WindowsMobile.Process.WindowsList(0).Name)
        Click(CType(Part(form, "btnRefresh"), Control))
        Assert.StartsWith("Panda Reader ", Rows(form)(0))
    End Sub

    <Fact>
    Public Sub KillAsksFirstForProtectedNamesOnly()
        Dim form As ProcessForm = Open(New ProcessForm())
        ' The Answerer lambda captures this local, not its value. Changing it later changes the
        ' result that the next dialog receives.
        Dim answer As DialogResult = DialogResult.Cancel
        Using asked As New Answerer(Function(f)
                                        f.DialogResult = answer
                                        Return True
                                    End Function)
            Pick(form, "Desktop")
            Click(CType(Part(form, "btnKill"), Control))
            Pump(300)
            Assert.Equal({"Warning"}, asked.Seen)
            ' Cancel on the warning leaves all three windows, so a refusal kills nothing.
            Assert.Equal(3, WindowsMobile.Process.WindowsList.Count)

            ' With OK, the protected Desktop window is asked about a second time, which makes Seen
            ' grow to 2. Killing Messaging afterwards opens no dialog, so Seen stays at 2.
            answer = DialogResult.OK
            Pick(form, "Desktop")
            Click(CType(Part(form, "btnKill"), Control))
            Pump(300)
            Assert.Equal(2, asked.Seen.Count)
            Pick(form, "Messaging")
            Click(CType(Part(form, "btnKill"), Control))
            Pump(300)
            Assert.Equal(2, asked.Seen.Count)
            Assert.Equal({"Panda Reader \Program Files\PriviZo\Panda Reader\Panda Reader.exe"}, Rows(form))
            Assert.Equal({"Panda Reader"}, WindowsMobile.Process.WindowsList.Select(Function(w) w.Name).ToArray())

            ' Killing a process from the process view asks nothing either, and it removes that
            ' process from the phone's process list.
            View(form, "process")
            Pick(form, "tmail.exe")
            Click(CType(Part(form, "btnKill"), Control))
            Pump(300)
            Assert.Equal(2, asked.Seen.Count)
        End Using
        Assert.Equal({"shell32.exe", "Panda Reader.exe"}, WindowsMobile.Process.ProcessList.Select(Function(p) p.Name).ToArray())
    End Sub

    <Fact>
    Public Sub RebootAndPowerOffTakeAConfirmingClickAndEndTheConnection()
        Dim form As ShutdownForm = Open(New ShutdownForm())
        ' Reboot needs two clicks. The first only swaps the function panel for the reboot panel;
        ' the confirm click disposes the form and drops the connection.
        Click(CType(Part(form, "btn_reboot"), Control))
        Assert.True(CType(Part(form, "pnl_Reboot"), Control).Visible)
        Assert.False(CType(Part(form, "pnl_Func1"), Control).Visible)
        Click(CType(Part(form, "btn_reboot_Confirm"), Control))
        Assert.True(form.IsDisposed)
        Assert.False(WindowsMobile.Device.Instance.IsConnected)

        ' The phone is back a moment later; the program starts the agent again.
        Pump(1500)
        ' Passes only if the agent was started again once the phone came back during the pump.
        Assert.True(WindowsMobile.Device.Instance.Agent.Check())
        form = Open(New ShutdownForm())
        Click(CType(Part(form, "btn_shutdown"), Control))
        Assert.True(CType(Part(form, "pnl_Shutdown"), Control).Visible)
        Click(CType(Part(form, "btn_shutdown_Confirm"), Control))
        Assert.True(form.IsDisposed)
        ' After power off, the connection is still down after the same wait that was long enough
        ' for a reboot to come back.
        Pump(1500)
        Assert.False(WindowsMobile.Device.Instance.IsConnected)
    End Sub

    <Fact>
    Public Sub CableOutClosesTheShutdownDialog()
        Dim form As ShutdownForm = Open(New ShutdownForm())
        ' No pump follows, so the form must already be disposed by the time Plug(False) returns.
        Stubs.Phone.Phone.Plug(False)
        Assert.True(form.IsDisposed)
    End Sub
End Class
