Imports System.ServiceModel
Imports LorroZo.TELTANORNetBase

''' <summary>
''' The program's client of the control center's AttachService. The channel is opened on the first
''' call, with the endpoint "AttachService" of App.config, and the token that Connect gives goes to
''' every call that takes one. A channel that has faulted is opened anew on the next call.
''' </summary>
Public Class ServiceProxy

    ''' <summary>
    ''' One factory and channel for the whole program; _appToken belongs to the channel on which
    ''' Connect was last called.
    ''' </summary>
    Private Shared _factory As DuplexChannelFactory(Of TELTANORAttachService.IAttachService)
    Private Shared _service As TELTANORAttachService.IAttachService
    Private Shared _appToken As String = ""

    Private Shared ReadOnly Property Service As TELTANORAttachService.IAttachService
        Get
            ' Any state but Opened, such as Faulted or Closed, counts as unusable, and a new
            ' factory, channel and token replace the old ones.
            If _service Is Nothing OrElse CType(_service, ICommunicationObject).State <> CommunicationState.Opened Then
                ' Abort rather than Close, because the old factory may be faulted, where Close
                ' would throw.
                If _factory IsNot Nothing Then _factory.Abort()
                ' The InstanceContext routes the service's callbacks on this channel to a new
                ' AttachServiceCallback.
                _factory = New DuplexChannelFactory(Of TELTANORAttachService.IAttachService)(New InstanceContext(New AttachServiceCallback), "AttachService")
                _service = _factory.CreateChannel()
                ' Connect sends the program's assembly name and returns the token; each reconnect
                ' replaces it.
                _appToken = _service.Connect(My.Application.Info.AssemblyName)
            End If
            Return _service
        End Get
    End Property

    Public Shared Sub PushGlobalInfoToNetBase()
        ' Service is evaluated before _appToken is read as an argument, so a reconnect inside it
        ' already supplies the new token; the same holds for each call below that passes
        ' _appToken.
        Dim info As IAttachService.GlobalSocketInfo = Service.GetGlobalSocketInfo(_appToken)
        ' The control center's year and district are copied into TELTANORClass's shared fields.
        TELTANORClass.UserYear = info.UserYear
        TELTANORClass.UserDiNo = info.UserDiNo
    End Sub

    Public Shared Function GetTELTANORPathDataQCCUser() As String
        ' The path is stored in TELTANORGlobal as well as returned.
        TELTANORGlobal.TELTANORPathDataQCCUser = Service.GetTELTANORPathDataQCCUser(_appToken)
        Return TELTANORGlobal.TELTANORPathDataQCCUser
    End Function

    Public Shared Function GetUsersec(ByVal usersecKey As String) As String
        Return Service.GetUsersec(_appToken, usersecKey)
    End Function

    ''' <summary>
    ''' These data calls, and the two district-name calls below, send no token; they share only the
    ''' channel.
    ''' </summary>
    Public Shared Function SendLookupCommand(ByVal data As AttachmentObjects.AttachmentLookupData) As AttachmentObjects.AttachmentLookupData
        Return Service.SendLookupCommand(data)
    End Function

    Public Shared Function RetrieveFileCommand(ByVal data As AttachmentObjects.AttachmentsRetrieveFileData) As AttachmentObjects.AttachmentsRetrieveFileData
        Return Service.RetrieveFileCommand(data)
    End Function

    Public Shared Function UpdateFileCommand(ByVal data As AttachmentObjects.AttachmentsUploadFileData) As AttachmentObjects.AttachmentsUploadFileData
        Return Service.UpdateFileCommand(data)
    End Function

    Public Shared Function DeleteFileCommand(ByVal data As AttachmentObjects.AttachmentsDeleteFileData) As AttachmentObjects.AttachmentsDeleteFileData
        Return Service.DeleteFileCommand(data)
    End Function

    Public Shared Function UpdateURLCommand(ByVal data As AttachmentObjects.AttachmentsUpdateURLData) As AttachmentObjects.AttachmentsUpdateURLData
        Return Service.UpdateURLCommand(data)
    End Function

    Public Shared Function UpdateDescCommand(ByVal data As AttachmentObjects.AttachmentsUpdateDescData) As AttachmentObjects.AttachmentsUpdateDescData
        Return Service.UpdateDescCommand(data)
    End Function

    Public Shared Function CurrentPerpayDistRecordName(ByVal Dist As String) As String
        Return Service.CurrentPerpayDistRecordName(Dist)
    End Function

    Public Shared Function CurrentGLDSYSDistRecordName(ByVal Dist As String, ByVal Year As String) As String
        Return Service.CurrentGLDSYSDistRecordName(Dist, Year)
    End Function

    Public Shared Sub DisconnectService()
        ' No channel was ever opened, so there is nothing to close.
        If _service Is Nothing Then Exit Sub
        Try
            ' Disconnect comes before Close so the service drops the token while the channel still
            ' works; if either throws, Abort tears the factory down without raising again.
            _service.Disconnect(_appToken)
            _factory.Close()
        Catch ex As Exception
            _factory.Abort()
        End Try
        ' Clearing both makes the next use of Service open a new channel and connect again.
        _service = Nothing
        _factory = Nothing
    End Sub

End Class

''' <summary>
''' Takes the service's one-way calls on the program's channel and writes them to the log.
''' </summary>
Public Class AttachServiceCallback
    Implements TELTANORAttachService.IAttachServiceCallback

    ''' <summary>
    ''' The service calls these on the program's channel; each one only writes to the log.
    ''' </summary>
    Public Sub SendMessageToClient(ByVal msg As String) Implements TELTANORAttachService.IAttachServiceCallback.SendMessageToClient
        AddToLog("Message from the control center: " & msg)
    End Sub

    Public Sub SocketConnected(ByVal appToken As String, ByVal socketHandle As String) Implements TELTANORAttachService.IAttachServiceCallback.SocketConnected
        AddToLog("Socket connected: " & socketHandle)
    End Sub

    Public Sub SocketDataReceived(ByVal handle As String, ByVal packet As String) Implements TELTANORAttachService.IAttachServiceCallback.SocketDataReceived
        ' Only the handle is logged; the packet's content is not written.
        AddToLog("Socket data received: " & handle)
    End Sub

End Class
