' Declares the client side of a sessionful, duplex WCF contract. IAttachService lists the
' operations the client sends to the server. IAttachServiceCallback lists the messages the server
' can push back to the client over the same session. Some operations are request-reply and block
' until a response arrives. Others are one-way and return as soon as the message is sent. Many
' operations take a token string as their first argument. Every call made through one proxy shares
' that proxy's session.
Namespace TELTANORAttachService
    
    ''' <summary>
    ''' SessionMode.Required means the binding must support sessions, or opening the channel fails.
    ''' CallbackContract makes the contract duplex, so the proxy must be built with an object
    ''' implementing IAttachServiceCallback. ConfigurationName is the contract name that the client
    ''' endpoint configuration has to use.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="TELTANORAttachService.IAttachService", CallbackContract:=GetType(TELTANORAttachService.IAttachServiceCallback), SessionMode:=System.ServiceModel.SessionMode.Required)>  _
    Public Interface IAttachService
        
        ''' <summary>
        ''' Request-reply: the caller waits for the reply message. The Action and ReplyAction
        ''' strings must match the server's, or the message will not be dispatched to the right
        ''' operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/Connect", ReplyAction:="http://tempuri.org/IAttachService/ConnectResponse")>  _
        Function Connect(ByVal appName As String) As String
        
        ''' <summary>
        ''' IsOneWay means the call returns once the message is sent. The caller gets no result, and
        ''' a fault thrown by the server is not reported back through this call. One-way operations
        ''' must be Subs, which is why every one-way member here has no return type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/Disconnect")>  _
        Sub Disconnect(ByVal appToken As String)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/TestPing")>  _
        Sub TestPing(ByVal appToken As String)
        
        ''' <summary>
        ''' Message logging is one-way, so the client gets no confirmation that the server accepted
        ''' the message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/LogApplicationMessage")>  _
        Sub LogApplicationMessage(ByVal appToken As String, ByVal msg As String)
        
        ''' <summary>
        ''' SendMessageToApp takes both a sending and a receiving token. Like the other one-way
        ''' calls, it gives no indication whether the target exists.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/SendMessageToApp")>  _
        Sub SendMessageToApp(ByVal appTokenFrom As String, ByVal appTokenTo As String, ByVal msg As String)
        
        ''' <summary>
        ''' GetLogs, GetMessagesForApp and GetActiveClients each return a String array built from
        ''' the reply message. The caller should be ready for an empty or Nothing array.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetLogs", ReplyAction:="http://tempuri.org/IAttachService/GetLogsResponse")>  _
        Function GetLogs(ByVal appToken As String) As String()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetMessagesForApp", ReplyAction:="http://tempuri.org/IAttachService/GetMessagesForAppResponse")>  _
        Function GetMessagesForApp(ByVal appToken As String) As String()
        
        ''' <summary>
        ''' ClearLogs is one-way, so a GetLogs issued right after it is not guaranteed to see the
        ''' cleared state.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/ClearLogs")>  _
        Sub ClearLogs(ByVal appToken As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetActiveClients", ReplyAction:="http://tempuri.org/IAttachService/GetActiveClientsResponse")>  _
        Function GetActiveClients(ByVal appToken As String) As String()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetAppNameFromToken", ReplyAction:="http://tempuri.org/IAttachService/GetAppNameFromTokenResponse")>  _
        Function GetAppNameFromToken(ByVal appToken As String) As String
        
        ''' <summary>
        ''' GetAttachment is one-way, so nothing comes back from this call itself. The appID,
        ''' docType, key, dist and FY values identify the attachment. The enum types are referenced
        ''' from another namespace rather than declared here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/GetAttachment")>  _
        Sub GetAttachment(ByVal appTokenFrom As String, ByVal appID As LorroZo.WCFServices.Services.IAttachService.AttachmentAppID, ByVal docType As LorroZo.WCFServices.Services.IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String)
        
        ''' <summary>
        ''' GetAttachmentSuperUser takes only a token, unlike GetAttachment, and is also one-way.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/GetAttachmentSuperUser")>  _
        Sub GetAttachmentSuperUser(ByVal appToken As String)
        
        ''' <summary>
        ''' SetGlobalSocketInfo is one of the few calls that take no token. It passes a
        ''' GlobalSocketInfo object, which GetGlobalSocketInfo below returns by token.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/SetGlobalSocketInfo")>  _
        Sub SetGlobalSocketInfo(ByVal info As LorroZo.WCFServices.Services.IAttachService.GlobalSocketInfo)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetGlobalSocketInfo", ReplyAction:="http://tempuri.org/IAttachService/GetGlobalSocketInfoResponse")>  _
        Function GetGlobalSocketInfo(ByVal appToken As String) As LorroZo.WCFServices.Services.IAttachService.GlobalSocketInfo
        
        ''' <summary>
        ''' CreateSocket is one-way. Of the callbacks below, SocketConnected and SocketDataReceived
        ''' are the only ones that carry a socket handle back to the client.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/CreateSocket")>  _
        Sub CreateSocket(ByVal appToken As String, ByVal serverType As LorroZo.WCFServices.Services.IAttachService.ServerType, ByVal serverName As LorroZo.WCFServices.Services.IAttachService.ServerNames, ByVal msg As String)
        
        ''' <summary>
        ''' SubscribeClient and TriggerSocketcallback are one-way and take the caller's token.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/SubscribeClient")>  _
        Sub SubscribeClient(ByVal appToken As String)
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/TriggerSocketcallback")>  _
        Sub TriggerSocketcallback(ByVal appToken As String, ByVal msg As String)
        
        ''' <summary>
        ''' GetUsersec and GetTELTANORPathDataQCCUser are request-reply and return a single String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetUsersec", ReplyAction:="http://tempuri.org/IAttachService/GetUsersecResponse")>  _
        Function GetUsersec(ByVal appToken As String, ByVal usersecKey As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetTELTANORPathDataQCCUser", ReplyAction:="http://tempuri.org/IAttachService/GetTELTANORPathDataQCCUserResponse")>  _
        Function GetTELTANORPathDataQCCUser(ByVal appToken As String) As String
        
        ''' <summary>
        ''' Each of the command operations sends a data object from the root AttachmentObjects
        ''' namespace and returns an object of the same type. The Global prefix makes Visual Basic
        ''' resolve AttachmentObjects from the root namespace, not relative to this namespace.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/SendLookupCommand", ReplyAction:="http://tempuri.org/IAttachService/SendLookupCommandResponse")>  _
        Function SendLookupCommand(ByVal holdAttachLookupData As Global.AttachmentObjects.AttachmentLookupData) As Global.AttachmentObjects.AttachmentLookupData
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/RetrieveFileCommand", ReplyAction:="http://tempuri.org/IAttachService/RetrieveFileCommandResponse")>  _
        Function RetrieveFileCommand(ByVal holdAttachRetrieveFileData As Global.AttachmentObjects.AttachmentsRetrieveFileData) As Global.AttachmentObjects.AttachmentsRetrieveFileData
        
        ''' <summary>
        ''' UpdateFileCommand sends and returns the upload data type, not a type named after the
        ''' update itself.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/UpdateFileCommand", ReplyAction:="http://tempuri.org/IAttachService/UpdateFileCommandResponse")>  _
        Function UpdateFileCommand(ByVal holdUploadFileData As Global.AttachmentObjects.AttachmentsUploadFileData) As Global.AttachmentObjects.AttachmentsUploadFileData
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/DeleteFileCommand", ReplyAction:="http://tempuri.org/IAttachService/DeleteFileCommandResponse")>  _
        Function DeleteFileCommand(ByVal holdDeleteFileData As Global.AttachmentObjects.AttachmentsDeleteFileData) As Global.AttachmentObjects.AttachmentsDeleteFileData
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/UpdateURLCommand", ReplyAction:="http://tempuri.org/IAttachService/UpdateURLCommandResponse")>  _
        Function UpdateURLCommand(ByVal holdUpdateURLData As Global.AttachmentObjects.AttachmentsUpdateURLData) As Global.AttachmentObjects.AttachmentsUpdateURLData
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/UpdateDescCommand", ReplyAction:="http://tempuri.org/IAttachService/UpdateDescCommandResponse")>  _
        Function UpdateDescCommand(ByVal holdUpdateDescData As Global.AttachmentObjects.AttachmentsUpdateDescData) As Global.AttachmentObjects.AttachmentsUpdateDescData
        
        ''' <summary>
        ''' CurrentPerpayDistRecordName takes only a district string. CurrentGLDSYSDistRecordName
        ''' also takes a year. Neither takes a token.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/CurrentPerpayDistRecordName", ReplyAction:="http://tempuri.org/IAttachService/CurrentPerpayDistRecordNameResponse")>  _
        Function CurrentPerpayDistRecordName(ByVal Dist As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/CurrentGLDSYSDistRecordName", ReplyAction:="http://tempuri.org/IAttachService/CurrentGLDSYSDistRecordNameResponse")>  _
        Function CurrentGLDSYSDistRecordName(ByVal Dist As String, ByVal Year As String) As String
        
        ''' <summary>
        ''' RestoreMasterfileDataCache and StoreMasterfileDataCache take no arguments and are
        ''' one-way. Calling one and then the other gives no guarantee of order on the server beyond
        ''' what the session provides.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/RestoreMasterfileDataCache")>  _
        Sub RestoreMasterfileDataCache()
        
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/StoreMasterfileDataCache")>  _
        Sub StoreMasterfileDataCache()
        
        ''' <summary>
        ''' DisplayAttachment takes the same identifying parameters as GetAttachment plus an integer
        ''' attachment index, and is one-way.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/DisplayAttachment")>  _
        Sub DisplayAttachment(ByVal appTokenFrom As String, ByVal appID As LorroZo.WCFServices.Services.IAttachService.AttachmentAppID, ByVal docType As LorroZo.WCFServices.Services.IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String, ByVal attachmentIdx As Integer)
        
        ''' <summary>
        ''' GetAttachmentsList and GetAttachmentsCount take the same identifying parameters as
        ''' GetAttachment but are request-reply. They return a lookup data object and an Integer
        ''' respectively.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetAttachmentsList", ReplyAction:="http://tempuri.org/IAttachService/GetAttachmentsListResponse")>  _
        Function GetAttachmentsList(ByVal appTokenFrom As String, ByVal appID As LorroZo.WCFServices.Services.IAttachService.AttachmentAppID, ByVal docType As LorroZo.WCFServices.Services.IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String) As Global.AttachmentObjects.AttachmentLookupData
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetAttachmentsCount", ReplyAction:="http://tempuri.org/IAttachService/GetAttachmentsCountResponse")>  _
        Function GetAttachmentsCount(ByVal appTokenFrom As String, ByVal appID As LorroZo.WCFServices.Services.IAttachService.AttachmentAppID, ByVal docType As LorroZo.WCFServices.Services.IAttachService.AttachmentDocType, ByVal key As String, ByVal dist As String, ByVal FY As String) As Integer
        
        ''' <summary>
        ''' GetCurrentVersion and TestWrapper take no token, so they can be called before any token
        ''' is obtained.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/GetCurrentVersion", ReplyAction:="http://tempuri.org/IAttachService/GetCurrentVersionResponse")>  _
        Function GetCurrentVersion() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IAttachService/TestWrapper", ReplyAction:="http://tempuri.org/IAttachService/TestWrapperResponse")>  _
        Function TestWrapper(ByVal msg As String) As String
    End Interface
    
    ''' <summary>
    ''' The client implements IAttachServiceCallback, and the server invokes it over the session
    ''' opened by the IAttachService proxy. All three callbacks are one-way, so the server does not
    ''' wait for the client to handle them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Interface IAttachServiceCallback
        
        ''' <summary>
        ''' SendMessageToClient delivers a single string and carries no token or handle.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/SendMessageToClient")>  _
        Sub SendMessageToClient(ByVal msg As String)
        
        ''' <summary>
        ''' SocketConnected passes back a token and a socket handle, both as strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/SocketConnected")>  _
        Sub SocketConnected(ByVal appToken As String, ByVal socketHandle As String)
        
        ''' <summary>
        ''' SocketDataReceived passes a handle and a packet as strings. The client must match the
        ''' handle against the ones received through SocketConnected to know which socket the data
        ''' belongs to.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(IsOneWay:=true, Action:="http://tempuri.org/IAttachService/SocketDataReceived")>  _
        Sub SocketDataReceived(ByVal handle As String, ByVal packet As String)
    End Interface
    
End Namespace
