' Copies contacts in both directions between the desktop Outlook contacts folder and
' WindowsMobile.ContactItem objects, using late-bound COM calls. CreateOutlookObject must run
' first: it fills three shared fields (the application, its MAPI namespace and the default
' contacts folder), which every reading and writing member then uses. Reads go through
' CloneOutlookContactToPhone and writes through ClonePhoneContactToOutlook. Both copy field by
' field through SetValue and pass pictures through a JPEG file in the local application-data
' folder. FreeComObject, called from Dispose or after a failed connect, releases the COM
' references.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices


Public Class OutlookContact
    Implements IDisposable

#Region "Non public enumerations"
    ''' <summary>
    ''' Members have no explicit values, so they number from 0; olContactItem is therefore 2, the
    ''' value that CreateContact passes to CreateItem.
    ''' </summary>
    Private Enum OlItemType
        olMailItem
        olAppointmentItem
        olContactItem
        olTaskItem
        olJournalItem
        olNoteItem
        olPostItem
        olDistributionListItem
    End Enum

    ''' <summary>
    ''' Explicit values matter here because they are passed straight to GetDefaultFolder; only
    ''' olFolderContacts (10) is used.
    ''' </summary>
    Private Enum OlDefaultFolders
        olFolderDeletedItems = 3
        olFolderOutbox = 4
        olFolderSentMail = 5
        olFolderInbox = 6
        olFolderCalendar = 9
        olFolderContacts = 10
        olFolderJournal = 11
        olFolderNotes = 12
        olFolderTasks = 13
        olFolderDrafts = 16
        olPublicFoldersAllPublicFolders = 18
        olFolderConflicts = 19
        olFolderSyncIssues = 20
        olFolderLocalFailures = 21
        olFolderServerFailures = 22
        olFolderJunk = 23
        olFolderRssFeeds = 25
        olFolderToDo = 28
        olFolderManagedEmail = 29
    End Enum
#End Region
    ''' <summary>
    ''' Detects Outlook only by whether its App Paths registry key exists under HKEY_LOCAL_MACHINE;
    ''' no values inside the key are read.
    ''' </summary>
    Public Shared Function OutlookIsAvailable() As Boolean
        Dim bOutlookIsPresent As Boolean = False
        Dim objOutlookKey As RegistryKey = Nothing
        Try
            objOutlookKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\OUTLOOK.EXE")
            If Not objOutlookKey Is Nothing Then
                bOutlookIsPresent = True
            End If
        Finally
            ' The Finally block closes the key even if OpenSubKey throws, in which case the
            ' exception still propagates to the caller.
            If Not objOutlookKey Is Nothing Then
                objOutlookKey.Close()
            End If
        End Try
        Return bOutlookIsPresent
    End Function


    ''' <summary>
    ''' The three COM references are filled in order by CreateOutlookObject and released in reverse
    ''' order by FreeComObject; they stay Nothing until a connect succeeds.
    ''' </summary>
    Private objOutlook As Object = Nothing
    Private objOutlookNamespace As Object = Nothing
    Private objContactFolders As Object = Nothing

    ''' <summary>
    ''' Returns True only when all three references were obtained. Any failure part-way releases
    ''' whatever was already acquired, so the fields are left all Nothing.
    ''' </summary>
    Public Function CreateOutlookObject() As Boolean

        Dim iReturn As Boolean
        If (OutlookIsAvailable()) = False Then
            Return False
        End If
        Try

            ' The second argument asks for the object on the named server, which here is the local
            ' machine.
            objOutlook = CreateObject("Outlook.Application", "localhost")


            objOutlookNamespace = (objOutlook).GetNamespace("MAPI")
            objContactFolders = objOutlookNamespace.GetDefaultFolder(OlDefaultFolders.olFolderContacts)


            iReturn = True
        Catch oe As Exception
            'Something failed during final Outlook connection. Exit with error.
            FreeComObject()
            iReturn = False
        End Try
        Return iReturn
    End Function
