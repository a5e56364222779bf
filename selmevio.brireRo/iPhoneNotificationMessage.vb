Namespace iPhone
    ''' <summary>
    ''' What a connection notice says: the parameter of SMSForm's myPhone_Connect and
    ''' myPhone_Disconnect. Same members as ContactSyncGuide.ConnectNotificationMessage (002).
    ''' </summary>
    Public Enum NotificationMessage
        Connected = 1
        Disconnected
        Unknown
    End Enum
End Namespace
