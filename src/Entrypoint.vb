Imports System.Threading
Imports LorroZo.TELTANORNetBase
Imports LorroZo.WCFServices


''' <summary>
''' Starts the attachment viewer. Main installs two crash handlers, initializes state through
''' ServiceProxy, and parses the first command-line argument into shared fields. It then either
''' opens one attachment directly and returns without a message loop, or shows frmViewFiles while a
''' background monitor closes the application once the control-center process disappears. Direct
''' display looks up the attachment list through ServiceProxy and picks one row by index. That row
''' is either opened as a web link or downloaded into the user's temp folder and opened with the PDF
''' reader or the shell. ProcessCommandArgs must run before DisplayAttachment and the label update,
''' because both read the fields it sets.
''' </summary>
Public Class Entrypoint

    Public Sub New()

    End Sub
#Region "Exit codes"
    Public Const EXIT_NORMAL As Integer = 0
    Public Const EXIT_ABORTIVE As Integer = -1
    ''' <summary>
    ''' Both exception handlers end the process with this code.
    ''' </summary>
    Public Const EXIT_ABNORMAL As Integer = -2
#End Region
#Region "Constants"
    Private Const STR_Entrypoint As String = "Entrypoint"
    ''' <summary>
    ''' Process.GetProcessesByName matches on the name without the ".exe" extension.
    ''' </summary>
    Private Const CONTROLCENTER_EXENAME As String = "qsscontrolcenter"
    ''' <summary>
    ''' The monitor polls every 2000 ms, so a stopped control center is noticed within about two
    ''' seconds.
    ''' </summary>
    Private Const CONTROLCENTER_CHECK_INTERVAL As Integer = 2000
#End Region

