' Shows the attachments for one document key in a grid and lets the user open, upload,
' re-describe, replace, delete and undelete them through ServiceProxy. RefreshData drives the data
' path. GetAttachmentData sends a lookup built from the Current* values, BindDataToGrid binds the
' returned DataSet to grdMain, RefreshCallingScreen raises RecordsChanged, and EnableDisableFields
' sets the buttons. Opening a row sends a retrieve request, then either launches the returned web
' address or writes the content under the user temp folder and opens it. The three _hold fields
' are replaced by each service response, and grid column indexes follow FormatMainGrid's order.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.ConstantsAndStructures.TELTANOREnumerations
Imports LorroZo.WCFServices.Services.ZalnoLor

''' <summary>
''' The form is set up in two stages. The constructor creates the unbound grid columns, and the Load
''' handler creates the status strip manager and performs the first lookup. Members that touch
''' _SSManager or the bound data only do useful work after Load has run. Before then, the Mode
''' setter catches the exception and EnableDisableFields finds an empty grid.
''' </summary>
Public Class frmViewFiles

#Region "Data Members"
    ''' <summary>
    ''' Created in frmViewFiles_Load, not in the constructor, so it is Nothing until the form loads;
    ''' the Mode setter wraps its use in a Try so that assigning Mode before the form loads does not
    ''' raise.
    ''' </summary>
    Private _SSManager As TELTANORNetBase.TELTANORStatusStripManager                          'this handles the autmatic status strip information
    ''' <summary>
    ''' No statement in this class assigns this field, so it holds False whenever the Mode setter
    ''' reads it, and the setter goes on to call EnableDisableFields each time Mode is set.
    ''' </summary>
    Private _InitialLoad As Boolean = False                                           'this variable is used to determine when the form is first loaded
    ''' <summary>
    ''' Read back through the Mode property and handed to SetUpStatusStrips, both in Load and each
    ''' time Mode is assigned, so the status strip reflects the latest mode.
    ''' </summary>
    Private _Mode As ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE          'This variable determines whether the form is in view, add, change or delete mode

    ''' <summary>
    ''' Holds the lookup request and, after CheckForAttachments, the response object returned by
    ''' ServiceProxy.SendLookupCommand. The field is reassigned rather than updated, so a reference
    ''' a caller took earlier from AttachmentData keeps pointing at the older object after a
    ''' refresh. Its Attachment_DataSet is what BindDataToGrid hands to the binding source.
    ''' </summary>
    Private _holdLookupData As AttachmentObjects.AttachmentLookupData = New AttachmentObjects.AttachmentLookupData
    ''' <summary>
    ''' Rebuilt for every display request with only District and DocID filled in, then replaced by
    ''' the response from RetrieveFileCommand, whose FileAsString and GetFileName supply the address
    ''' or the file content.
    ''' </summary>
    Private _holdRetrieveFileData As AttachmentObjects.AttachmentsRetrieveFileData = New AttachmentObjects.AttachmentsRetrieveFileData
    ''' <summary>
    ''' Rebuilt for every delete or undelete with DocID and either PermanentlyDelete or UnDelete,
    ''' then replaced by the response from DeleteFileCommand, whose DBErrorMessage feeds the failure
    ''' message box.
    ''' </summary>
    Private _holdDeleteFileData As AttachmentObjects.AttachmentsDeleteFileData = New AttachmentObjects.AttachmentsDeleteFileData
    ''' <summary>
    ''' Reset to False at the start of every GetAttachmentData call and set True only when a
    ''' non-blank key was looked up and the response reported files; exposed read-only through
    ''' HasFiles.
    ''' </summary>
    Private _HasFiles As Boolean = False

#End Region

