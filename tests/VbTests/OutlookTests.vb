Imports System.IO
Imports Microsoft.Win32
Imports selmevio.brireRo

''' <summary>
''' 008's Outlook wrappers against the Outlook stand-in (stubs/OutlookApplication), whose data is
''' a scratch folder; Outlook counts as installed while its App Paths key is there.
''' </summary>
Public Class OutlookTests
    Implements IDisposable

    Private Const AppPath As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE"
    Private ReadOnly data As String = Path.Combine(Path.GetTempPath(), "outlook-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' addedKey remembers whether this instance created the App Paths key, so Dispose deletes only
    ''' a key it made itself.
    ''' </summary>
    Private ReadOnly addedKey As Boolean

    ''' <summary>
    ''' The machine's registry keys (HKLM) go to a scratch folder.
    ''' </summary>
    Shared Sub New()
        ' The shared constructor sets MONO_REGISTRY_PATH before any registry access in the class,
        ' so the machine keys go to the scratch folder when running on Mono.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "OutlookTests-registry"))
    End Sub

    Public Sub New()
        ' A GUID-named folder per instance keeps each test's contacts apart.
        Environment.SetEnvironmentVariable("PCSUITE_OUTLOOK", data)
        addedKey = Registry.LocalMachine.OpenSubKey(AppPath) Is Nothing
        If addedKey Then
            ' The key's default value points at OutlookApplication.dll in the test output folder.
            Registry.LocalMachine.CreateSubKey(AppPath).SetValue("", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OutlookApplication.dll"))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If addedKey Then Registry.LocalMachine.DeleteSubKey(AppPath)
        If Directory.Exists(data) Then Directory.Delete(data, True)
    End Sub

    <Fact>
    Public Sub ContactsAreCreatedReadFoundAndUpdated()
        Dim outlook As New OutlookContact()
        Assert.True(OutlookContact.OutlookIsAvailable())
        Assert.True(outlook.CreateOutlookObject())
        Dim wang As New WindowsMobile.ContactItem()
        wang.FileAs = "Wang, Li"
        wang.FirstName = "Li"
        wang.MobileTelephoneNumber = "13912345678"
        wang.HomeAddressCity = "Beijing"
        wang.Birthday = "1985-03-02"
        Assert.True(outlook.CreateContact(wang))
        Directory.CreateDirectory(Path.Combine(data, "Contacts", "Family"))
        ' A contact written straight into the Family subfolder is also returned by
        ' GetOutlookContacts. Its Tag is the file name without its extension.
        File.WriteAllLines(Path.Combine(data, "Contacts", "Family", "F1.txt"), {"FileAs=Liu, Fang", "MobileTelephoneNumber=15800002222", "Birthday=1990-05-01"})

        Dim all As List(Of WindowsMobile.ContactItem) = outlook.GetOutlookContacts()
        Assert.Equal({"Wang, Li", "Liu, Fang"}, all.Select(Function(c) c.FileAs).ToArray())
        Assert.Equal("Beijing", all(0).HomeAddressCity)
        Assert.Equal("13912345678", all(0).MobileTelephoneNumber)
        ' Birthdays come back as date and time with a zero time of day.
        Assert.Equal("1985-03-02 00:00:00", all(0).Birthday)
        Assert.Equal("1990-05-01 00:00:00", all(1).Birthday)
        Assert.Equal("F1", all(1).Tag)
        ' Count, FoldersCountProperty and the indexer cover only the contact created through the
        ' wrapper, not the one in the subfolder.
        Assert.Equal(1, outlook.Count)
        Assert.Equal(1, outlook.FoldersCountProperty)
        Assert.Equal("Wang, Li", outlook(1).FileAs)

        Dim found As WindowsMobile.ContactItem = outlook.Find("Wang, Li").Single()
        Assert.Empty(outlook.Find("Zhang, Wei"))
        found.MobileTelephoneNumber = "13800000000"
        found.CompanyName = "Fabrikam"
        ' The update changes only the fields that were set and keeps the city. The quoted name
        ' afterwards shows that quotes survive both saving and Find.
        Assert.True(outlook.UpdateContact(found))
        found = outlook.Find("Wang, Li").Single()
        Assert.Equal("13800000000", found.MobileTelephoneNumber)
        Assert.Equal("Fabrikam", found.CompanyName)
        Assert.Equal("Beijing", found.HomeAddressCity)
        Assert.True(outlook.CreateContact(New WindowsMobile.ContactItem() With {.FileAs = "Li ""Lee"" Na"}))
        Assert.Equal("Li ""Lee"" Na", outlook.Find("Li ""Lee"" Na").Single().FileAs)
    End Sub
End Class