#Region "Exception Handlers"
    ''' <summary>
    ''' Logs the exception before any dialog, so a record exists whatever the user answers. It then
    ''' offers to email the report, show its details and close. Because this event fires only for
    ''' exceptions nothing else caught, answering No to closing does not stop the runtime's own
    ''' termination afterward.
    ''' </summary>
    Private Sub TELTANORUnhandledExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Try

            ' DirectCast throws if the thrown object is not an Exception. That throw lands in the
            ' Catch below and exits with EXIT_ABNORMAL.
            Dim ex As Exception = DirectCast(e.ExceptionObject, Exception)
            Dim exMessage As String = TELTANORExceptionManager.GetExceptionDetail(ex)
            Dim smessage As String = "An exception has occurred in the program. " & vbNewLine _
                & vbNewLine & "Would you like to let TELTANOR know about this?" & vbNewLine & vbNewLine

            TELTANORExceptionManager.LogException(ex, False)

            ' The MsgBoxStyle values are separate flags, so adding them combines the icon and the
            ' Yes/No buttons.
            If MsgBox(smessage, MsgBoxStyle.Critical + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                TELTANORExceptionManager.EmailException(ex)
                If MsgBox("Would you like to see the exception information?", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MsgBox("Exception Information:" & vbNewLine & vbNewLine & exMessage & vbNewLine, MsgBoxStyle.Information)
                End If
            End If

            If MsgBox("Would you like to close the program? (Recommended)", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Environment.Exit(EXIT_ABNORMAL)
            End If
        Catch except As Exception
            ' Any failure inside the handler, in logging, emailing or dialogs, ends the process
            ' instead of raising a second unhandled exception.
            Environment.Exit(EXIT_ABNORMAL)
        End Try
    End Sub

    ''' <summary>
    ''' Handles exceptions on the Windows Forms UI thread. Unlike the AppDomain handler, answering
    ''' No to closing lets the message loop keep running.
    ''' </summary>
    Private Sub TELTANORThreadExceptionHandler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Try
            Dim ex As Exception = e.Exception
            Dim exMessage As String = TELTANORExceptionManager.GetExceptionDetail(ex)
            Dim smessage As String = "An exception has occurred in the program. " & vbNewLine _
                & vbNewLine & "Would you like to let TELTANOR know about this?" & vbNewLine & vbNewLine

            TELTANORExceptionManager.LogException(ex, False)

            If MsgBox(smessage, MsgBoxStyle.Critical + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                TELTANORExceptionManager.EmailException(ex)
                If MsgBox("Would you like to see the exception information?", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MsgBox("Exception Information:" & vbNewLine & vbNewLine & exMessage & vbNewLine, MsgBoxStyle.Information)
                End If
            End If

            If MsgBox("Would you like to close the program? (Recommended)", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Environment.Exit(EXIT_ABNORMAL)
            End If
        Catch except As Exception
            Environment.Exit(EXIT_ABNORMAL)
        End Try

    End Sub
#End Region

    <STAThread>
    Public Shared Sub Main(ByVal cmdArgs() As String)
        ' An instance is needed only because both handlers are instance methods.
        Dim handlers As New Entrypoint()
        AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf handlers.TELTANORUnhandledExceptionHandler
        AddHandler Application.ThreadException, AddressOf handlers.TELTANORThreadExceptionHandler

        ' TELTANOR Initialization
        ServiceProxy.PushGlobalInfoToNetBase()
        ' The returned path is discarded here; DisplaySelectedFile fetches it again into the
        ' shared field.
        ServiceProxy.GetTELTANORPathDataQCCUser()
        ServiceProxy.GetUsersec("ATTCHRQ")
        ' The form is created before arguments are parsed, but it is never shown in direct-display
        ' mode.
        Dim form As New frmViewFiles()
        ProcessCommandArgs(cmdArgs)
        ' A non-negative index from the seventh argument field selects direct mode. Main returns
        ' without Application.Run, so the process ends once the display call returns.
        If modGlobal.CurrentAttachmentIndex >= 0 Then
            DisplayAttachment()
            Exit Sub
        End If
        Try
            With form
                Dim lblUpdate As ParameterlessCallback =
                 Sub()
                     Dim newApp = modGlobal.GetCurrentDocType()
                     If String.IsNullOrWhiteSpace(newApp) Then newApp = "All"
                     ' For example, CallingAppName "APP " with an empty document type gives
                     ' "APP/All". The empty Catch below means a failure here leaves the label as
                     ' designed.
                     .lblAppName.Text = Trim(modGlobal.CallingAppName) & "/" & newApp
                 End Sub
                lblUpdate.Invoke()
            End With
        Catch ex As Exception

        End Try
        ' InitControlcenterMonitor returns at its first Await, so Application.Run starts at once.
        ' Because the form already exists, the code after that Await is posted back to this
        ' thread's message loop.
        InitControlcenterMonitor()
        Application.Run(form)
    End Sub

    Private Shared Function IsControlCenterRunning() As Boolean
        On Error Resume Next
        ' If the lookup throws, the function keeps its default False. The monitor then stops and
        ' the application exits.
        IsControlCenterRunning = Process.GetProcessesByName(CONTROLCENTER_EXENAME).Any()
    End Function
    Private Shared Sub LogAndExit()
        On Error Resume Next
        ' DateTime.Now is converted to text with the current culture's format.
        Dim logMessage As String = "Controlcenter stopped. Attachment Manager being terminated: " & DateTime.Now
        modGlobal.AddToLog(logMessage)
        ' Closes all forms, which ends Application.Run in Main.
        Application.Exit()
    End Sub

    Private Shared Sub ProcessCommandArgs(ByVal cmdArgs() As String)
        On Error Resume Next
        If cmdArgs Is Nothing Then Exit Sub
        If cmdArgs.Length <= 0 Then Exit Sub

        ' The first argument is dot-separated as appId.docType.key.district.year.callingApp with
        ' an optional index. For example, "A.B.123.D.24.APP.2" gives index 2. No field may contain
        ' a dot, or later fields shift.
        Dim stringParsed() As String = Split(cmdArgs(0), ".")

        ' Under On Error Resume Next, each out-of-range index is skipped. With only four fields,
        ' year and calling app keep their previous values, and only cmdArgs(0) is ever read.
        CurrentAppId = stringParsed(0)
        CurrentDocType = stringParsed(1)
        CurrentKey = stringParsed(2)
        CurrentDistrict = stringParsed(3)
        CurrentYear = stringParsed(4)
        CallingAppName = stringParsed(5)
        If stringParsed.Length > 6 Then
            ' The string is converted to Integer implicitly; a non-numeric value raises an error
            ' that is skipped, leaving the index unchanged.
            CurrentAttachmentIndex = stringParsed(6)
        End If

    End Sub

    Private Shared Sub DisplayAttachment()
        Try
            If (CurrentAttachmentIndex < 0) Then Exit Sub
            Dim attachmentData = New AttachmentObjects.AttachmentLookupData()
            attachmentData.HasFiles = False
            Try
                ' A blank key or "000000" skips the lookup, so nothing is shown and the program
                ' ends.
                If CurrentKey.Trim <> "" AndAlso CurrentKey <> "000000" Then
                    attachmentData.District = CurrentDistrict
                    attachmentData.Year = getFullYear(CurrentYear)
                    attachmentData.AppID = GetCurrentAppID()
                    attachmentData.DocumentType = GetCurrentDocType()
                    attachmentData.Key = CurrentKey
                    attachmentData.DBErrorMessage = ""
                    ' The service returns a new object that replaces the request, so HasFiles and
                    ' the error fields come from the service. No files and no error shows nothing.
                    attachmentData = ServiceProxy.SendLookupCommand(attachmentData)
                    If attachmentData.HasFiles Then
                        DisplaySelectedFile(attachmentData, CurrentAttachmentIndex)
                    ElseIf attachmentData.HadDBError Then
                        MessageBox.Show(attachmentData.DBErrorMessage, "Attachment error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Attachment error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch except As Exception

        End Try
    End Sub


    Private Shared Sub DisplaySelectedFile(ByVal attachmentData As AttachmentObjects.AttachmentLookupData, ByVal attachmentIndex As Integer)
        Dim DocID As String
        Dim FileType As String
        Dim FilePath As String
        Dim DgvSelRow As DataRow
        Dim vFileData As AttachmentObjects.AttachmentsRetrieveFileData

        Dim vReturn As Boolean
        ' Refreshes the shared base path used for the temp folder below.
        TELTANORPathDataQCCUser = ServiceProxy.GetTELTANORPathDataQCCUser()
        ' The index must be below the row count. With 3 rows, index 3 does nothing.
        If (Not attachmentData Is Nothing) AndAlso attachmentData.HasFiles AndAlso attachmentData.Attachment_DataSet.Tables(0).Rows.Count > attachmentIndex Then

            DgvSelRow = attachmentData.Attachment_DataSet.Tables(0).Rows(attachmentIndex)

            Try
                ' For URL rows the retrieved content is the link text. If reading gFileType
                ' throws, the empty Catch lets the row fall through to the download path.
                If CStr(DgvSelRow.Item("gFileType")).Trim = "URL" Then
                    vFileData = New AttachmentObjects.AttachmentsRetrieveFileData()
                    With vFileData
                        .District = DgvSelRow.Item("gDistrict")
                        .DocID = DgvSelRow.Item("gDocID")
                    End With
                    If RetrieveFile(vFileData) Then
                        Try
                            Dim url = vFileData.FileAsString
                            url = url.Trim()
                            Dim linkUri As Uri = Nothing
                            ' Only absolute http or https addresses are launched; relative text or
                            ' other schemes such as file: get a message.
                            If Uri.TryCreate(url, UriKind.Absolute, linkUri) AndAlso
                               (linkUri.Scheme = Uri.UriSchemeHttp OrElse linkUri.Scheme = Uri.UriSchemeHttps) Then
                                ShellExecuteA(IntPtr.Zero, "open", linkUri.AbsoluteUri, "", "", SW_SHOWNORMAL)
                            Else
                                MsgBox("The link is not a valid web address: " & url, , "Attachments")
                            End If
                        Catch vMessage As Exception
                            MsgBox(vMessage.Message, , "Attachments")
                        End Try

                    End If
                    ' URL rows stop here whether or not retrieval succeeded, so they never reach
                    ' the download path.
                    Exit Sub
                End If
            Catch except As Exception

            End Try

            Try
                DocID = DgvSelRow.Item("gDocID")
                FileType = DgvSelRow.Item("gFileType")
                ' For example, DocID 123 and type pdf give <path>\temp\123.pdf.
                FilePath = TELTANORPathDataQCCUser & "\temp\" & DocID & "." & FileType

                If IO.File.Exists(FilePath) Then
                    ' No opens the copy already on disk and stops; Yes deletes it and downloads
                    ' again. Errors here are ignored and the download proceeds.
                    If MsgBox("Overwrite aleady existing file? (" & FilePath & ")", MsgBoxStyle.YesNo, "Download File") = MsgBoxResult.No Then
                        If FileType.ToUpper.Trim = "PDF" Then
                            pdfReader.FormTop = 1 'Setup the PDF File show form
                            pdfReader.FormLeft = 1
                            pdfReader.FormWidth = 500
                            pdfReader.FormHeight = 600
                            pdfReader.MaximizeWindow = True
                            pdfReader.ShowPDFFile(DocID & "." & FileType, TELTANORPathDataQCCUser & "\temp\", __UseQSSPDFReader)
                        Else
                            ShellExecuteA(IntPtr.Zero, "open", FilePath, "", "", SW_SHOWNORMAL)
                        End If
                        Exit Sub
                    Else    ' Overwrite existing file
                        IO.File.Delete(FilePath)
                    End If
                End If
            Catch except As Exception

            End Try

            vFileData = New AttachmentObjects.AttachmentsRetrieveFileData()
            With vFileData
                .District = DgvSelRow.Item("gDistrict")
                .DocID = DgvSelRow.Item("gDocID")
            End With
            If RetrieveFile(vFileData) Then
                Dim filePathBase As String = (TELTANORPathDataQCCUser & "\temp\" & vFileData.GetFileName)
                Try
                    Dim mStreamWriter As IO.StreamWriter
                    ' The writer appends to an existing file and writes the content as text in the
                    ' system default encoding. The delete above keeps old content out when the
                    ' names match.
                    mStreamWriter = New IO.StreamWriter(filePathBase, True, System.Text.Encoding.Default)
                    mStreamWriter.Write(vFileData.FileAsString)
                    mStreamWriter.Close()
                    vReturn = True
                Catch except As Exception
                    vReturn = False
                    MsgBox(except.Message, , "Attachments")
                End Try
                Try
                    If vReturn Then
                        ' ToUpper makes "pdf" and "PDF" both use the PDF reader.
                        If CStr(DgvSelRow.Item("gFileType")).ToUpper.Trim = "PDF" Then
                            pdfReader.FormTop = 1 'Setup the PDF File show form
                            pdfReader.FormLeft = 1
                            pdfReader.FormWidth = 500
                            pdfReader.FormHeight = 600
                            pdfReader.MaximizeWindow = True
                            pdfReader.ShowPDFFile(vFileData.GetFileName, TELTANORPathDataQCCUser & "\temp\", __UseQSSPDFReader)
                        Else
                            ShellExecuteA(IntPtr.Zero, "open", filePathBase, "", "", SW_SHOWNORMAL)
                        End If
                    End If
                Catch except As Exception

                End Try
            End If
        End If
    End Sub


    '********************************************************************************************
    ' RetrieveFile - Function to call a WCF Service to retrieve the selected file.
    '********************************************************************************************
    Private Shared Function RetrieveFile(ByRef retrieveData As AttachmentObjects.AttachmentsRetrieveFileData) As Boolean

        ' ByRef is needed because the service's returned object replaces the caller's variable,
        ' and callers then read FileAsString from it. The result is True exactly when HadDBError
        ' is false.
        retrieveData.DBErrorMessage = ""
        retrieveData = ServiceProxy.RetrieveFileCommand(retrieveData)
        If retrieveData.HadDBError Then
            MessageBox.Show(retrieveData.DBErrorMessage, "Attachment error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Return Not retrieveData.HadDBError
    End Function

    ''' <summary>
    ''' As an Async Sub, its exceptions cannot be caught by Main. LogAndExit runs only after the
    ''' polling loop ends.
    ''' </summary>
    Private Shared Async Sub InitControlcenterMonitor()
        Await InitControlcenterMonitorAsync(CONTROLCENTER_CHECK_INTERVAL)
        LogAndExit()
    End Sub

    Private Shared Async Function InitControlcenterMonitorAsync(ByVal checkIntervalInMs As Integer) As Task
        ' Task.Run keeps polling off the UI thread. Each pass checks for the process, then waits
        ' the interval. If the control center is not running at startup, the loop ends on its
        ' first check and the application exits almost immediately.
        Await Task.Run(Async Function()
                           Do While IsControlCenterRunning()
                               Await Task.Delay(checkIntervalInMs)
                           Loop
                       End Function)
    End Function

End Class
