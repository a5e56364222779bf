''' <summary>
''' 卸载手机上的程序（AppListForm.UnInstallCab 所用）：设备为当前连接的手机
''' </summary>
Public Module DllImportModule
    ''' <summary>
    ''' 当前连接的手机；没有连接时为 Nothing
    ''' </summary>
    Public Function GetCurrentConnectDevice() As Object
        ' Returns the device object only while it is connected, so callers test for Nothing.
        If WindowsMobile.Device.Instance.IsConnected Then Return WindowsMobile.Device.Instance
        Return Nothing
    End Function

    ''' <summary>
    ''' 按程序名卸载，成功返回 1，否则 0
    ''' </summary>
    Public Function UninstallApplication(ByVal device As Object, ByVal name As String, ByVal uid As String) As Integer
        If device Is Nothing Then Return 0
        ' The device only gates the call; uninstalling goes by name, and the Boolean result
        ' becomes 1 or 0.
        Return IIf(WindowsMobile.AppDevice.UnInstall(name), 1, 0)
    End Function
End Module
