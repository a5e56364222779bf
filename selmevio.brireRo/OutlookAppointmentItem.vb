' Obtains Outlook through late-bound COM: CreateCalendarObject creates the application object,
' takes its MAPI namespace and then a default folder from that namespace, and keeps all three in
' fields. FreeComObject and Dispose release those fields.
Imports System.Runtime.InteropServices

Public Class OutlookAppointmentItem : Implements IDisposable
    Dim mOutlookApp As Object
    Dim mOutlookNamespace As Object
    Dim mCalendarFolders As Object

    Public Sub New()
        mOutlookApp = Nothing
        mOutlookNamespace = Nothing
        mCalendarFolders = Nothing
    End Sub

    Public Function CreateCalendarObject() As Boolean
        Try
            mOutlookApp = CreateObject("Outlook.Application")
            ' Each step runs only if the previous object exists, and the function reports True
            ' whenever no exception is raised.
            If mOutlookApp IsNot Nothing Then mOutlookNamespace = mOutlookApp.GetNamespace("mapi")
            If mOutlookNamespace IsNot Nothing Then mCalendarFolders = mOutlookNamespace.GetDefaultFolder(9)
            Return True
        Catch ex As Exception
            ' On failure, releases whatever part of the chain was already obtained before
            ' reporting False.
            FreeComObject()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Releases in reverse order of acquisition, folder first and application last. Each field is
    ''' set to Nothing, so later calls skip objects that are already released.
    ''' </summary>
    Private Sub FreeComObject()
        'Release com object
        If mCalendarFolders IsNot Nothing Then
            Marshal.ReleaseComObject(mCalendarFolders)
            mCalendarFolders = Nothing
        End If
        If mOutlookNamespace IsNot Nothing Then
            Marshal.ReleaseComObject(mOutlookNamespace)
            mOutlookNamespace = Nothing
        End If
        If mOutlookApp IsNot Nothing Then
            Marshal.ReleaseComObject(mOutlookApp)
            mOutlookApp = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        FreeComObject()
        GC.SuppressFinalize(Me)
    End Sub
End Class