#Region " IDisposable Support "

    ''' <summary>
    ''' Releases the COM references at once and tells the garbage collector no finalization is
    ''' needed.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' After the first call, disposed stays True, so later calls release nothing; with
        ' disposing False, nothing is released either.
        If Not Me.disposed Then
            If disposing Then
                FreeComObject()
            End If
        End If
        Me.disposed = True
    End Sub

#End Region




    ''' <summary>
    ''' Returns the number of items in the top-level contacts folder only. When not connected, the
    ''' getter falls through and returns the Integer default of 0.
    ''' </summary>
    Public ReadOnly Property Count() As Integer


        Get

            If (objContactFolders Is Nothing = False) Then

                Return objContactFolders.Items.Count
            End If

        End Get
    End Property
    ''' <summary>
    ''' Writes phone fields onto a late-bound Outlook item. Because SetValue skips empty sources, an
    ''' empty phone field keeps the Outlook value rather than clearing it.
    ''' </summary>
    Private Sub ClonePhoneContactToOutlook(ByRef cContact As WindowsMobile.ContactItem, ByRef outlookContact As Object)

        ' Making an example of Dynamic programming now
        With outlookContact
            SetValue(cContact.AssistantName, .AssistantName)
            SetValue(cContact.AssistantTelephoneNumber, .AssistantTelephoneNumber)
            ' Birthday is checked first because SetValue reads the source's Length and cannot take
            ' Nothing.
            If Not String.IsNullOrEmpty(cContact.Birthday) Then
                SetValue(cContact.Birthday, .Birthday)
            End If

            SetValue(cContact.BodyText, .Body)

            SetValue(cContact.BusinessAddress, .BusinessAddress)
            SetValue(cContact.BusinessFaxNumber, .BusinessFaxNumber)
            SetValue(cContact.BusinessAddressCity, .BusinessAddressCity)
            SetValue(cContact.BusinessAddressCountry, .BusinessAddressCountry)
            SetValue(cContact.BusinessAddressCode, .BusinessAddressPostalCode)
            SetValue(cContact.BusinessAddressState, .BusinessAddressState)
            SetValue(cContact.BusinessAddressStreet, .BusinessAddressStreet)
            SetValue(cContact.Email1Address, .Email1Address)
            SetValue(cContact.HomeAddress, .HomeAddress)
            SetValue(cContact.HomeAddressCity, .HomeAddressCity)
            SetValue(cContact.HomeAddressCountry, .HomeAddressCountry)
            SetValue(cContact.HomeAddressCode, .HomeAddressPostalCode)
            SetValue(cContact.HomeAddressState, .HomeAddressState)
            SetValue(cContact.HomeAddressStreet, .HomeAddressStreet)
            SetValue(cContact.Email2Address, .Email2Address)
            SetValue(cContact.HomeTelephoneNumber, .HomeTelephoneNumber)
            SetValue(cContact.OtherAddress, .OtherAddress)
            SetValue(cContact.OtherAddressCity, .OtherAddressCity)
            SetValue(cContact.OtherAddressCountry, .OtherAddressCountry)
            SetValue(cContact.OtherAddressCode, .OtherAddressPostalCode)
            SetValue(cContact.OtherAddressState, .OtherAddressState)
            SetValue(cContact.OtherAddressStreet, .OtherAddressStreet)
            ' The Outlook primary number is filled from the phone's home number, matching the
            ' reverse mapping in CloneOutlookContactToPhone.
            SetValue(cContact.HomeTelephoneNumber, .PrimaryTelephoneNumber)
            SetValue(cContact.BusinessTelephoneNumber, .BusinessTelephoneNumber)
            SetValue(cContact.CarTelephoneNumber, .CarTelephoneNumber)
            SetValue(cContact.Children, .Children)
            SetValue(cContact.CompanyName, .CompanyName)
            SetValue(cContact.DepartMent, .Department)
            SetValue(cContact.Email1Address, .Email1Address)
            SetValue(cContact.FileAs, .FileAs)
            SetValue(cContact.FirstName, .FirstName)
            SetValue(cContact.LastName, .LastName)
            SetValue(cContact.JobTitle, .JobTitle)
            SetValue(cContact.HomeAddressState, .HomeAddressState)

            SetValue(cContact.MobileTelephoneNumber, .MobileTelephoneNumber)

            SetValue(cContact.Suffix, .Suffix)
            SetValue(cContact.NickName, .NickName)
            SetValue(cContact.PagerNumber, .PagerNumber)
            SetValue(cContact.Spouse, .Spouse)
            SetValue(cContact.WebPage, .WebPage)
            SetValue(cContact.Categories, .Categories)

            ' A picture is written only for a non-empty byte array, and this goes through a
            ' temporary JPEG file in SetOutlookContactPicture.
            If (Not cContact.Picture Is Nothing) Then
                If (cContact.Picture.Length > 0) Then
                    SetOutlookContactPicture(outlookContact, cContact.Picture)
                End If
            End If


        End With
    End Sub

    ''' <summary>
    ''' Reads a late-bound Outlook contact into a phone contact, overwriting only fields whose
    ''' Outlook value is non-empty.
    ''' </summary>
    Private Sub CloneOutlookContactToPhone(ByRef outlookContact As Object, ByRef cContact As WindowsMobile.ContactItem)
        With outlookContact
            'These next fields will break in some way if no data is entered,
            'or if the date is default (ie - #1/1/4501#) so we must first check and
            'only set data with an appropriate value.

            SetValue(.AssistantName, cContact.AssistantName)
            ' The Outlook EntryID is stored in Tag; UpdateContact later uses it to find the same
            ' Outlook item again.
            SetValue(.EntryID, cContact.Tag)
            SetValue(.AssistantTelephoneNumber, cContact.AssistantTelephoneNumber)
            ' A birthday of 1/1/4501 has year 4501, so it fails this test and is skipped. A real
            ' date such as 17 May 1980 becomes "1980-05-17 00:00:00".
            If Convert.ToDateTime(.Birthday.ToString).Year < 4501 Then
                SetValue(Convert.ToDateTime(.Birthday.ToString).ToString("yyyy-MM-dd HH:mm:ss"), cContact.Birthday)
            End If

            SetValue(.Body, cContact.BodyText)

            SetValue(.BusinessAddress, cContact.BusinessAddress)
            SetValue(.BusinessFaxNumber, cContact.BusinessFaxNumber)
            SetValue(.BusinessAddressCity, cContact.BusinessAddressCity)
            SetValue(.BusinessAddressCountry, cContact.BusinessAddressCountry)
            SetValue(.BusinessAddressPostalCode, cContact.BusinessAddressCode)
            SetValue(.BusinessAddressState, cContact.BusinessAddressState)
            SetValue(.BusinessAddressStreet, cContact.BusinessAddressStreet)
            SetValue(.Email1Address, cContact.Email1Address)
            SetValue(.HomeAddress, cContact.HomeAddress)
            SetValue(.HomeAddressCity, cContact.HomeAddressCity)
            SetValue(.HomeAddressCountry, cContact.HomeAddressCountry)
            SetValue(.HomeAddressPostalCode, cContact.HomeAddressCode)
            SetValue(.HomeAddressState, cContact.HomeAddressState)
            SetValue(.HomeAddressStreet, cContact.HomeAddressStreet)

            SetValue(.Email2Address, cContact.Email2Address)


            SetValue(.HomeTelephoneNumber, cContact.HomeTelephoneNumber)

            SetValue(.OtherAddress, cContact.OtherAddress)
            SetValue(.OtherAddressCity, cContact.OtherAddressCity)
            SetValue(.OtherAddressCountry, cContact.OtherAddressCountry)
            SetValue(.OtherAddressPostalCode, cContact.OtherAddressCode)
            SetValue(.OtherAddressState, cContact.OtherAddressState)
            SetValue(.OtherAddressStreet, cContact.OtherAddressStreet)


            SetValue(.PrimaryTelephoneNumber, cContact.HomeTelephoneNumber)

            SetValue(.BusinessAddress, cContact.BusinessAddress)
            SetValue(.BusinessTelephoneNumber, cContact.BusinessTelephoneNumber)
            SetValue(.BusinessFaxNumber, cContact.BusinessFaxNumber)
            SetValue(.CarTelephoneNumber, cContact.CarTelephoneNumber)
            SetValue(.Children, cContact.Children)
            SetValue(.CompanyName, cContact.CompanyName)
            SetValue(.Department, cContact.DepartMent)
            SetValue(.Email1Address, cContact.Email1Address)
            SetValue(.FileAs, cContact.FileAs)
            SetValue(.FirstName, cContact.FirstName)
            SetValue(.LastName, cContact.LastName)
            SetValue(.HomeAddress, cContact.HomeAddress)
            SetValue(.HomeTelephoneNumber, cContact.HomeTelephoneNumber)
            SetValue(.JobTitle, cContact.JobTitle)
            SetValue(.MobileTelephoneNumber, cContact.MobileTelephoneNumber)
            SetValue(.Suffix, cContact.Suffix)
            SetValue(.NickName, cContact.NickName)
            SetValue(.OtherAddress, cContact.OtherAddress)
            SetValue(.PagerNumber, cContact.PagerNumber)
            SetValue(.Spouse, cContact.Spouse)
            SetValue(.WebPage, cContact.WebPage)
            SetValue(.Categories, cContact.Categories)

            ' An empty path means there is no picture or its export failed; in that case the phone
            ' picture is left unchanged.
            Dim picturePath As String = GetOutlookContactPicturePath(outlookContact)
            If Not String.IsNullOrEmpty(picturePath) Then
                ' The saved file is decoded and re-encoded as JPEG into a byte array. Both Using
                ' blocks dispose the image and stream, which also releases the file that
                ' Image.FromFile holds open.
                Using img As Drawing.Image = Drawing.Image.FromFile(picturePath)
                    Using ms As New System.IO.MemoryStream
                        img.Save(ms, Drawing.Imaging.ImageFormat.Jpeg)
                        cContact.Picture = ms.ToArray
                    End Using

                End Using

            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns every top-level contact whose FileAs equals the argument exactly, or an empty list
    ''' when none match. CreateOutlookObject must have succeeded first, because the contacts folder
    ''' is used without a check.
    ''' </summary>
    Public Function Find(ByVal fileAs As String) As List(Of WindowsMobile.ContactItem)

        Dim contacts As New List(Of WindowsMobile.ContactItem)
        Dim contactsToIterator As Object = objContactFolders.Items
        ' Embedded double quotes are doubled so the filter stays well-formed; for example, O"Neil
        ' becomes [FileAs]="O""Neil".
        Dim contact As Object = contactsToIterator.Find(String.Format("[FileAs]=""{0}""", fileAs.Replace("""", """""")))


        ' The late-bound Find and FindNext return Nothing when there is no further match, which
        ' TypeName reports as "Nothing" and which ends the loop.
        Do While TypeName(contact) <> "Nothing"
            Dim contactItem As New WindowsMobile.ContactItem
            CloneOutlookContactToPhone(contact, contactItem)
            contacts.Add(contactItem)
            contact = contactsToIterator.FindNext()
        Loop

        Return contacts
    End Function
    ''' <summary>
    ''' Exports the attachment named ContactPicture.jpg to
    ''' &lt;LocalApplicationData&gt;\&lt;EntryID&gt;.jpg and returns that path. It returns an empty
    ''' string when the contact has no picture or the save throws. If several attachments match, the
    ''' last one processed decides the result.
    ''' </summary>
    Protected Function GetOutlookContactPicturePath(ByVal outlookContact As Object) As String
        Dim strPicturePath As String = String.Empty
        If outlookContact.HasPicture Then
            For Each att As Object In outlookContact.Attachments

                If (att.DisplayName = "ContactPicture.jpg") Then
                    Try
                        strPicturePath = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\" + outlookContact.EntryID + ".jpg"
                        ' Any old file at that path is deleted first so that SaveAsFile writes
                        ' onto a fresh path.
                        If (System.IO.File.Exists(strPicturePath)) Then
                            System.IO.File.Delete(strPicturePath)
                        End If
                        att.SaveAsFile(strPicturePath)
                    Catch ex As Exception
                        strPicturePath = ""
                    End Try
                End If
            Next
        End If
        Return strPicturePath
    End Function
    ''' <summary>
    ''' Decodes the bytes into an image, saves it to
    ''' &lt;LocalApplicationData&gt;\&lt;EntryID&gt;.jpg and attaches it with AddPicture. Any
    ''' exception, including undecodable bytes, is swallowed, and the contact is then simply left
    ''' without a new picture.
    ''' </summary>
    Protected Sub SetOutlookContactPicture(ByVal outlookContact As Object, ByVal bytImage As Byte())
        Try
            Using ms As New System.IO.MemoryStream(bytImage)
                Dim strPicturePath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\" + outlookContact.EntryID + ".jpg"
                Using img As Drawing.Image = Drawing.Image.FromStream(ms)
                    img.Save(strPicturePath)
                End Using
                outlookContact.AddPicture(strPicturePath)
            End Using
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Returns an empty list when not connected, since LoadFolders ignores a Nothing folder.
    ''' </summary>
    Public Function GetOutlookContacts() As List(Of WindowsMobile.ContactItem)
        Dim ListOfContacts As New List(Of WindowsMobile.ContactItem)
        LoadFolders(Me.objContactFolders, ListOfContacts)
        Return ListOfContacts
    End Function

    ''' <summary>
    ''' Walks depth-first: first each item of this folder, then each subfolder in index order.
    ''' Outlook's Folders collection is indexed from 1, so the loop runs from 1 to Count. The same
    ''' list instance collects results at every level.
    ''' </summary>
    Private Sub LoadFolders(ByVal folder As Object, ByRef contactlist As List(Of WindowsMobile.ContactItem))
        If (folder Is Nothing = False) Then
            For Each contact As Object In folder.Items
                Dim myContact As New WindowsMobile.ContactItem
                CloneOutlookContactToPhone(contact, myContact)
                contactlist.Add(myContact)
            Next
            If folder.Folders.Count > 0 Then
                For i As Integer = 1 To folder.Folders.Count
                    LoadFolders(folder.Folders(i), contactlist)
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Counts only the direct subfolders of the contacts folder, and needs a prior successful
    ''' connect.
    ''' </summary>
    Public ReadOnly Property FoldersCountProperty() As Integer
        Get
            Return objContactFolders.Folders.Count
        End Get
    End Property
    ''' <summary>
    ''' Finds the Outlook item by the EntryID kept in Tag, within the contacts folder's store, then
    ''' copies the phone fields onto it and saves. It returns True only after a save. If no item is
    ''' returned, control falls through to the Boolean default False; any exception, including a Tag
    ''' of Nothing, also gives False.
    ''' </summary>
    Public Function UpdateContact(ByVal cContact As WindowsMobile.ContactItem) As Boolean


        Try

            ' Get the contact.
            Dim storeID As String = objContactFolders.StoreID

            Dim ContactItem As Object = objOutlookNamespace.GetItemFromID(cContact.Tag.ToString, storeID)

            If (ContactItem Is Nothing = False) Then
                ClonePhoneContactToOutlook(cContact, ContactItem)

                ContactItem.Save()

                Return True

            End If



        Catch oe As Exception
            Return False
        End Try
    End Function


#Region "array read"
    ''' <summary>
    ''' Index into the top-level contacts folder as Outlook numbers it, from 1 to Count. An index
    ''' above Count, or no connection, gives Nothing.
    ''' </summary>
    Default ReadOnly Property Items(ByVal ItemIndex As Integer) As WindowsMobile.ContactItem
        Get

            If (objContactFolders Is Nothing = False) Then
                If ItemIndex <= Me.Count Then
                    Dim outlookContact As Object = objContactFolders.Items(ItemIndex)
                    If (outlookContact Is Nothing = False) Then
                        Dim obj As New WindowsMobile.ContactItem
                        If (Not obj Is Nothing) Then
                            CloneOutlookContactToPhone(outlookContact, obj)
                            Return obj
                        End If
                        Return Nothing
                    End If

                Else
                    Return Nothing
                End If

            Else
                Return Nothing
            End If
            Return Nothing

        End Get
    End Property
#End Region


    ''' <summary>
    ''' Each reference is released and then set to Nothing, so a repeated call, or a call after a
    ''' failed connect, skips references that are already gone.
    ''' </summary>
    Private Sub FreeComObject()
        If (Not objContactFolders Is Nothing) Then
            Marshal.ReleaseComObject(objContactFolders)
            objContactFolders = Nothing
        End If

        If (Not objOutlookNamespace Is Nothing) Then
            Marshal.ReleaseComObject(objOutlookNamespace)
            objOutlookNamespace = Nothing
        End If

        If (Not objOutlook Is Nothing) Then
            Marshal.ReleaseComObject(objOutlook)
            objOutlook = Nothing
        End If

    End Sub

    ''' <summary>
    ''' CreateItem is given olContactItem (2), and the new item is filled and then saved. The
    ''' function returns True even when nothing was created because there is no connection or
    ''' cContact is Nothing; only an exception gives False.
    ''' </summary>
    Public Function CreateContact(ByVal cContact As WindowsMobile.ContactItem) As Boolean


        Dim oContact As Object = Nothing

        Try
            If (Not objOutlook Is Nothing) Then
                If (Not cContact Is Nothing) Then
                    oContact = objOutlook.CreateItem(OlItemType.olContactItem)

                    ClonePhoneContactToOutlook(cContact, oContact)
                    oContact.Save()
                End If

            End If

            Return True
        Catch oe As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Set by Dispose(Boolean) so that the COM references are released at most once.
    ''' </summary>
    Protected disposed As Boolean = False
    ''' <summary>
    ''' Copies only non-empty text, so a blank source never erases an existing destination value.
    ''' The source must not be Nothing, since its Length is read.
    ''' </summary>
    Private Sub SetValue(ByVal sourceString As String, ByRef destString As String)
        If sourceString.Length > 0 Then
            destString = sourceString
        End If

    End Sub
End Class