#Region "Events"
    ''' <summary>
    ''' Raised by RefreshCallingScreen after every refresh, delete and undelete. HasPO is True when
    ''' any grid row's trimmed column 0 is "PO" or "*PO", and HasRQ when any is "REQ" or "*REQ".
    ''' With an empty grid both are False.
    ''' </summary>
    Public Event RecordsChanged(ByVal HasPO As Boolean, ByVal HasRQ As Boolean)
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Runs before the form has data. It only sets the icon, the menu and toolbar images, and the
    ''' grid columns; binding and the first lookup wait for frmViewFiles_Load.
    ''' </summary>
    Public Sub New()
        ' Call the WinForms initialization method.
        Me.InitializeComponent()
        ' With Resume Next in force, an exception in any of the calls below abandons the rest of
        ' that called method, even one raised partway through FormatMainGrid or SetupIcons.
        ' Execution then carries on with the next statement here, so the form can be created with
        ' only some of its icons or columns set up.
        On Error Resume Next
        ' Loaded by name from TELTANORGlobal; if the lookup throws, Resume Next skips the
        ' assignment and the form keeps its default icon.
        Me.Icon = LorroZo.TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoFOLDER24")
        SetupIcons()
        ' Must run before any binding. It turns off AutoGenerateColumns and maps each added column
        ' to a DataPropertyName, so the later binding fills these 13 columns instead of generating
        ' its own.
        FormatMainGrid()

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns whichever lookup object is current at the time of the call. RefreshData and
    ''' GetAttachmentData swap in new instances, so a caller should read this again after a refresh
    ''' rather than keep the old reference.
    ''' </summary>
    Public ReadOnly Property AttachmentData() As AttachmentObjects.AttachmentLookupData
        Get
            Return _holdLookupData
        End Get
    End Property

    ''' <summary>
    ''' Setting Mode refreshes the status strip with the new value and, while _InitialLoad is False,
    ''' recomputes every button state through EnableDisableFields.
    ''' </summary>
    Public Property Mode() As DATA_FORM_MODE
        Get
            Return _Mode
        End Get
        Set(ByVal value As DATA_FORM_MODE)
            _Mode = value
            ' Before Load, _SSManager is Nothing and this call throws; the exception is caught and
            ' ignored so that Mode can be assigned before the form loads.
            Try
                ' The argument list matches the one in frmViewFiles_Load, so the strip layout
                ' stays the same and only the mode argument changes between calls.
                _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.NODISPLAY, Mode)
            Catch ex As Exception
                'don't really do anything here
            End Try
            ' Kept in its own Try so that a status strip failure above does not stop the buttons
            ' from being recomputed.
            Try
                If _InitialLoad = False Then
                    EnableDisableFields()
                End If
            Catch ex As Exception
                'don't really do anything here
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Reflects only the most recent GetAttachmentData call; before the form loads it is False.
    ''' </summary>
    Public ReadOnly Property HasFiles() As Boolean
        Get
            Return _HasFiles
        End Get
    End Property

#End Region

#Region "Form Events"
    ''' <summary>
    ''' Forces activation once the form first becomes visible; Resume Next keeps an activation
    ''' failure from surfacing.
    ''' </summary>
    Private Sub frmViewFiles_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        On Error Resume Next
        Me.Activate()
    End Sub

    Private Sub frmViewFiles_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated


    End Sub

    ''' <summary>
    ''' Resume Next lets UpdateSettings run even if DisconnectService throws. Neither failure stops
    ''' the form from closing, because the close is never cancelled here.
    ''' </summary>
    Private Sub frmViewFiles_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ServiceProxy.DisconnectService()
        QSSXDSProxy.UpdateSettings()
    End Sub

    ''' <summary>
    ''' Steps run in a set order. The caption is built from the Current* values, the status strip is
    ''' set up, and the temp save location is fixed, all before RefreshData performs the lookup and
    ''' writes status messages through DisplaySelectedFile's and CheckForAttachments' DisplayStatus
    ''' calls.
    ''' </summary>
    Private Sub frmViewFiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Called before any lookup, so the caption uses the Current* values as they stand on
        ' entry. GetAttachmentData later rewrites CurrentYear through getFullYear, and the caption
        ' is not rebuilt afterwards.
        Call GetFormCaption(CurrentAppID, Me, CurrentDistrict, CurrentYear)

        'Set up the status strip manager
        _SSManager = New TELTANORStatusStripManager(Me)
        ' Same call as in the Mode setter; this is the first point where it can succeed, because
        ' _SSManager was Nothing until the line above.
        _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.NODISPLAY, Mode)

        ' The path is read once here. DisplaySelectedFile refreshes TELTANORPathDataQCCUser from
        ' the service before each download, but it does not reassign FileSaveLocation.
        grdMain.FileSaveLocation = TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\"

        'bind the data to the grid
        BindDataToGrid()

        ' Performs the lookup and binds again, replacing the empty object bound just above with
        ' the service response. It then raises RecordsChanged and sets the button states.
        RefreshData()
    End Sub
#End Region

#Region "Menu/Control Events"
    ''' <summary>
    ''' The wait cursor doubles as a busy flag: a second click while the dialog is being prepared
    ''' finds WaitCursor and returns at once. The cursor is reset in Finally whatever the outcome.
    ''' </summary>
    Private Sub tsbChangeDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbChangeDesc.Click, mnuChangeDesc.Click

        If Me.Cursor = Cursors.WaitCursor Then
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim docType, desc As String
            Dim frm As frmUploadChgDesc

            ' Both values come from the current row, where column 1 is bound to gDocID and column
            ' 4 to gDescription in FormatMainGrid. They are passed as the first two constructor
            ' arguments. If GetCellValue returns Nothing, ToString throws and the outer Catch
            ' drops the action without a message.
            docType = grdMain.GetCellValue(1, grdMain.GetCurrentRow()).ToString
            desc = grdMain.GetCellValue(4, grdMain.GetCurrentRow()).ToString
            frm = New frmUploadChgDesc(docType, desc, CurrentDistrict, CurrentYear, CurrentAppID)
            ' Only the description cell is patched, through DescriptionChanged. The grid shows the
            ' new text without a new lookup, and the other columns are not reloaded.
            AddHandler frm.DescriptionChanged, AddressOf Me.DescriptionChanged
            Try
                ' Shown modally with this form as owner, so the grid's current row cannot change
                ' before DescriptionChanged writes back to it. Exceptions from the dialog are
                ' swallowed here, and the cursor is still restored by the outer Finally.
                frm.ShowDialog(Me)
            Catch ex As Exception
                'do nothing
            End Try
        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Reads column 1 (gDocID) as the doc ID, column 0 (gDocType) as the type and column 4 as the
    ''' description, all from the current row. The reads are not wrapped in a Try, so a failure
    ''' there leaves the handler before any dialog opens.
    ''' </summary>
    Private Sub mnuChangeURL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuChangeURL.Click, tsbChangeURL.Click

        Dim docID, docType, desc As String

        docID = grdMain.GetCellValue(1, grdMain.GetCurrentRow()).ToString
        docType = grdMain.GetCellValue(0, grdMain.GetCurrentRow()).ToString
        desc = grdMain.GetCellValue(4, grdMain.GetCurrentRow()).ToString

        Dim frm As frmUploadFileChange
        frm = New frmUploadFileChange(CurrentDistrict, docID, docType, desc, CurrentYear, CurrentAppID)
        ' The replacement dialog reports through AttachmentAdded, which reloads the whole list
        ' rather than patching the one row.
        AddHandler frm.AttachmentAdded, AddressOf Me.AttachmentAdded
        Try
            frm.ShowDialog(Me)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
    ''' <summary>
    ''' The form is disabled for the length of the lookup, so a second click cannot start another
    ''' refresh or act on rows that are about to be rebound. Finally re-enables it even if
    ''' RefreshData throws.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click, tsbRefresh.Click
        Try
            Me.Enabled = False
            RefreshData()
        Catch ex As Exception
            'do nothing
        Finally
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the upload dialog for the same district, year, app, doc type and key the grid is
    ''' showing. It differs from mnuURL_Click only in the last constructor argument, which is False
    ''' here. A completed upload raises AttachmentAdded, which reloads the grid.
    ''' </summary>
    Private Sub tsmImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbImport.Click, mnuImport.Click

        Dim frm As frmUploadFile
        frm = New frmUploadFile(CurrentDistrict, CurrentYear, CurrentAppID, CurrentDocType, CurrentKey, False)
        AddHandler frm.AttachmentAdded, AddressOf Me.AttachmentAdded
        Try
            frm.ShowDialog(Me)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same dialog as tsmImport_Click but with True as the last argument; the new record reaches
    ''' the grid through the AttachmentAdded refresh.
    ''' </summary>
    Private Sub mnuURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuURL.Click, tsbURL.Click

        Dim frm As frmUploadFile
        frm = New frmUploadFile(CurrentDistrict, CurrentYear, CurrentAppID, CurrentDocType, CurrentKey, True)
        AddHandler frm.AttachmentAdded, AddressOf Me.AttachmentAdded
        Try
            frm.ShowDialog(Me)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDelete.Click, mnuDelete.Click
        ' The form stays disabled while the delete and the refresh that follows it run, and is
        ' enabled again whatever they throw.
        Me.Enabled = False
        Try
            ' DeleteSelectedFile reloads the grid and raises RecordsChanged itself, so nothing
            ' more is needed here.
            DeleteSelectedFile()
        Finally
            Me.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' The form is disabled first and the whole body sits in one Try, so every exit goes through
    ''' Finally, including the early Exit Sub for users who are not super users. In each case the
    ''' grid is reloaded, RecordsChanged is raised and the form is enabled again.
    ''' </summary>
    Private Sub mnuUnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUnDelete.Click, tsbUnDelete.Click
        Try
            Me.Enabled = False
            ' This is the same super user test that EnableDisableFields uses to show the undelete
            ' entries. Failing it ends the action without any message.
            If UserSecurityManager.USERSEC_ATCHSU.SuperUser = False Then
                Exit Sub
            End If

            Dim s As String
            Dim docDeleted As Boolean = False

            Try
                s = ""
                Try
                    ' Column 12 is the Deleted column, bound to gDeleted. Only the exact text "Y"
                    ' marks a row as deleted. "y", a padded " Y" or an empty cell all leave
                    ' docDeleted False, and then no request is sent.
                    s = grdMain.GetCellValue(12, grdMain.GetCurrentRow).ToString
                Catch ex As Exception
                    'do nothing, this simply means there is no type value there, .. continue without assigning
                End Try

                If s = "Y" Then
                    docDeleted = True
                End If
            Catch ex As Exception
                'do nothing, this simply means there is no type value there, .. continue without assigning
            End Try


            If docDeleted = True Then

                ' A fresh request object carries only the doc ID from column 1 and UnDelete =
                ' True; PermanentlyDelete is not assigned here.
                _holdDeleteFileData = New AttachmentObjects.AttachmentsDeleteFileData
                With _holdDeleteFileData
                    .DocID = grdMain.GetCellValue(1, grdMain.GetCurrentRow()).ToString
                    .UnDelete = True
                End With

                ' DeleteFile returns False when the service reports a database error. The message
                ' box then shows the response's DBErrorMessage, because DeleteFile leaves the
                ' status line empty before returning.
                If DeleteFile() = False Then
                    MsgBox(_holdDeleteFileData.DBErrorMessage, , "View Attachments")
                End If
            End If

        Catch ex As Exception
            'do nothing
        Finally
            ' Runs on success, on failure and on the non-super-user exit alike, so the grid is
            ' reloaded and RecordsChanged is raised after every attempt.
            RefreshData()
            RefreshCallingScreen()
            Me.Enabled = True
        End Try
    End Sub

    Private Sub tsbPrintGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrintGrid.Click, mnuPrintGrid.Click
        ' The grid handles the output itself; nothing is reloaded first, so the output reflects
        ' the rows as last bound.
        grdMain.OutputGrid()
    End Sub
    Private Sub tsbPrintForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrintForm.Click, mnuPrint.Click
        TELTANORFormPrinter.PrintForm(Me, True, True)
    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which disconnects the service and saves settings.
    ''' </summary>
    Private Sub tsmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClose.Click, mnuClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same busy-cursor guard as the description handler. The default -1 argument makes
    ''' DisplaySelectedFile use the grid's current row. Exceptions from the download are swallowed,
    ''' and the cursor is restored in Finally.
    ''' </summary>
    Private Sub mnuDisplayFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisplayFile.Click, tsbDisplayFile.Click
        If Me.Cursor = Cursors.WaitCursor Then
            Exit Sub
        End If

        Try

            Me.Cursor = Cursors.WaitCursor

            DisplaySelectedFile()

        Catch ex As Exception
            'do nothing
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Header double-clicks arrive with RowIndex -1 and are ignored; the Exit Sub inside Try still
    ''' passes through Finally, so the cursor returns to default. The file opened is the grid's
    ''' current row, not e.RowIndex.
    ''' </summary>
    Private Sub grdMain_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMain.CellDoubleClick
        If Me.Cursor = Cursors.WaitCursor Then
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor

            If e.RowIndex < 0 Then
                Exit Sub
            End If
            DisplaySelectedFile()

        Catch ex As Exception
            'do nothing
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Button states that depend on the current row are computed only inside EnableDisableFields,
    ''' and this handler does not call it. Those states reflect the row that was current at the last
    ''' refresh or Mode change.
    ''' </summary>
    Private Sub grdMain_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdMain.CurrentCellChanged

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Attaches the current lookup DataSet to the grid through the binding source. The response
    ''' DataSet must contain a table named "Table1" for the DataMember to resolve.
    ''' </summary>
    Public Sub BindDataToGrid()

        ' Called again after every lookup, because _holdLookupData is replaced by a new object
        ' each time; without this the binding source would still point at the old DataSet.
        _AttachmentsBindingSource.DataSource = _holdLookupData.Attachment_DataSet
        _AttachmentsBindingSource.DataMember = "Table1"
        grdMain.DataSource = _AttachmentsBindingSource
        ' Overrides the ReadOnly = False that FormatMainGrid set, so cells cannot be edited after
        ' binding. Description changes go through frmUploadChgDesc instead.
        grdMain.ReadOnly = True

    End Sub
    ''' <summary>
    ''' Opens one attachment from the grid. A URL row retrieves its stored address and launches it.
    ''' Any other row is downloaded into the temp folder under TELTANORPathDataQCCUser, then opened
    ''' with pdfReader for PDF or through the shell for other types. An existing downloaded copy can
    ''' be reused without contacting the service.
    ''' </summary>
    Public Sub DisplaySelectedFile(Optional ByVal rowIdx As Integer = -1)

        Dim ret As MsgBoxResult
        Dim fileExt, newFile, fileIDString As String
        Dim retVal As Boolean

        ' Refreshed from the service on every call, so each path built below uses the folder the
        ' service currently reports rather than the value read when the form loaded.
        TELTANORGlobal.TELTANORPathDataQCCUser = ServiceProxy.GetTELTANORPathDataQCCUser

        ' -1 is the "no row given" default; a caller passing an explicit index bypasses the
        ' current row.
        If rowIdx = -1 Then rowIdx = grdMain.GetCurrentRow()

        ' A negative index, for example when GetCurrentRow itself returns -1, ends the method
        ' without any message.
        If rowIdx >= 0 Then

            Try
                ' Column 5 is the FileType column, and the comparison is case-sensitive after
                ' trimming: "URL" matches, but "url" goes down the file path. If reading the cell
                ' throws, the Catch below lets the method fall through to the download path.
                If grdMain.GetCellValue(5, rowIdx).ToString.Trim = "URL" Then
                    ' District comes from column 11 and the doc ID from column 1 of the row being
                    ' displayed, not from the Current* values, so each row is retrieved from its
                    ' own district.
                    _holdRetrieveFileData = New AttachmentObjects.AttachmentsRetrieveFileData
                    With _holdRetrieveFileData
                        .District = grdMain.GetCellValue(11, rowIdx).ToString
                        .DocID = grdMain.GetCellValue(1, rowIdx).ToString
                    End With
                    ' On failure, RetrieveFile leaves the service's error in the status line, and
                    ' this branch shows no message box of its own.
                    If RetrieveFile(False) Then
                        Try
                            ' For URL rows, FileAsString carries the stored address rather than
                            ' file content. It is trimmed before the check so that surrounding
                            ' spaces do not make a valid address fail.
                            Dim address As String = _holdRetrieveFileData.FileAsString.Trim
                            ' Only absolute http and https addresses are passed to ShellExecuteA.
                            ' Any other text is shown in a message and nothing is launched.
                            If IsWebAddress(address) Then
                                ShellExecuteA(Me.Handle, "open", address, "", "", SW_SHOWNORMAL)
                            Else
                                MsgBox("The attachment reference is not a web address (" + address + ")", , "Attachments")
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message, , "Attachments")
                        End Try
                    End If
                    ' Return skips the download code below, whether or not the retrieve or the
                    ' launch succeeded.
                    Return
                End If
            Catch ex As Exception
                'do nothing, this simply means there is no type value there, so send an empty string
            End Try

            Try

                ' Builds the name of a possible earlier download. For doc ID "1234" and file type
                ' "PDF", the path is the user folder plus "\temp\1234.PDF".
                fileIDString = grdMain.GetCellValue(1, rowIdx).ToString
                fileExt = grdMain.GetCellValue(5, rowIdx).ToString
                newFile = TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\" & fileIDString & "." & fileExt


                ' If that file exists, the user chooses. No opens the existing copy and ends
                ' without contacting the service; Yes deletes it and continues to a fresh
                ' download.
                If System.IO.File.Exists(newFile) Then
                    ret = MsgBox("Overwrite aleady existing file? (" + newFile + ")", MsgBoxStyle.YesNo, "Download File")
                    If ret = MsgBoxResult.No Then
                        ' Only this check upper-cases and trims, so "pdf" and "PDF " both use
                        ' pdfReader. Every other type is handed to the shell, which opens it with
                        ' the associated program.
                        If fileExt.ToUpper.Trim = "PDF" Then
                            ' Same window settings as the post-download branch: a 500 by 600
                            ' window placed at 1,1 that is then maximized.
                            pdfReader.FormTop = 1
                            pdfReader.FormLeft = 1
                            pdfReader.FormWidth = 500
                            pdfReader.FormHeight = 600
                            pdfReader.MaximizeWindow = True
                            ' ShowPDFFile takes the file name and the folder separately; the name
                            ' here is the doc ID plus extension, the same file newFile points at.
                            pdfReader.ShowPDFFile(fileIDString & "." & fileExt, TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\", __UseQSSPDFReader)
                        Else
                            ShellExecuteA(Me.Handle, "open", newFile, "", "", SW_SHOWNORMAL)
                        End If
                        Exit Sub
                    Else
                        ' If the delete fails, for example while the file is still open elsewhere,
                        ' the Catch below swallows the error and the download continues.
                        System.IO.File.Delete(newFile)
                    End If
                End If
            Catch ex As Exception
                'do nothing, this simply means there is no type value there, .. there wasn't an existing file .. continue without deleting
            End Try

            ' A new request is built because the URL branch above may have replaced or never
            ' created one. Only District (column 11) and DocID (column 1) are sent.
            _holdRetrieveFileData = New AttachmentObjects.AttachmentsRetrieveFileData
            With _holdRetrieveFileData
                .District = grdMain.GetCellValue(11, rowIdx).ToString
                .DocID = grdMain.GetCellValue(1, rowIdx).ToString
            End With
            If RetrieveFile(True) Then

                ' The file name comes from the response's GetFileName, not from the doc ID and
                ' type used for the existence check above. The two refer to the same file only
                ' when those names agree.
                Dim newFileName As String = TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\" & _holdRetrieveFileData.GetFileName()
                Try
                    ' The second argument True opens the file for appending, so the text is added
                    ' after any content already at newFileName. The string is encoded with
                    ' Encoding.Default.
                    Dim sw As IO.StreamWriter = New IO.StreamWriter(newFileName, True, System.Text.Encoding.Default)

                    sw.Write(_holdRetrieveFileData.FileAsString)

                    ' Close flushes the content to disk. An exception before this point leaves
                    ' retVal False, its message is shown, and nothing is opened.
                    sw.Close()
                    retVal = True
                Catch ex As Exception
                    retVal = False
                    MsgBox(ex.Message, , "Attachments")
                End Try

                Try
                    ' Errors raised by pdfReader or by the shell launch are swallowed by the Catch
                    ' below and produce no message.
                    If retVal = True Then
                        ' The type is read again from column 5 of the same row, and again only
                        ' this comparison ignores case and padding.
                        If grdMain.GetCellValue(5, rowIdx).ToString.ToUpper.Trim = "PDF" Then
                            pdfReader.FormTop = 1
                            pdfReader.FormLeft = 1
                            pdfReader.FormWidth = 500
                            pdfReader.FormHeight = 600
                            pdfReader.MaximizeWindow = True
                            ' Here the PDF name is GetFileName, the same name the content was just
                            ' written under.
                            pdfReader.ShowPDFFile(_holdRetrieveFileData.GetFileName, TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\", __UseQSSPDFReader)
                        Else
                            ShellExecuteA(Me.Handle, "open", newFileName, "", "", SW_SHOWNORMAL)
                        End If
                    End If
                Catch ex As Exception
                    'do nothing
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works from a lookup result the caller supplies rather than from the grid: attachmentIndex
    ''' selects a row of Tables(0), and columns are read by the field names gFileType, gDistrict and
    ''' gDocID, so grid column order does not matter. The flow after that matches the grid variant.
    ''' </summary>
    Public Sub DisplaySelectedFile(ByVal attachmentData As AttachmentObjects.AttachmentLookupData, ByVal attachmentIndex As Integer)


        Dim ret As MsgBoxResult
        Dim fileExt, newFile, fileIDString As String
        Dim retVal As Boolean

        ' As in the grid variant, refreshed from the service before any path is built.
        TELTANORGlobal.TELTANORPathDataQCCUser = ServiceProxy.GetTELTANORPathDataQCCUser

        ' Nothing for attachmentData ends the method without a message.
        If attachmentData IsNot Nothing Then

            ' HasFiles must be True and the index must be below the row count, so with three rows
            ' an index of 3 or more does nothing. AndAlso keeps the row count from being read when
            ' HasFiles is False.
            If attachmentData.HasFiles = True AndAlso attachmentData.Attachment_DataSet.Tables(0).Rows.Count > attachmentIndex Then
                ' Reads Tables(0) by position, while BindDataToGrid selects "Table1" by name for
                ' the grid.
                Dim attachmentRow As DataRow = attachmentData.Attachment_DataSet.Tables(0).Rows(attachmentIndex)

                Try
                    ' CType throws on a DBNull file type; the Catch then treats the row as not a
                    ' URL, and the method continues to the download path.
                    If CType(attachmentRow.Item("gFileType"), String).Trim = "URL" Then
                        _holdRetrieveFileData = New AttachmentObjects.AttachmentsRetrieveFileData
                        With _holdRetrieveFileData
                            ' District and doc ID come from the row itself, so any lookup result
                            ' can be displayed, not only the one bound to this form's grid.
                            .District = CType(attachmentRow.Item("gDistrict"), String)
                            .DocID = CType(attachmentRow.Item("gDocID"), String)
                        End With
                        If RetrieveFile(False) Then
                            Try
                                Dim address As String = _holdRetrieveFileData.FileAsString.Trim
                                If IsWebAddress(address) Then
                                    ShellExecuteA(Me.Handle, "open", address, "", "", SW_SHOWNORMAL)
                                Else
                                    MsgBox("The attachment reference is not a web address (" + address + ")", , "Attachments")
                                End If
                            Catch ex As Exception
                                MsgBox(ex.Message, , "Attachments")
                            End Try
                        End If
                        ' As in the grid variant, the download code below is skipped for URL rows.
                        Return
                    End If
                Catch ex As Exception
                    'do nothing, this simply means there is no type value there, so send an empty string
                End Try

                Try

                    ' The existing-copy check uses the same "doc ID dot type" name as the grid
                    ' variant, here built from gDocID and gFileType.
                    fileIDString = CType(attachmentRow.Item("gDocID"), String)
                    fileExt = CType(attachmentRow.Item("gFileType"), String)
                    newFile = TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\" & fileIDString & "." & fileExt


                    ' No reuses the copy without calling the service; Yes deletes it before
                    ' downloading again.
                    If System.IO.File.Exists(newFile) Then
                        ret = MsgBox("Overwrite aleady existing file? (" + newFile + ")", MsgBoxStyle.YesNo, "Download File")
                        If ret = MsgBoxResult.No Then
                            If fileExt.ToUpper.Trim = "PDF" Then
                                pdfReader.FormTop = 1
                                pdfReader.FormLeft = 1
                                pdfReader.FormWidth = 500
                                pdfReader.FormHeight = 600
                                pdfReader.MaximizeWindow = True
                                pdfReader.ShowPDFFile(fileIDString & "." & fileExt, TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\", __UseQSSPDFReader)
                            Else
                                ShellExecuteA(Me.Handle, "open", newFile, "", "", SW_SHOWNORMAL)
                            End If
                            Exit Sub
                        Else
                            System.IO.File.Delete(newFile)
                        End If
                    End If
                Catch ex As Exception
                    'do nothing, this simply means there is no type value there, .. there wasn't an existing file .. continue without deleting
                End Try

                ' The request is rebuilt from the row because the URL branch may have replaced
                ' _holdRetrieveFileData.
                _holdRetrieveFileData = New AttachmentObjects.AttachmentsRetrieveFileData
                With _holdRetrieveFileData
                    .District = CType(attachmentRow.Item("gDistrict"), String)
                    .DocID = CType(attachmentRow.Item("gDocID"), String)
                End With
                If RetrieveFile(True) Then

                    Dim newFileName As String = TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\" & _holdRetrieveFileData.GetFileName()
                    Try
                        ' Appends with Encoding.Default exactly as the grid variant does, under
                        ' the name the response supplies.
                        Dim sw As IO.StreamWriter = New IO.StreamWriter(newFileName, True, System.Text.Encoding.Default)

                        sw.Write(_holdRetrieveFileData.FileAsString)

                        sw.Close()
                        retVal = True
                    Catch ex As Exception
                        retVal = False
                        MsgBox(ex.Message, , "Attachments")
                    End Try

                    Try
                        If retVal = True Then
                            ' The file type is read again from gFileType; upper-casing and
                            ' trimming make "pdf" choose pdfReader as well.
                            If CType(attachmentRow.Item("gFileType"), String).ToUpper.Trim = "PDF" Then
                                pdfReader.FormTop = 1
                                pdfReader.FormLeft = 1
                                pdfReader.FormWidth = 500
                                pdfReader.FormHeight = 600
                                pdfReader.MaximizeWindow = True
                                pdfReader.ShowPDFFile(_holdRetrieveFileData.GetFileName, TELTANORGlobal.TELTANORPathDataQCCUser & "\temp\", __UseQSSPDFReader)
                            Else
                                ShellExecuteA(Me.Handle, "open", newFileName, "", "", SW_SHOWNORMAL)
                            End If
                        End If
                    Catch ex As Exception
                        'do nothing
                    End Try
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Accepts only text that parses as an absolute URI whose scheme is http or https. Text without
    ''' a scheme fails the parse. Absolute URIs with other schemes, such as a local file path, parse
    ''' but fail the scheme test. Uri reports the scheme in lower case, so how the prefix was typed
    ''' does not affect the comparison.
    ''' </summary>
    Private Function IsWebAddress(ByVal address As String) As Boolean
        Dim target As Uri = Nothing
        If Not Uri.TryCreate(address, UriKind.Absolute, target) Then
            Return False
        End If
        Return target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps
    End Function

    ''' <summary>
    ''' Handler for frmUploadChgDesc.DescriptionChanged. It writes the new text into column 4 of the
    ''' current row only, performs no lookup, and ignores any failure.
    ''' </summary>
    Private Sub DescriptionChanged(ByVal NewDesc As String)
        Try
            grdMain.SetCellValue(4, grdMain.GetCurrentRow, NewDesc)
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Handler for the upload dialogs' AttachmentAdded event. The form is disabled while
    ''' RefreshData reloads the list and is re-enabled in Finally.
    ''' </summary>
    Private Sub AttachmentAdded()
        Try
            Me.Enabled = False
            RefreshData()

        Catch ex As Exception
            'do nothing
        Finally
            Me.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Sends a delete for the current row. A super user deleting a row whose Deleted cell is "Y" is
    ''' asked to confirm, and the request is marked PermanentlyDelete; declining ends the method
    ''' without sending or refreshing. Every other case sends a plain delete with no confirmation
    ''' prompt.
    ''' </summary>
    Private Sub DeleteSelectedFile()
        Dim s As String
        Dim ret As MsgBoxResult
        Dim docDeleted As Boolean = False

        ' Non-super users skip this block, so their requests never set PermanentlyDelete, even for
        ' a row already marked deleted. If anything here throws, the Catch ignores it and
        ' docDeleted stays False, so the request becomes a plain delete.
        Try
            If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                s = ""
                Try
                    s = grdMain.GetCellValue(12, grdMain.GetCurrentRow).ToString
                Catch ex As Exception
                    'do nothing, this simply means there is no type value there, .. continue without assigning
                End Try

                ' Same exact "Y" test on column 12 as the undelete handler; a row not yet deleted
                ' gets no prompt at all.
                If s = "Y" Then
                    ret = MsgBox("Are you sure you want to permanently delete this attachment?", MsgBoxStyle.YesNo, "Attachments")
                    If ret = MsgBoxResult.Yes Then
                        docDeleted = True
                    Else
                        ' Answering No returns before any request is built, so the grid is not
                        ' refreshed and RecordsChanged is not raised.
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception
            'do nothing, this simply means there is no type value there, .. continue without assigning
        End Try

        'delete file
        _holdDeleteFileData = New AttachmentObjects.AttachmentsDeleteFileData
        With _holdDeleteFileData
            ' This read is outside any Try; if it throws, the exception reaches tsbDelete_Click,
            ' whose Finally re-enables the form.
            .DocID = grdMain.GetCellValue(1, grdMain.GetCurrentRow()).ToString
            If docDeleted = True Then
                .PermanentlyDelete = True
            End If
        End With
        ' As in the undelete handler, the message box carries the service's error text.
        If DeleteFile() = False Then
            MsgBox(_holdDeleteFileData.DBErrorMessage, , "View Attachments")
        End If
        ' Both run whether or not the delete succeeded, so the grid and the flags sent with
        ' RecordsChanged come from a fresh lookup.
        RefreshData()
        RefreshCallingScreen()

    End Sub
    ''' <summary>
    ''' this method checks the grid to see if there are any po or request records
    ''' and triggers the records changed event - so that the parent form will know
    ''' this information
    ''' </summary>
    ''' <remarks>need to use this method when you delete or undelete the last file
    ''' need to insure screen is updated</remarks>
    Private Sub RefreshCallingScreen()
        ' Because the RaiseEvent sits inside this Try, an exception thrown by a RecordsChanged
        ' handler is swallowed here and does not reach the delete or refresh code.
        Try

            Dim hasPO As Boolean = False, hasRQ As Boolean = False

            Try
                Dim docTypeCode As String, i As Integer

                ' Scans every grid row, not only the selected one, so one lookup can set both
                ' flags. For rows coded "PO", "PV" and "*REQ", the event carries (True, True).
                For i = 0 To grdMain.RowCount - 1
                    docTypeCode = grdMain.GetCellValue(0, i).ToString.Trim
                    ' Matches are exact after trimming, so codes such as "PO1" or "po" set
                    ' nothing.
                    If docTypeCode = "PO" Or docTypeCode = "*PO" Then hasPO = True
                    If docTypeCode = "REQ" Or docTypeCode = "*REQ" Then hasRQ = True
                Next i
            Catch ex As Exception
                'do nothing
            End Try

            ' If reading a cell fails partway, the inner Catch stops the scan, and the event is
            ' raised with whatever flags were found up to that row.
            RaiseEvent RecordsChanged(hasPO, hasRQ)
        Catch ex As Exception
            'do nothing THIS IS ONLY A NICETY
        End Try
    End Sub
    ''' <summary>
    ''' Reloads everything from the service in a fixed order. It performs the lookup, binds the new
    ''' DataSet, raises RecordsChanged from the new rows, and then recomputes the buttons, which
    ''' read the current row of the newly bound grid.
    ''' </summary>
    Private Sub RefreshData()
        Try

            ' Replaced again inside GetAttachmentData; creating it here as well gives a fresh
            ' object even if that call throws before reaching its own reset.
            _holdLookupData = Nothing
            _holdLookupData = New AttachmentObjects.AttachmentLookupData
            ' Passes the Current* values back into GetAttachmentData, which writes them into the
            ' same variables again. When CurrentYear is non-blank, it comes out passed through
            ' getFullYear.
            GetAttachmentData(CurrentAppID, CurrentDocType, CurrentKey, CurrentDistrict, CurrentYear)
            BindDataToGrid()
            RefreshCallingScreen()

            EnableDisableFields()

            ' Switching TopMost on and then off raises the form above other windows and leaves it
            ' as an ordinary window that is not top-most. The pair is repeated once.
            Me.TopMost = True
            Me.TopMost = False
            Me.TopMost = True
            Me.TopMost = False

        Catch ex As Exception
            'do nothing
        End Try
    End Sub
    ''' <summary>
    ''' Defines the grid's columns in code, and their order fixes the indexes used everywhere else
    ''' in this class: 0 DocType, 1 DocID, 3 Key, 4 Description, 5 FileType, 11 District, 12
    ''' Deleted. Inserting or moving a column here shifts those indexes, and the row reads in the
    ''' handlers and in EnableDisableFields would then pick up the wrong fields.
    ''' </summary>
    Private Sub FormatMainGrid()

        With grdMain
            ' With generation off, the grid shows only the columns added below, each filled from
            ' the field named in its DataPropertyName.
            .AutoGenerateColumns = False
            .AutoTabInReadOnlyCell = True
            .GridFont = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            .HeaderFont = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            .Editable = True
            ' BindDataToGrid sets ReadOnly back to True, so this setting only holds until the
            ' first binding.
            .ReadOnly = False
            .AllowUserToOrderColumns = True
            .RowHeadersWidth = 25
            .RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing

            ' Column 0, bound to gDocType. Its trimmed value is the code, such as "PO", "REQ" or
            ' "SA", that RefreshCallingScreen and EnableDisableFields match on.
            .Columns.Add("DocType", "DocType")
            .Columns("DocType").HeaderText = "Doc Type"
            .Columns("DocType").Width = 50
            .Columns("DocType").ReadOnly = True
            .Columns("DocType").Visible = True
            .Columns("DocType").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("DocType").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocType").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocType").DataPropertyName = "gDocType"

            ' Column 1, bound to gDocID; used as the doc ID in every retrieve, delete and undelete
            ' request built from the grid.
            .Columns.Add("DocID", "DocID")
            .Columns("DocID").HeaderText = "Doc ID"
            .Columns("DocID").Width = 90
            .Columns("DocID").ReadOnly = True
            .Columns("DocID").Visible = True
            .Columns("DocID").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("DocID").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocID").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocID").DataPropertyName = "gDocID"

            .Columns.Add("DocDate", "DocDate")
            .Columns("DocDate").HeaderText = "Doc Date"
            .Columns("DocDate").Width = 80
            .Columns("DocDate").ReadOnly = True
            .Columns("DocDate").Visible = True
            .Columns("DocDate").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("DocDate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocDate").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("DocDate").DataPropertyName = "gDocDate"

            ' Column 3 is hidden but still counts toward the indexes of the columns after it.
            .Columns.Add("Key", "Key")
            .Columns("Key").HeaderText = "Key"
            .Columns("Key").Width = 150
            .Columns("Key").ReadOnly = True
            .Columns("Key").Visible = False
            .Columns("Key").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Key").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Key").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Key").DataPropertyName = "gKey"

            ' Column 4; the only column patched in place, by DescriptionChanged.
            .Columns.Add("Description", "Description")
            .Columns("Description").HeaderText = "Description"
            .Columns("Description").Width = 150
            .Columns("Description").ReadOnly = True
            .Columns("Description").Visible = True
            .Columns("Description").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Description").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Description").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Description").DataPropertyName = "gDescription"

            ' Column 5. The value "URL" selects the launch-address path in DisplaySelectedFile and
            ' allows Change URL; any other value is used as the file extension.
            .Columns.Add("FileType", "FileType")
            .Columns("FileType").HeaderText = "Type"
            .Columns("FileType").Width = 40
            .Columns("FileType").ReadOnly = True
            .Columns("FileType").Visible = True
            .Columns("FileType").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("FileType").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("FileType").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("FileType").DataPropertyName = "gFileType"

            .Columns.Add("UploadDate", "UploadDate")
            .Columns("UploadDate").HeaderText = "Upload Date"
            .Columns("UploadDate").Width = 80
            .Columns("UploadDate").ReadOnly = True
            .Columns("UploadDate").Visible = True
            .Columns("UploadDate").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("UploadDate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("UploadDate").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("UploadDate").DataPropertyName = "gUploadDate"

            .Columns.Add("TimesViewed", "TimesViewed")
            .Columns("TimesViewed").HeaderText = "Times Viewed"
            .Columns("TimesViewed").Width = 55
            .Columns("TimesViewed").ReadOnly = True
            .Columns("TimesViewed").Visible = True
            .Columns("TimesViewed").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("TimesViewed").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("TimesViewed").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("TimesViewed").DataPropertyName = "gTimesViewed"

            .Columns.Add("LastUser", "LastUser")
            .Columns("LastUser").HeaderText = "Last User"
            .Columns("LastUser").Width = 100
            .Columns("LastUser").ReadOnly = True
            .Columns("LastUser").Visible = True
            .Columns("LastUser").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("LastUser").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUser").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUser").DataPropertyName = "gLastUser"

            .Columns.Add("LastUserDate", "LastUserDate")
            .Columns("LastUserDate").HeaderText = "Last Date"
            .Columns("LastUserDate").Width = 80
            .Columns("LastUserDate").ReadOnly = True
            .Columns("LastUserDate").Visible = True
            .Columns("LastUserDate").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("LastUserDate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUserDate").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUserDate").DataPropertyName = "gLastUserDate"

            .Columns.Add("LastUserTime", "LastUserTime")
            .Columns("LastUserTime").HeaderText = "Last Time"
            .Columns("LastUserTime").Width = 50
            .Columns("LastUserTime").ReadOnly = True
            .Columns("LastUserTime").Visible = True
            .Columns("LastUserTime").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("LastUserTime").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("LastUserTime").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("LastUserTime").DataPropertyName = "gLastUserTime"

            ' Column 11; supplies the District of each retrieve request, row by row.
            .Columns.Add("District", "District")
            .Columns("District").HeaderText = "Dist"
            .Columns("District").Width = 40
            .Columns("District").ReadOnly = True
            .Columns("District").Visible = True
            .Columns("District").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("District").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("District").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("District").DataPropertyName = "gDistrict"

            ' Column 12, bound to gDeleted. It is added for every user so that index 12 is always
            ' valid; only its visibility depends on the super user flag.
            .Columns.Add("Deleted", "Deleted")
            .Columns("Deleted").HeaderText = "Deleted"
            .Columns("Deleted").Width = 65
            .Columns("Deleted").ReadOnly = True
            If UserSecurityManager.USERSEC_ATCHSU.SuperUser Then
                .Columns("Deleted").Visible = True
            Else
                .Columns("Deleted").Visible = False
            End If
            .Columns("Deleted").SortMode = DataGridViewColumnSortMode.Automatic
            .Columns("Deleted").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns("Deleted").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns("Deleted").DataPropertyName = "gDeleted"


        End With
    End Sub

    ''' <summary>
    ''' Writes through the shared setStatusMessage on this form, not through _SSManager.
    ''' </summary>
    Private Sub DisplayStatus(ByVal msg As String)
        TELTANORStatusStripManager.setStatusMessage(Me, msg)
    End Sub

    ''' <summary>
    ''' Recomputes the action buttons in four passes. Display buttons follow the row count, and
    ''' upload buttons follow the ViewOnly flag for the app and doc type. Undelete visibility
    ''' follows the super user flag, and row actions follow the code in column 0 of the current row.
    ''' Combinations a pass does not list leave its buttons in their previous state.
    ''' </summary>
    Private Sub EnableDisableFields()

        ' With no rows there is nothing to display; any row at all enables both display entries.
        If grdMain.RowCount < 1 Then
            mnuDisplayFile.Enabled = False
            tsbDisplayFile.Enabled = False
        Else
            mnuDisplayFile.Enabled = True
            tsbDisplayFile.Enabled = True
        End If

        ' In this application mAcctsPayable_OnlyVouchers is governed by POViewOnly and
        ' mAcctsPayable_OnlyVendors by PMViewOnly. The row pass further down applies those same
        ' flags to the codes "PO" and "PM". Any mapping change must be made in both places.
        If CurrentAppID = IAttachService.AttachmentAppID.mAcctsPayable Then
            ' Doc types not listed in this Select leave the upload entries unchanged. In each
            ' case, a True ViewOnly flag disables file upload and URL upload together, on both the
            ' menu and the toolbar; otherwise all four are enabled.
            Select Case CurrentDocType
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyVouchers
                    If UserSecurityManager.USERSEC_ATTACH.POViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyVendors
                    If UserSecurityManager.USERSEC_ATTACH.PMViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                ' ReqViewOnly is applied to "REQ" rows in the row pass as well, so uploads and row
                ' actions for requisitions are governed by the same flag.
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyRequisitions
                    If UserSecurityManager.USERSEC_ATTACH.ReqViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                ' PVViewOnly also governs rows coded "PV" below. The remaining payables cases pair
                ' their flags with row codes in the same way: TC, CM, RC, EP, CL, LB and BA.
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyPayVouchers
                    If UserSecurityManager.USERSEC_ATTACH.PVViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyTravClaims
                    If UserSecurityManager.USERSEC_ATTACH.TCViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyCreditMemo
                    If UserSecurityManager.USERSEC_ATTACH.CMViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyRevolvingCash
                    If UserSecurityManager.USERSEC_ATTACH.RCViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlySetupPayables
                    If UserSecurityManager.USERSEC_ATTACH.EPViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyPayablesPayments
                    If UserSecurityManager.USERSEC_ATTACH.CLViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyLiabilities
                    If UserSecurityManager.USERSEC_ATTACH.LBViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                Case IAttachService.AttachmentDocType.mAcctsPayable_OnlyAPBatch
                    If UserSecurityManager.USERSEC_ATTACH.BAViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
            End Select
        ElseIf CurrentAppID = IAttachService.AttachmentAppID.mAcctsRec Then
            ' Receivables checks a single flag, VenViewOnly, for every doc type.
            If UserSecurityManager.USERSEC_ATTACH.VenViewOnly = True Then
                mnuImport.Enabled = False
                tsbImport.Enabled = False
                mnuURL.Enabled = False
                tsbURL.Enabled = False
            Else
                mnuImport.Enabled = True
                tsbImport.Enabled = True
                mnuURL.Enabled = True
                tsbURL.Enabled = True
            End If
        ElseIf CurrentAppID = IAttachService.AttachmentAppID.mFA Then
            ' Fixed assets likewise checks FAViewOnly regardless of doc type.
            If UserSecurityManager.USERSEC_ATTACH.FAViewOnly = True Then
                mnuImport.Enabled = False
                tsbImport.Enabled = False
                mnuURL.Enabled = False
                tsbURL.Enabled = False
            Else
                mnuImport.Enabled = True
                tsbImport.Enabled = True
                mnuURL.Enabled = True
                tsbURL.Enabled = True
            End If
        ElseIf CurrentAppID = IAttachService.AttachmentAppID.mInv Then
            ' Inventory doc types not listed in this If chain leave the upload buttons unchanged.
            If CurrentDocType = IAttachService.AttachmentDocType.mInv_OnlyAdjustment Then
                If UserSecurityManager.USERSEC_ATTACH.SAViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mInv_OnlyBackIssue Then
                If UserSecurityManager.USERSEC_ATTACH.BIViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mInv_OnlyBackOrder Then
                If UserSecurityManager.USERSEC_ATTACH.BOViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mInv_OnlyCancelledIssue Then
                If UserSecurityManager.USERSEC_ATTACH.CIViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mInv_OnlyCredit Then
                If UserSecurityManager.USERSEC_ATTACH.CRViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mInv_OnlyIssue Then
                If UserSecurityManager.USERSEC_ATTACH.ISViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mInv_OnlySales Then
                If UserSecurityManager.USERSEC_ATTACH.SOViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mInv_OnlyReceipts Then
                If UserSecurityManager.USERSEC_ATTACH.SRViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mInv_OnlyStockItem Then
                If UserSecurityManager.USERSEC_ATTACH.SKViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            End If
        ElseIf CurrentAppID = IAttachService.AttachmentAppID.mGL Then
            ' GL doc types other than these four leave the upload entries unchanged.
            If CurrentDocType = IAttachService.AttachmentDocType.mGL_OnlyDepositCash Then
                If UserSecurityManager.USERSEC_ATTACH.DCViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mGL_OnlyJournalEntries Then
                If UserSecurityManager.USERSEC_ATTACH.JEViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mGL_OnlyCashXFers_TF Then
                If UserSecurityManager.USERSEC_ATTACH.TFViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            ElseIf CurrentDocType = IAttachService.AttachmentDocType.mGL_OnlyCashXFers_TV Then
                If UserSecurityManager.USERSEC_ATTACH.TVViewOnly = True Then
                    mnuImport.Enabled = False
                    tsbImport.Enabled = False
                    mnuURL.Enabled = False
                    tsbURL.Enabled = False
                Else
                    mnuImport.Enabled = True
                    tsbImport.Enabled = True
                    mnuURL.Enabled = True
                    tsbURL.Enabled = True
                End If
            End If
        ElseIf CurrentAppID = IAttachService.AttachmentAppID.mPayroll Then
            ' Payroll doc types other than the two transfer types leave the upload buttons
            ' unchanged.
            Select Case CurrentDocType
                Case IAttachService.AttachmentDocType.mPayroll_OnlyTransfers
                    If UserSecurityManager.USERSEC_ATTACH.TPViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
                Case IAttachService.AttachmentDocType.mPayroll_OnlyTransfersXFund
                    If UserSecurityManager.USERSEC_ATTACH.TQViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
            End Select
        ElseIf CurrentAppID = IAttachService.AttachmentAppID.mHR Then
            ' Three HR doc types share HRViewOnly; other HR doc types leave the upload entries
            ' unchanged.
            Select Case CurrentDocType
                Case IAttachService.AttachmentDocType.mHR_NewPosition, IAttachService.AttachmentDocType.mHR_Replacement, IAttachService.AttachmentDocType.mHR_ExtraTime
                    If UserSecurityManager.USERSEC_ATTACH.HRViewOnly = True Then
                        mnuImport.Enabled = False
                        tsbImport.Enabled = False
                        mnuURL.Enabled = False
                        tsbURL.Enabled = False
                    Else
                        mnuImport.Enabled = True
                        tsbImport.Enabled = True
                        mnuURL.Enabled = True
                        tsbURL.Enabled = True
                    End If
            End Select
        End If

        ' Visibility depends only on the super user flag. Whether the visible entries are also
        ' enabled is decided per row below.
        If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
            mnuUnDelete.Visible = True
            tsbUnDelete.Visible = True
        Else
            mnuUnDelete.Visible = False
            tsbUnDelete.Visible = False
        End If

        ' Any exception in this pass, for example from reading a cell of the current row, is
        ' swallowed and leaves the remaining entries as they were.
        Try
            ' With no rows, every row action is disabled; undelete stays visible for super users
            ' but cannot be clicked.
            If grdMain.RowCount < 1 Then
                mnuUnDelete.Enabled = False
                tsbUnDelete.Enabled = False
                mnuDelete.Enabled = False
                tsbDelete.Enabled = False
                mnuChangeURL.Enabled = False
                tsbChangeURL.Enabled = False
                mnuChangeDesc.Enabled = False
                tsbChangeDesc.Enabled = False
            Else
                ' The row pass first picks the app, then matches the trimmed column 0 code of the
                ' current row. This outer Select has no Case Else, so apps not listed here keep
                ' their earlier row button states.
                Select Case CurrentAppID
                    Case IAttachService.AttachmentAppID.mAcctsPayable
                        Select Case grdMain.GetCellValue(0, grdMain.GetCurrentRow).ToString.Trim
                            ' Every code case follows one pattern. If the code's ViewOnly flag is
                            ' True, undelete, delete and change description are disabled.
                            ' Otherwise delete and change description are enabled, and undelete is
                            ' enabled only for super users. Change URL is enabled only when column
                            ' 5 is "URL" and the flag is False.
                            Case "REQ"
                                If UserSecurityManager.USERSEC_ATTACH.ReqViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                ' For example, a "REQ" row of type "URL" with ReqViewOnly False
                                ' enables Change URL, while the same row with type "PDF" disables
                                ' it whatever the flag.
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.ReqViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "PO"
                                If UserSecurityManager.USERSEC_ATTACH.POViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.POViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "PM"
                                If UserSecurityManager.USERSEC_ATTACH.PMViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.PMViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "PV"
                                If UserSecurityManager.USERSEC_ATTACH.PVViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.PVViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "TC"
                                If UserSecurityManager.USERSEC_ATTACH.TCViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.TCViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "CM"
                                If UserSecurityManager.USERSEC_ATTACH.CMViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.CMViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "RC"
                                If UserSecurityManager.USERSEC_ATTACH.RCViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.RCViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "EP"
                                If UserSecurityManager.USERSEC_ATTACH.EPViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.EPViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "CL"
                                If UserSecurityManager.USERSEC_ATTACH.CLViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.CLViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "LB"
                                If UserSecurityManager.USERSEC_ATTACH.LBViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.LBViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "BA"
                                If UserSecurityManager.USERSEC_ATTACH.BAViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.BAViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            ' Unrecognised codes disable all four row actions. This includes "*PO"
                            ' and "*REQ", which RefreshCallingScreen still counts as PO and REQ
                            ' rows.
                            Case Else
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                                mnuDelete.Enabled = False
                                tsbDelete.Enabled = False
                                mnuChangeDesc.Enabled = False
                                tsbChangeDesc.Enabled = False
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                        End Select
                    ' Accounts receivable does not look at the code in column 0; VenViewOnly governs
                    ' every row.
                    Case IAttachService.AttachmentAppID.mAcctsRec
                        If UserSecurityManager.USERSEC_ATTACH.VenViewOnly = True Then
                            mnuUnDelete.Enabled = False
                            tsbUnDelete.Enabled = False
                            mnuDelete.Enabled = False
                            tsbDelete.Enabled = False
                            mnuChangeDesc.Enabled = False
                            tsbChangeDesc.Enabled = False
                        Else
                            If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                mnuUnDelete.Enabled = True
                                tsbUnDelete.Enabled = True
                            Else
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                            End If
                            mnuDelete.Enabled = True
                            tsbDelete.Enabled = True
                            mnuChangeDesc.Enabled = True
                            tsbChangeDesc.Enabled = True
                        End If
                        If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                            If UserSecurityManager.USERSEC_ATTACH.VenViewOnly = True Then
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                            Else
                                mnuChangeURL.Enabled = True
                                tsbChangeURL.Enabled = True
                            End If
                        Else
                            mnuChangeURL.Enabled = False
                            tsbChangeURL.Enabled = False
                        End If
                    ' Only the code "FA" enables row actions for fixed assets; any other code
                    ' falls to Case Else.
                    Case IAttachService.AttachmentAppID.mFA
                        Select Case grdMain.GetCellValue(0, grdMain.GetCurrentRow).ToString.Trim
                            Case "FA"
                                If UserSecurityManager.USERSEC_ATTACH.FAViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.FAViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case Else
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                                mnuDelete.Enabled = False
                                tsbDelete.Enabled = False
                                mnuChangeDesc.Enabled = False
                                tsbChangeDesc.Enabled = False
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                        End Select
                    ' Inventory codes match the doc types that the first pass checks, each tied to
                    ' its own ViewOnly flag.
                    Case IAttachService.AttachmentAppID.mInv
                        Select Case grdMain.GetCellValue(0, grdMain.GetCurrentRow).ToString.Trim
                            Case "SA"
                                If UserSecurityManager.USERSEC_ATTACH.SAViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.SAViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "BI"
                                If UserSecurityManager.USERSEC_ATTACH.BIViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.BIViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "BO"
                                If UserSecurityManager.USERSEC_ATTACH.BOViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.BOViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "CI"
                                If UserSecurityManager.USERSEC_ATTACH.CIViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.CIViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "CR"
                                If UserSecurityManager.USERSEC_ATTACH.CRViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.CRViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "IS"
                                If UserSecurityManager.USERSEC_ATTACH.ISViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.ISViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "SO"
                                If UserSecurityManager.USERSEC_ATTACH.SOViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.SOViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "SR"
                                If UserSecurityManager.USERSEC_ATTACH.SRViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.SRViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "SK"
                                If UserSecurityManager.USERSEC_ATTACH.SKViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.SKViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case Else
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                                mnuDelete.Enabled = False
                                tsbDelete.Enabled = False
                                mnuChangeDesc.Enabled = False
                                tsbChangeDesc.Enabled = False
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                        End Select
                    ' GL rows use the codes DC, JE, TF and TV, each checked against the same flag
                    ' the upload pass uses for the matching GL doc type.
                    Case IAttachService.AttachmentAppID.mGL

                        Select Case grdMain.GetCellValue(0, grdMain.GetCurrentRow).ToString.Trim
                            Case "DC"
                                If UserSecurityManager.USERSEC_ATTACH.DCViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.DCViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "JE"
                                If UserSecurityManager.USERSEC_ATTACH.JEViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.JEViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "TF"
                                If UserSecurityManager.USERSEC_ATTACH.TFViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.TFViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "TV"
                                If UserSecurityManager.USERSEC_ATTACH.TVViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.TVViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case Else
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                                mnuDelete.Enabled = False
                                tsbDelete.Enabled = False
                                mnuChangeDesc.Enabled = False
                                tsbChangeDesc.Enabled = False
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                        End Select

                    ' Payroll uses the codes TP and TQ, each tied to its own ViewOnly flag.
                    Case IAttachService.AttachmentAppID.mPayroll
                        Select Case grdMain.GetCellValue(0, grdMain.GetCurrentRow).ToString.Trim
                            Case "TP"
                                If UserSecurityManager.USERSEC_ATTACH.TPViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.TPViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case "TQ"
                                If UserSecurityManager.USERSEC_ATTACH.TQViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.TQViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case Else
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                                mnuDelete.Enabled = False
                                tsbDelete.Enabled = False
                                mnuChangeDesc.Enabled = False
                                tsbChangeDesc.Enabled = False
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                        End Select
                    ' Only the code "HR" is matched here, although the upload pass accepts three
                    ' HR doc types; both passes use HRViewOnly.
                    Case IAttachService.AttachmentAppID.mHR
                        Select Case grdMain.GetCellValue(0, grdMain.GetCurrentRow).ToString.Trim
                            Case "HR"
                                If UserSecurityManager.USERSEC_ATTACH.HRViewOnly = True Then
                                    mnuUnDelete.Enabled = False
                                    tsbUnDelete.Enabled = False
                                    mnuDelete.Enabled = False
                                    tsbDelete.Enabled = False
                                    mnuChangeDesc.Enabled = False
                                    tsbChangeDesc.Enabled = False
                                Else
                                    If UserSecurityManager.USERSEC_ATCHSU.SuperUser = True Then
                                        mnuUnDelete.Enabled = True
                                        tsbUnDelete.Enabled = True
                                    Else
                                        mnuUnDelete.Enabled = False
                                        tsbUnDelete.Enabled = False
                                    End If
                                    mnuDelete.Enabled = True
                                    tsbDelete.Enabled = True
                                    mnuChangeDesc.Enabled = True
                                    tsbChangeDesc.Enabled = True
                                End If
                                If grdMain.GetCellValue(5, grdMain.GetCurrentRow).ToString.Trim = "URL" Then
                                    If UserSecurityManager.USERSEC_ATTACH.HRViewOnly = True Then
                                        mnuChangeURL.Enabled = False
                                        tsbChangeURL.Enabled = False
                                    Else
                                        mnuChangeURL.Enabled = True
                                        tsbChangeURL.Enabled = True
                                    End If
                                Else
                                    mnuChangeURL.Enabled = False
                                    tsbChangeURL.Enabled = False
                                End If
                            Case Else
                                mnuUnDelete.Enabled = False
                                tsbUnDelete.Enabled = False
                                mnuDelete.Enabled = False
                                tsbDelete.Enabled = False
                                mnuChangeDesc.Enabled = False
                                tsbChangeDesc.Enabled = False
                                mnuChangeURL.Enabled = False
                                tsbChangeURL.Enabled = False
                        End Select
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Assigns tooltips and icons by name from TELTANORGlobal, and each menu entry gets the same
    ''' icon as its toolbar button. If a lookup throws, or returns Nothing so that ToBitmap throws,
    ''' the constructor's Resume Next abandons the remaining assignments here.
    ''' </summary>
    Private Sub SetupIcons()
        'set tool tips
        mnuPrint.ToolTipText = "Print this Form" : mnuPrint.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        mnuClose.ToolTipText = "Close this Form" : mnuClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        mnuPrintGrid.ToolTipText = "Grid Output" : mnuPrintGrid.Image = TELTANORGlobal.GetTELTANORIcon("icoGRIDOUTPUT24").ToBitmap
        mnuDisplayFile.ToolTipText = "Display File" : mnuDisplayFile.Image = TELTANORGlobal.GetTELTANORIcon("icoDOC24").ToBitmap
        mnuDelete.ToolTipText = "Delete File" : mnuDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoDELETE24").ToBitmap
        mnuUnDelete.ToolTipText = "UnDelete File" : mnuUnDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoWIZARD24").ToBitmap
        mnuImport.ToolTipText = "Upload File" : mnuImport.Image = TELTANORGlobal.GetTELTANORIcon("icoQUICKADD24").ToBitmap
        mnuURL.ToolTipText = "Upload Attachment" : mnuURL.Image = TELTANORGlobal.GetTELTANORIcon("icoWORLD24").ToBitmap
        mnuRefresh.ToolTipText = "Refresh" : mnuRefresh.Image = TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap
        mnuChangeURL.ToolTipText = "Change Attachment" : mnuChangeURL.Image = TELTANORGlobal.GetTELTANORIcon("icoUP24").ToBitmap
        mnuChangeDesc.ToolTipText = "Change Description" : mnuChangeDesc.Image = TELTANORGlobal.GetTELTANORIcon("icoHEADING124").ToBitmap

        tsbChangeDesc.ToolTipText = "Change Description [F7]" : tsbChangeDesc.Image = TELTANORGlobal.GetTELTANORIcon("icoHEADING124").ToBitmap
        tsbImport.ToolTipText = "Upload File" : tsbImport.Image = TELTANORGlobal.GetTELTANORIcon("icoQUICKADD24").ToBitmap
        tsbURL.ToolTipText = "Upload URL" : tsbURL.Image = TELTANORGlobal.GetTELTANORIcon("icoWORLD24").ToBitmap
        tsbClose.ToolTipText = "Close [F12]" : tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        tsbPrintForm.ToolTipText = "Print this Form [F11]" : tsbPrintForm.Image = TELTANORGlobal.GetTELTANORIcon("icoPRINTSCREEN24").ToBitmap
        tsbPrintGrid.ToolTipText = "Grid Output [Shift + F11]" : tsbPrintGrid.Image = TELTANORGlobal.GetTELTANORIcon("icoGRIDOUTPUT24").ToBitmap

        tsbDisplayFile.Image = TELTANORGlobal.GetTELTANORIcon("icoDOC24").ToBitmap : tsbDisplayFile.ToolTipText = "Display File [Alt + F11]"
        tsbDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoDELETE24").ToBitmap : tsbDelete.ToolTipText = "Delete File [Ctrl + F8]"
        tsbUnDelete.Image = TELTANORGlobal.GetTELTANORIcon("icoWIZARD24").ToBitmap : tsbUnDelete.ToolTipText = "Undelete File [Ctrl + Shift + F8]"
        tsbRefresh.ToolTipText = "Refresh [F3]" : tsbRefresh.Image = TELTANORGlobal.GetTELTANORIcon("icoREFRESH24").ToBitmap
        tsbChangeURL.ToolTipText = "Change Attachment [F6]" : tsbChangeURL.Image = TELTANORGlobal.GetTELTANORIcon("icoUP24").ToBitmap
    End Sub
#End Region

#Region "Data Methods"


    ''' <summary>
    ''' Stores its arguments in the shared Current* variables first, then sends a lookup only when
    ''' pKey is non-blank. The upload dialogs, RefreshData and EnableDisableFields all read those
    ''' variables.
    ''' </summary>
    Private Sub GetAttachmentData(ByVal pAppID As IAttachService.AttachmentAppID, ByVal pDocType As IAttachService.AttachmentDocType, ByVal pKey As String, ByVal pDistrict As String, ByVal pYear As String)
        CurrentAppID = pAppID
        CurrentDocType = pDocType
        CurrentKey = pKey
        CurrentDistrict = pDistrict
        'need to make sure that there is a 20 at the beginning of date
        If pYear.Trim <> "" Then
            ' Blank years are stored as given; only non-blank ones pass through getFullYear, both
            ' for CurrentYear here and for the request's Year below.
            CurrentYear = getFullYear(pYear)
        Else
            CurrentYear = pYear
        End If
        ' Reset before the Try, so a failed lookup leaves HasFiles False.
        _HasFiles = False
        Try
            _holdLookupData = Nothing
            _holdLookupData = New AttachmentObjects.AttachmentLookupData
            ' A blank key sends nothing. _holdLookupData stays the new, unsent object, HasFiles
            ' stays False, and RefreshData binds the grid to that object's DataSet.
            If pKey.Trim <> "" Then
                With _holdLookupData
                    .District = pDistrict
                    If pYear.Trim <> "" Then
                        .Year = getFullYear(pYear)
                    Else
                        .Year = pYear
                    End If

                    ' AppID and DocumentType come from GetCurrentAppID and GetCurrentDocType,
                    ' which are called after CurrentAppID and CurrentDocType have been assigned
                    ' above; pAppID and pDocType are not passed to the request directly.
                    .AppID = GetCurrentAppID()

                    .DocumentType = GetCurrentDocType()
                    .Key = pKey

                End With
                ' The returned Boolean is not used; _HasFiles is taken from the response's
                ' HasFiles instead.
                CheckForAttachments()
                If _holdLookupData.HasFiles = True Then
                    _HasFiles = True
                End If
            End If
        Catch ex As Exception
            'do nothing
        End Try


    End Sub
    ''' <summary>
    ''' Sends the lookup and replaces _holdLookupData with the response. Unlike RetrieveFile and
    ''' DeleteFile, it returns HadDBError, so True here means the lookup failed.
    ''' </summary>
    Private Function CheckForAttachments() As Boolean
        _holdLookupData.DBErrorMessage = ""
        _holdLookupData = ServiceProxy.SendLookupCommand(_holdLookupData)

        ' The no-files message takes precedence. A response with HasFiles False shows it even when
        ' HadDBError is True, so the error text appears only when files were reported.
        If _holdLookupData.HasFiles = False Then
            DisplayStatus("No attachments found for the selected criteria. You can use this form to manage attachments.")
        ElseIf _holdLookupData.HadDBError = True Then
            DisplayStatus(_holdLookupData.DBErrorMessage)
        End If

        Return _holdLookupData.HadDBError
    End Function
    ''' <summary>
    ''' Returns True on success. The status line is cleared on success and keeps the service's
    ''' error text on failure.
    ''' </summary>
    Private Function RetrieveFile(ByVal DisplayProgress As Boolean) As Boolean

        _holdRetrieveFileData.DBErrorMessage = ""
        DisplayStatus("Loading File...")
        ' The request object is replaced by the response, so callers read FileAsString and
        ' GetFileName from _holdRetrieveFileData after this returns.
        _holdRetrieveFileData = ServiceProxy.RetrieveFileCommand(_holdRetrieveFileData)
        If _holdRetrieveFileData.HadDBError = True Then
            DisplayStatus(_holdRetrieveFileData.DBErrorMessage)
        Else
            DisplayStatus("")
        End If
        Return Not _holdRetrieveFileData.HadDBError
    End Function
    ''' <summary>
    ''' Sends whichever delete or undelete request is in _holdDeleteFileData and replaces it with
    ''' the response. Returns True when the service reports no database error.
    ''' </summary>
    Private Function DeleteFile() As Boolean

        _holdDeleteFileData.DBErrorMessage = ""
        DisplayStatus("Deleting File...")
        _holdDeleteFileData = ServiceProxy.DeleteFileCommand(_holdDeleteFileData)
        If _holdDeleteFileData.HadDBError = True Then
            ' The error text shown here is overwritten at once by the empty status on the next
            ' line, so the status line ends empty either way. Both callers show DBErrorMessage in
            ' a message box instead.
            DisplayStatus(_holdDeleteFileData.DBErrorMessage)
        End If
        DisplayStatus("")
        Return Not _holdDeleteFileData.HadDBError
    End Function

#End Region

End Class
