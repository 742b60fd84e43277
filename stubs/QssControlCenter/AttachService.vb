' Stand-in for the QSS Control Center's AttachService (see ControlCenter.vb): keeps attachments
' in a data folder and answers the Attachments Manager's calls.
Imports System.IO
Imports System.ServiceModel
Imports System.Text
Imports AttachmentObjects
Imports LorroZo.WCFServices.Services
Imports Contract = LorroZo.WCFServices.Services.TELTANORAttachService

''' <summary>
''' Keeps attachments in ControlCenter.DataFolder: one shared table of records, loaded from
''' attachments.xml on first use and rewritten after each change, with each attachment's content in
''' its own "DocID.content" file, and every read or write of the store made under one shared lock.
''' Each client session holds its own upload buffer, so an upload has to run in order: mModeClear
''' starts it, each mModeUpdate appends records of 132 characters (a record "0005HELLO" padded to
''' 132 adds "HELLO"), and mModeClose stores the content under the next DocID, which is 10001 in an
''' empty store and otherwise the highest DocID plus 1. A lookup returns a district's, key's and
''' application's rows, narrowed by document type when one is given, and shows deleted rows only
''' when the user's ATCHSU setting starts with "Y". Each retrieval adds one to TimesViewed and
''' records the user, date and time. Every call in the last region throws NotSupportedException.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.PerSession, ConcurrencyMode:=ConcurrencyMode.Single)>
Public Class AttachService
    Implements Contract.IAttachService

    Private Const RECORD_LENGTH As Integer = 132
    Private Shared ReadOnly _storeLock As New Object
    Private Shared _attachments As DataTable
    ''' <summary>The content of the upload that this session has started, Nothing when none.</summary>
    Private _upload As StringBuilder

#Region "Store"
    Private Shared ReadOnly Property IndexFile As String
        Get
            Return Path.Combine(ControlCenter.DataFolder, "attachments.xml")
        End Get
    End Property

    Private Shared Function ContentFile(ByVal docID As Integer) As String
        Return Path.Combine(ControlCenter.DataFolder, docID & ".content")
    End Function

    ''' <summary>
    ''' The attachments' records, read from the data folder on first use; each content is a file of
    ''' its own beside them.
    ''' </summary>
    Private Shared ReadOnly Property Attachments As DataTable
        Get
            If _attachments Is Nothing Then
                Dim table As New DataTable("Attachment")
                table.Columns.Add("DocID", GetType(Integer))
                For Each name In {"District", "Year", "AppID", "DocType", "Key", "Description", "FileType", "DocDate", "UploadDate", "LastUser", "LastUserDate", "LastUserTime", "Deleted"}
                    table.Columns.Add(name, GetType(String))
                Next
                table.Columns.Add("TimesViewed", GetType(Integer))
                table.PrimaryKey = {table.Columns("DocID")}
                Directory.CreateDirectory(ControlCenter.DataFolder)
                If File.Exists(IndexFile) Then table.ReadXml(IndexFile)
                _attachments = table
            End If
            Return _attachments
        End Get
    End Property

    Private Shared Sub SaveIndex()
        Attachments.WriteXml(IndexFile, XmlWriteMode.WriteSchema)
    End Sub

    Private Shared Function FindAttachment(ByVal docID As String) As DataRow
        Dim id As Integer
        If Not Integer.TryParse(Trim(docID), id) Then Return Nothing
        Return Attachments.Rows.Find(id)
    End Function

    ''' <summary>
    ''' Makes a change to the attachment docID and keeps it; an unknown docID answers an error in
    ''' the reply instead.
    ''' </summary>
    Private Shared Sub ChangeAttachment(ByVal reply As AttachmentServiceData, ByVal docID As String, ByVal change As Action(Of DataRow))
        SyncLock _storeLock
            Dim row As DataRow = FindAttachment(docID)
            If row Is Nothing Then
                reply.DBErrorMessage = "Attachment " & Trim(docID) & " was not found."
                Exit Sub
            End If
            change(row)
            SaveIndex()
        End SyncLock
    End Sub

    Private Shared Function IsSuperUser() As Boolean
        Dim record As String = Nothing
        Return ControlCenter.ReadKeyValueFile(ControlCenter.UsersecFile).TryGetValue("ATCHSU", record) AndAlso record.Trim.ToUpper.StartsWith("Y")
    End Function
#End Region

#Region "Session"
    Public Function Connect(ByVal appName As String) As String Implements Contract.IAttachService.Connect
        Return appName & ":" & Guid.NewGuid().ToString("N")
    End Function

    Public Sub Disconnect(ByVal appToken As String) Implements Contract.IAttachService.Disconnect
        _upload = Nothing
    End Sub

    Public Function GetGlobalSocketInfo(ByVal appToken As String) As IAttachService.GlobalSocketInfo Implements Contract.IAttachService.GetGlobalSocketInfo
        Dim user = ControlCenter.ReadKeyValueFile(ControlCenter.UsersecFile)
        Dim info As New IAttachService.GlobalSocketInfo
        If user.ContainsKey("YEAR") Then info.UserYear = user("YEAR").Trim
        If user.ContainsKey("DISTRICT") Then info.UserDiNo = CInt(Val(user("DISTRICT")))
        Return info
    End Function

    Public Function GetUsersec(ByVal appToken As String, ByVal usersecKey As String) As String Implements Contract.IAttachService.GetUsersec
        Dim record As String = Nothing
        If ControlCenter.ReadKeyValueFile(ControlCenter.UsersecFile).TryGetValue(usersecKey, record) Then Return record
        Return ""
    End Function

    Public Function GetTELTANORPathDataQCCUser(ByVal appToken As String) As String Implements Contract.IAttachService.GetTELTANORPathDataQCCUser
        Directory.CreateDirectory(Path.Combine(ControlCenter.UserDataFolder, "temp"))
        Return ControlCenter.UserDataFolder
    End Function

    Public Function CurrentGLDSYSDistRecordName(ByVal Dist As String, ByVal Year As String) As String Implements Contract.IAttachService.CurrentGLDSYSDistRecordName
        Dim name As String = Nothing
        If ControlCenter.ReadKeyValueFile(ControlCenter.DistrictsFile).TryGetValue(Trim(Dist).PadLeft(3, "0"c), name) Then Return name.Trim
        Throw New FaultException("There is no record of district " & Dist & ".")
    End Function

    Public Function CurrentPerpayDistRecordName(ByVal Dist As String) As String Implements Contract.IAttachService.CurrentPerpayDistRecordName
        Return CurrentGLDSYSDistRecordName(Dist, "")
    End Function
#End Region

#Region "Attachments"
    Public Function SendLookupCommand(ByVal data As AttachmentLookupData) As AttachmentLookupData Implements Contract.IAttachService.SendLookupCommand
        Dim table As DataTable = data.Attachment_DataSet.Tables("Table1")
        table.Clear()
        Dim superUser As Boolean = IsSuperUser()
        SyncLock _storeLock
            For Each row As DataRow In Attachments.Select("", "DocID")
                If row("District") <> Trim(data.District) OrElse row("Key") <> Trim(data.Key) OrElse row("AppID") <> Trim(data.AppID) Then Continue For
                If Trim(data.DocumentType) <> "" AndAlso row("DocType") <> Trim(data.DocumentType) Then Continue For
                If row("Deleted") = "Y" AndAlso Not superUser Then Continue For
                table.Rows.Add(row("DocType"), row("DocID"), row("DocDate"), row("Key"), row("Description"), row("FileType"), row("UploadDate"),
                               row("TimesViewed"), row("LastUser"), row("LastUserDate"), row("LastUserTime"), row("District"), row("Deleted"))
            Next
        End SyncLock
        data.HasFiles = table.Rows.Count > 0
        Return data
    End Function

    Public Function RetrieveFileCommand(ByVal data As AttachmentsRetrieveFileData) As AttachmentsRetrieveFileData Implements Contract.IAttachService.RetrieveFileCommand
        ChangeAttachment(data, data.DocID,
            Sub(row)
                data.FileType = row("FileType")
                data.FileAsString = File.ReadAllText(ContentFile(row("DocID")), Encoding.UTF8)
                row("TimesViewed") += 1
                row("LastUser") = Environment.UserName
                row("LastUserDate") = Now.ToString("MM/dd/yyyy")
                row("LastUserTime") = Now.ToString("HH:mm")
            End Sub)
        Return data
    End Function

    ''' <summary>
    ''' mModeClear starts an upload, mModeUpdate adds RecordCount records of 132 characters (a
    ''' four-digit length, then the content padded to 128), and mModeClose stores the attachment.
    ''' </summary>
    Public Function UpdateFileCommand(ByVal data As AttachmentsUploadFileData) As AttachmentsUploadFileData Implements Contract.IAttachService.UpdateFileCommand
        Select Case data.Mode
            Case AttachmentsUploadFileData.UpdateMode.mModeClear
                _upload = New StringBuilder
            Case AttachmentsUploadFileData.UpdateMode.mModeUpdate
                If _upload Is Nothing Then
                    data.DBErrorMessage = "No upload has been started."
                ElseIf data.RecordValue Is Nothing OrElse data.RecordValue.Length < data.RecordCount * RECORD_LENGTH Then
                    data.DBErrorMessage = "The upload sent fewer records than it counted."
                Else
                    For i As Integer = 0 To data.RecordCount - 1
                        Dim record As String = data.RecordValue.Substring(i * RECORD_LENGTH, RECORD_LENGTH)
                        Dim length As Integer
                        If Not Integer.TryParse(record.Substring(0, 4), length) OrElse length > RECORD_LENGTH - 4 Then
                            data.DBErrorMessage = "Record " & (i + 1) & " of the upload is not valid."
                            Exit For
                        End If
                        _upload.Append(record, 4, length)
                    Next
                End If
                data.RecordValue = ""
            Case AttachmentsUploadFileData.UpdateMode.mModeClose
                If _upload Is Nothing Then
                    data.DBErrorMessage = "No upload has been started."
                    Return data
                End If
                data.FileNumber = AddAttachment(data, _upload.ToString()).ToString()
                _upload = Nothing
        End Select
        Return data
    End Function

    Private Shared Function AddAttachment(ByVal data As AttachmentsUploadFileData, ByVal content As String) As Integer
        SyncLock _storeLock
            Dim docID As Integer = If(Attachments.Rows.Count = 0, 10001, CInt(Attachments.Compute("MAX(DocID)", "")) + 1)
            Dim today As String = Now.ToString("MM/dd/yyyy")
            File.WriteAllText(ContentFile(docID), content, Encoding.UTF8)
            Attachments.Rows.Add(docID, Trim(data.District), Trim(data.Year), Trim(data.AppID), Trim(data.DocumentType), Trim(data.Key), data.Description,
                                 Trim(data.FileType).ToUpper, today, today, Environment.UserName, today, Now.ToString("HH:mm"), "", 0)
            SaveIndex()
            Return docID
        End SyncLock
    End Function

    Public Function DeleteFileCommand(ByVal data As AttachmentsDeleteFileData) As AttachmentsDeleteFileData Implements Contract.IAttachService.DeleteFileCommand
        ChangeAttachment(data, data.DocID,
            Sub(row)
                If data.PermanentlyDelete Then
                    File.Delete(ContentFile(row("DocID")))
                    row.Delete()
                    Attachments.AcceptChanges()
                Else
                    row("Deleted") = If(data.UnDelete, "", "Y")
                End If
            End Sub)
        Return data
    End Function

    Public Function UpdateURLCommand(ByVal data As AttachmentsUpdateURLData) As AttachmentsUpdateURLData Implements Contract.IAttachService.UpdateURLCommand
        ChangeAttachment(data, data.DocID,
            Sub(row)
                File.WriteAllText(ContentFile(row("DocID")), data.Path, Encoding.UTF8)
                row("Description") = data.Desc
            End Sub)
        Return data
    End Function

    Public Function UpdateDescCommand(ByVal data As AttachmentsUpdateDescData) As AttachmentsUpdateDescData Implements Contract.IAttachService.UpdateDescCommand
        ChangeAttachment(data, data.DocID, Sub(row) row("Description") = data.Description)
        Return data
    End Function
#End Region

#Region "Calls the Attachments Manager does not make"
    Public Sub TestPing(ByVal appToken As String) Implements Contract.IAttachService.TestPing
        Throw New NotSupportedException()
    End Sub
    Public Sub LogApplicationMessage(ByVal appToken As String, ByVal msg As String) Implements Contract.IAttachService.LogApplicationMessage
        Throw New NotSupportedException()
    End Sub
    Public Sub SendMessageToApp(ByVal appTokenFrom As String, ByVal appTokenTo As String, ByVal msg As String) Implements Contract.IAttachService.SendMessageToApp
        Throw New NotSupportedException()
    End Sub
    Public Function GetLogs(ByVal appToken As String) As String() Implements Contract.IAttachService.GetLogs
        Throw New NotSupportedException()
    End Function
    Public Function GetMessagesForApp(ByVal appToken As String) As String() Implements Contract.IAttachService.GetMessagesForApp
        Throw New NotSupportedException()
    End Function
    Public Sub ClearLogs(ByVal appToken As String) Implements Contract.IAttachService.ClearLogs
        Throw New NotSupportedException()
    End Sub
    Public Function GetActiveClients(ByVal appToken As String) As String() Implements Contract.IAttachService.GetActiveClients
        Throw New NotSupportedException()
    End Function
    Public Function GetAppNameFromToken(ByVal appToken As String) As String Implements Contract.IAttachService.GetAppNameFromToken
        Throw New NotSupportedException()
    End Function
    Public Sub GetAttachment(ByVal appTokenFrom As String, ByVal appID As IAttachService.AttachmentAppID, ByVal docType As IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String) Implements Contract.IAttachService.GetAttachment
        Throw New NotSupportedException()
    End Sub
    Public Sub GetAttachmentSuperUser(ByVal appToken As String) Implements Contract.IAttachService.GetAttachmentSuperUser
        Throw New NotSupportedException()
    End Sub
    Public Sub SetGlobalSocketInfo(ByVal info As IAttachService.GlobalSocketInfo) Implements Contract.IAttachService.SetGlobalSocketInfo
        Throw New NotSupportedException()
    End Sub
    Public Sub CreateSocket(ByVal appToken As String, ByVal serverType As IAttachService.ServerType, ByVal serverName As IAttachService.ServerNames, ByVal msg As String) Implements Contract.IAttachService.CreateSocket
        Throw New NotSupportedException()
    End Sub
    Public Sub SubscribeClient(ByVal appToken As String) Implements Contract.IAttachService.SubscribeClient
        Throw New NotSupportedException()
    End Sub
    Public Sub TriggerSocketcallback(ByVal appToken As String, ByVal msg As String) Implements Contract.IAttachService.TriggerSocketcallback
        Throw New NotSupportedException()
    End Sub
    Public Sub RestoreMasterfileDataCache() Implements Contract.IAttachService.RestoreMasterfileDataCache
        Throw New NotSupportedException()
    End Sub
    Public Sub StoreMasterfileDataCache() Implements Contract.IAttachService.StoreMasterfileDataCache
        Throw New NotSupportedException()
    End Sub
    Public Sub DisplayAttachment(ByVal appTokenFrom As String, ByVal appID As IAttachService.AttachmentAppID, ByVal docType As IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String, ByVal attachmentIdx As Integer) Implements Contract.IAttachService.DisplayAttachment
        Throw New NotSupportedException()
    End Sub
    Public Function GetAttachmentsList(ByVal appTokenFrom As String, ByVal appID As IAttachService.AttachmentAppID, ByVal docType As IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String) As AttachmentLookupData Implements Contract.IAttachService.GetAttachmentsList
        Throw New NotSupportedException()
    End Function
    Public Function GetAttachmentsCount(ByVal appTokenFrom As String, ByVal appID As IAttachService.AttachmentAppID, ByVal docType As IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String) As Integer Implements Contract.IAttachService.GetAttachmentsCount
        Throw New NotSupportedException()
    End Function
    Public Function GetCurrentVersion() As String Implements Contract.IAttachService.GetCurrentVersion
        Throw New NotSupportedException()
    End Function
    Public Function TestWrapper(ByVal msg As String) As String Implements Contract.IAttachService.TestWrapper
        Throw New NotSupportedException()
    End Function
#End Region

End Class
