' Collects one attachment, either a file picked from disk or a typed reference in URL mode, and
' uploads it for the district, year, application, document type and key passed to the constructor.
' On Load the form fills the file-type and document-type combos and builds the status strip.
' Outside URL mode it then opens the file picker at once. ImportFile checks the file's length
' against per-document-type limits and keeps its contents as a string in _holdFileString. SaveData
' copies that string and the chosen types into an AttachmentsUploadFileData object and hands it to
' AttachemntUpdated, which talks to the server through UpdateAttachments: one clear call, batched
' update calls, then one close call. Save stays disabled while _holdFileString is blank, and
' AttachmentAdded is raised only after that whole sequence returns True.
Option Explicit On

Imports System.ServiceModel
Imports System.IO
Imports LorroZo.TELTANORNetBase.TELTANORStatusStripManager
Imports LorroZo.ConstantsAndStructures.TELTANOREnumerations
Imports LorroZo.TELTANORNetBase

Partial Public Class frmUploadFile

#Region "Variables"

    ''' <summary>
    ''' Created in Load rather than in the constructor, so it is Nothing until the form loads; the
    ''' Mode setter and UpdateProgressBar both reach the status strip through it.
    ''' </summary>
    Private _SSManager As LorroZo.TELTANORNetBase.TELTANORStatusStripManager
    ''' <summary>
    ''' While False, as initialized, every assignment to Mode also refreshes the Save and Import
    ''' controls through EnableDisableFields.
    ''' </summary>
    Private _InitialLoad As Boolean = False
    ''' <summary>
    ''' Backing field for Mode; its value is passed to the status strip setup both in Load and
    ''' whenever Mode is assigned.
    ''' </summary>
    Private _Mode As DATA_FORM_MODE
    ''' <summary>
    ''' The payload to upload: the ByteArrayToString form of the picked file in file mode, or the
    ''' typed reference text in URL mode. A blank value disables Save.
    ''' </summary>
    Private _holdFileString As String = ""

    ''' <summary>
    ''' Together with _DocType, this selects which document-type rows LoadDropdowns offers and which
    ''' size limit ImportFile applies; GetAppIDCode turns it into the AppID sent to the server.
    ''' </summary>
    Private _AppId As IAttachService.AttachmentAppID
    ''' <summary>
    ''' Also the fallback document type: GetDocTypeCode(_DocType) preselects the combo row and
    ''' stands in for it in SaveData when nothing is selected.
    ''' </summary>
    Private _DocType As IAttachService.AttachmentDocType
    ''' <summary>
    ''' Copied unchanged into the upload data's Key in SaveData.
    ''' </summary>
    Private _Key As String = ""
    ''' <summary>
    ''' Used for the form caption and copied into the upload data's District.
    ''' </summary>
    Private _District As String = ""
    ''' <summary>
    ''' Holds the constructor's year, or TELTANORClass.UserYear when that was empty; SaveData sends
    ''' it through getFullYear.
    ''' </summary>
    Private _Year As String = ""
    ''' <summary>
    ''' True switches the form to reference entry: no file picker, a single "URL" file type, and the
    ''' txtURL text as the payload.
    ''' </summary>
    Private _URLMode As Boolean = False

    ''' <summary>
    ''' Raised by SaveData only when AttachemntUpdated returns True, just before the form closes;
    ''' failed uploads never raise it.
    ''' </summary>
    Public Event AttachmentAdded()

    'Data structure for the uploaded file
    Private _holdUploadFileData As New AttachmentObjects.AttachmentsUploadFileData

#End Region

#Region "Member Properties"

    ''' <summary>
    ''' Mode drives the status strip layout. Assigning it also re-evaluates which Save/Import
    ''' controls are enabled.
    ''' </summary>
    Public Property Mode() As DATA_FORM_MODE
        Get
            Return _Mode
        End Get
        Set(ByVal value As DATA_FORM_MODE)
            _Mode = value
            ' Before Load has created _SSManager this call throws on Nothing. The empty Catch
            ' swallows that, so the new mode is still stored and the field refresh below still
            ' runs.
            Try
                ' adjust the status bar
                _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.mDEFAULT, Mode)

            Catch ex As Exception
            Finally
            End Try
            ' Runs on every assignment while _InitialLoad keeps its initial False value.
            If Not _InitialLoad Then
                EnableDisableFields()
            End If
        End Set
    End Property

#End Region

#Region "Sub new"

    ''' <summary>
    ''' Leaves every context field at its initializer: _Key, _District and _Year stay empty and
    ''' _URLMode stays False, so the form opens in file mode.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Only stores the context. The dropdowns, status strip and file picker all wait for Load,
    ''' because they need the form's controls to be ready.
    ''' </summary>
    Public Sub New(ByVal pDistrict As String, ByVal pYear As String, ByVal pAppID As IAttachService.AttachmentAppID, ByVal pDocType As IAttachService.AttachmentDocType, ByVal pKey As String, ByVal pURLMode As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoFOLDER24")
        ' Copied as given, with no check for an empty value.
        _District = pDistrict
        ' An empty year falls back to TELTANORClass.UserYear.
        If pYear = "" Then
            _Year = TELTANORClass.UserYear
        Else
            _Year = pYear
        End If
        _AppId = pAppID
        _DocType = pDocType
        _Key = pKey
        _URLMode = pURLMode
    End Sub

#End Region

#Region "Form/Control events handlers"

    Private Sub frmUploadFile_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub
    ''' <summary>
    ''' The order matters. The dropdowns must exist before ImportFile reads cboDocType.SelectedValue
    ''' for its size checks. _SSManager must exist before any Mode assignment can reach the status
    ''' strip.
    ''' </summary>
    Private Sub frmUploadFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Initialize form
        SetupIcons()
        ' Fills both combos from _URLMode, _AppId and _DocType, so the constructor values must
        ' already be set.
        LoadDropdowns()
        GetFormCaption(_AppId, Me, _District, _Year)

        'Initialize form status bar
        _SSManager = New TELTANORStatusStripManager(Me)
        ' Same layout the Mode setter applies, but here _SSManager is already set, so it takes
        ' effect.
        _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.mDEFAULT, Mode)

        'load saved form size
        LoadSettings()

        ' Sets the initial button state: _holdFileString is still empty here, so Save starts
        ' disabled.
        EnableDisableFields()
        'Get file
        If _URLMode Then
            ' URL mode relabels the form for a reference and shows the text box in place of the
            ' file name label. Save becomes enabled once txtURL_TextChanged puts non-blank text
            ' into _holdFileString.
            Me.lblFile.Text = "Reference :"
            Me.lblType.Text = "Reference Type:"
            Me.lblFileName.Visible = False
            Me.txtURL.Visible = True
            ' Matches the single "URL" row that LoadDropdowns adds in URL mode.
            cboFileType.SelectedValue = "URL"
        Else
            Me.txtURL.Visible = False
            Me.lblFileName.Visible = True
            ' Opens the picker immediately. If the user cancels, the form stays open with nothing
            ' held and Save disabled.
            ImportFile()
        End If
    End Sub

    ''' <summary>
    ''' Persists the form layout on every close, including the close after a successful upload.
    ''' </summary>
    Private Sub frmUploadFile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'save form size
        SaveSettings()
    End Sub
    ''' <summary>
    ''' Bound to both the menu item and the toolbar button, so either one starts the same upload.
    ''' </summary>
    Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click, tsbSave.Click
        SaveData()
    End Sub
    ''' <summary>
    ''' Re-importing clears any previously held file first, so a cancelled second pick leaves
    ''' nothing to save.
    ''' </summary>
    Private Sub tsmImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbImport.Click, mnuImport.Click
        ImportFile()
    End Sub
    Private Sub tsmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click, tsbClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' In URL mode the typed text is the payload itself. Each keystroke updates _holdFileString and
    ''' re-checks whether Save is allowed.
    ''' </summary>
    Private Sub txtURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtURL.TextChanged
        _holdFileString = txtURL.Text.ToString
        EnableDisableFields()
    End Sub

#End Region

#Region "Private functions"

    ''' <summary>
    ''' Builds two in-memory Value/Description tables and binds them to the combos. Each table sits
    ''' in its own Try, so a failure in the first does not stop the document-type list. The Value
    ''' strings become the FileType and DocumentType sent by SaveData.
    ''' </summary>
    Private Sub LoadDropdowns()
        Try
            Dim hDataTable1 As New DataTable("holdDataSet")
            hDataTable1.Columns.Add("Value", System.Type.GetType("System.String"))
            hDataTable1.Columns.Add("Description", System.Type.GetType("System.String"))
            Dim hContactRow1 As DataRow
            ' URL mode offers only the "URL" type. File mode offers a blank entry plus the
            ' extensions that the picker filter accepts.
            If _URLMode Then
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "URL"
                hContactRow1.Item("Description") = "URL"
                hDataTable1.Rows.Add(hContactRow1)
            Else
                hContactRow1 = hDataTable1.NewRow
                ' The single-space row lets the combo start with no type chosen; ImportFile later
                ' selects the picked file's extension.
                hContactRow1.Item("Value") = " "
                hContactRow1.Item("Description") = " "
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "PDF"
                hContactRow1.Item("Description") = "PDF"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "JPG"
                hContactRow1.Item("Description") = "JPG"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "XLS"
                hContactRow1.Item("Description") = "XLS"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "XLSX"
                hContactRow1.Item("Description") = "XLSX"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "DOC"
                hContactRow1.Item("Description") = "DOC"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "DOCX"
                hContactRow1.Item("Description") = "DOCX"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "TIF"
                hContactRow1.Item("Description") = "TIF"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "TXT"
                hContactRow1.Item("Description") = "TXT"
                hDataTable1.Rows.Add(hContactRow1)
            End If

            Dim hSortField As String = "Description"
            Dim hSortDirection As String = " ASC"
            Dim hSortString As String = "{0} {1}"
            ' String.Format produces "Description  ASC". The combo binds through the table's
            ' DefaultView, so the list appears sorted by Description.
            hDataTable1.DefaultView.Sort = String.Format(hSortString, hSortField, hSortDirection)
            cboFileType.DataSource = hDataTable1
            cboFileType.DisplayMember = "Description"
            cboFileType.ValueMember = "Value"
            ' In URL mode there is no " " row; Load sets "URL" afterwards.
            cboFileType.SelectedValue = " "
        Catch ex As Exception

        End Try

        ' Each document-type row's Value is a code that ImportFile's size-limit Select Case
        ' matches, so a new row needs a matching case there to get a size check.
        Try
            Dim hDataTable1 As New DataTable("holdDataSet")
            hDataTable1.Columns.Add("Value", System.Type.GetType("System.String"))
            hDataTable1.Columns.Add("Description", System.Type.GetType("System.String"))
            Dim hContactRow1 As DataRow

            ' Accounts payable, inventory, general ledger and HR add exactly one row, chosen by
            ' _DocType. A doc type that matches no branch leaves the table empty and the combo
            ' without a selection.
            If _AppId = IAttachService.AttachmentAppID.mAcctsPayable Then
                If _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyRequisitions Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "REQ"
                    hContactRow1.Item("Description") = "REQ    - Requisition"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyVouchers Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "PO"
                    hContactRow1.Item("Description") = "PO     - Purchase Order"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyVendors Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "PM"
                    hContactRow1.Item("Description") = "PM     - Payment"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyCreditMemo Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "CM"
                    hContactRow1.Item("Description") = "CM     - Credit Memos"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyLiabilities Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "LB"
                    hContactRow1.Item("Description") = "LB     - Liabilities"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyPayablesPayments Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "CL"
                    hContactRow1.Item("Description") = "CL     - Payables Payments"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyPayVouchers Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "PV"
                    hContactRow1.Item("Description") = "PV     - Pay Vouchers"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyRevolvingCash Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "RC"
                    hContactRow1.Item("Description") = "RC     - Revolving Cash"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlySetupPayables Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "EP"
                    hContactRow1.Item("Description") = "EP     - Set Up Payables"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyTravClaims Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "TC"
                    hContactRow1.Item("Description") = "TC     - Travel Claims"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mAcctsPayable_OnlyAPBatch Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "BA"
                    hContactRow1.Item("Description") = "BA - AP Batch"
                    hDataTable1.Rows.Add(hContactRow1)
                End If
            ElseIf _AppId = IAttachService.AttachmentAppID.mAcctsRec Then
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "CNTRCT"
                hContactRow1.Item("Description") = "CNTRCT - Contract"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "OTHER"
                hContactRow1.Item("Description") = "OTHER  - Other"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "W9"
                hContactRow1.Item("Description") = "W9     - W9"
                hDataTable1.Rows.Add(hContactRow1)
            ElseIf _AppId = IAttachService.AttachmentAppID.mFA Then
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "FA"
                hContactRow1.Item("Description") = "FA - Fixed Assets"
                hDataTable1.Rows.Add(hContactRow1)
            ElseIf _AppId = IAttachService.AttachmentAppID.mInv Then
                If _DocType = IAttachService.AttachmentDocType.mInv_OnlyAdjustment Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "SA"
                    hContactRow1.Item("Description") = "SA    - Adjustments"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mInv_OnlyBackIssue Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "BI"
                    hContactRow1.Item("Description") = "BI     - Back Issues"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mInv_OnlyBackOrder Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "BO"
                    hContactRow1.Item("Description") = "BO     - Backorders"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mInv_OnlyCancelledIssue Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "CI"
                    hContactRow1.Item("Description") = "CI     - Cancelled Issues"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mInv_OnlyCredit Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "CR"
                    hContactRow1.Item("Description") = "CR     - Credits"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mInv_OnlyIssue Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "IS"
                    hContactRow1.Item("Description") = "IS     - Issues"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mInv_OnlySales Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "SO"
                    hContactRow1.Item("Description") = "SO     - Orders"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mInv_OnlyReceipts Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "SR"
                    hContactRow1.Item("Description") = "SR     - Receipts"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mInv_OnlyStockItem Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "SK"
                    hContactRow1.Item("Description") = "SK     - Stock Items"
                    hDataTable1.Rows.Add(hContactRow1)
                End If
            ElseIf _AppId = IAttachService.AttachmentAppID.mGL Then
                If _DocType = IAttachService.AttachmentDocType.mGL_OnlyDepositCash Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "DC"
                    hContactRow1.Item("Description") = "DC    - Cash Deposits"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mGL_OnlyJournalEntries Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "JE"
                    hContactRow1.Item("Description") = "JE     - Journal Entries"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mGL_OnlyCashXFers_TF Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "TF"
                    hContactRow1.Item("Description") = "TF     - Cash XFers(TF)"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mGL_OnlyCashXFers_TV Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "TV"
                    hContactRow1.Item("Description") = "TV     - Cash XFers(TV)"
                    hDataTable1.Rows.Add(hContactRow1)
                End If
            ElseIf _AppId = IAttachService.AttachmentAppID.mPayroll Then
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "TP"
                hContactRow1.Item("Description") = "TP - Payroll Transfers"
                hDataTable1.Rows.Add(hContactRow1)
                hContactRow1 = hDataTable1.NewRow
                hContactRow1.Item("Value") = "TQ"
                hContactRow1.Item("Description") = "TQ - Payroll Transfers(X Fund)"
                hDataTable1.Rows.Add(hContactRow1)
            ElseIf _AppId = IAttachService.AttachmentAppID.mHR Then
                ' HR uses numeric codes rather than letters; ImportFile checks all three against a
                ' single shared HR limit.
                If _DocType = IAttachService.AttachmentDocType.mHR_NewPosition Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "001001"
                    hContactRow1.Item("Description") = "HR - New Position"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mHR_Replacement Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "001002"
                    hContactRow1.Item("Description") = "HR - Replacement"
                    hDataTable1.Rows.Add(hContactRow1)
                ElseIf _DocType = IAttachService.AttachmentDocType.mHR_ExtraTime Then
                    hContactRow1 = hDataTable1.NewRow
                    hContactRow1.Item("Value") = "001003"
                    hContactRow1.Item("Description") = "HR - Extra Time"
                    hDataTable1.Rows.Add(hContactRow1)
                End If
            End If

            Dim hSortField As String = "Description"
            Dim hSortDirection As String = " ASC"
            Dim hSortString As String = "{0} {1}"
            ' A sort failure is swallowed here so the binding below still happens.
            Try
                hDataTable1.DefaultView.Sort = String.Format(hSortString, hSortField, hSortDirection)
            Catch ex As Exception
            End Try
            cboDocType.DataSource = hDataTable1
            cboDocType.DisplayMember = "Description"
            cboDocType.ValueMember = "Value"
            ' The accounts-receivable contracts case is chosen explicitly. Every other case relies
            ' on GetDocTypeCode returning one of the Value codes added above.
            If _AppId = IAttachService.AttachmentAppID.mAcctsRec AndAlso _DocType = IAttachService.AttachmentDocType.mAcctsRec_OnlyContracts Then
                cboDocType.SelectedValue = "CNTRCT"
            Else
                cboDocType.SelectedValue = GetDocTypeCode(_DocType)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Stored under an empty key; LoadSettings reads the same empty key back.
    ''' </summary>
    Private Sub SaveSettings()
        SaveCustomSettings.SaveFormSettings(Me, "")
    End Sub
    ''' <summary>
    ''' Called in Load after the status strip exists, restoring what SaveSettings stored at the last
    ''' close.
    ''' </summary>
    Private Sub LoadSettings()
        SaveCustomSettings.LoadFormSettings(Me, 626, 298, "")
    End Sub
    ''' <summary>
    ''' Resets the held payload and labels, lets the user pick one file, and rejects it if it
    ''' exceeds the configured limit for the current app and document type. Otherwise it reads the
    ''' whole file into _holdFileString and derives the file type and description from its path.
    ''' Every exit path ends at EnableDisableFields, so Save always reflects the outcome.
    ''' </summary>
    Private Sub ImportFile()

        Try
            lblFile.Text = "File :"
            lblFileName.Text = ""
            lblType.Text = "Document Type:"
            ' Cleared before the dialog opens. Cancelling or a rejected size therefore leaves an
            ' empty payload, and Save ends up disabled.
            _holdFileString = ""
            With OpenFileDialog1
                .CheckFileExists = True
                .ShowReadOnly = False
                .Multiselect = False
                ' Restricts the picker to the same extensions the file-type combo offers, so a
                ' picked file's extension normally matches a combo row.
                .Filter = "Select File|*.DOC;*.DOCX;*.JPG;*.PDF;*.TIF;*.TXT;*.XLS;*.XLSX"
                .FilterIndex = 2
                .FileName = ""

                If .ShowDialog = Windows.Forms.DialogResult.OK Then

                    ' Exit Try inside this Using leaves the block, which disposes the stream, and
                    ' skips the read. Control then goes straight to EnableDisableFields.
                    Using hStream As Stream = .OpenFile
                    Select Case _AppId
                        Case IAttachService.AttachmentAppID.mAcctsPayable
                            ' When no document type is selected, SelectedValue is Nothing and this
                            ' ToString throws. The outer Catch then ends the import with nothing
                            ' held.
                            Select Case cboDocType.SelectedValue.ToString.Trim
                                Case "REQ"
                                    ' A limit applies only when its Limited flag is set, and only
                                    ' a length strictly greater than the size fails. With a limit
                                    ' of 1000, a 1000-byte file passes and a 1001-byte file is
                                    ' rejected.
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.RQFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.RQFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "PM"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.PMFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.PMFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "PO"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.POFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.POFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "RC"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.RCFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.RCFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "CL"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CLFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CLFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "EP"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.EPFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.EPFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "CM"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CMFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CMFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "LB"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.LBFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.LBFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "PV"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.PVFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.PVFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "TC"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CLFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CLFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "BA"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.BAFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.BAFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                            End Select
                        ' Accounts receivable uses one limit for all three of its document types.
                        Case IAttachService.AttachmentAppID.mAcctsRec
                            If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.VNFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.VNFileSize Then
                                MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                Exit Try
                            End If
                        ' Fixed assets likewise has a single limit.
                        Case IAttachService.AttachmentAppID.mFA
                            If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.FAFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.FAFileSize Then
                                MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                Exit Try
                            End If
                        Case IAttachService.AttachmentAppID.mInv
                            Select Case cboDocType.SelectedValue.ToString.Trim
                                Case "SA"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.SAFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.SAFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "BI"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.BIFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.BIFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "BO"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.BOFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.BOFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "CI"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CIFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CIFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "CR"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CRFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.CRFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "IS"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.ISFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.ISFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "SO"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.SOFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.SOFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "SR"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.SRFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.SRFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "SK"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.SKFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.SKFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If

                            End Select
                        Case IAttachService.AttachmentAppID.mGL
                            ' Same lookup as in the other branches, held in a local before the
                            ' Select.
                            Dim hDocType As String = cboDocType.SelectedValue.ToString.Trim
                            Select Case hDocType
                                Case "DC"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.DCFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.DCFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "JE"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.JEFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.JEFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "TF"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.TFFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.TFFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "TV"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.TVFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.TVFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                            End Select

                        Case IAttachService.AttachmentAppID.mPayroll
                            Select Case cboDocType.SelectedValue.ToString.Trim
                                Case "TP"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.TPFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.TPFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                                Case "TQ"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.TQFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.TQFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                            End Select
                        ' All three HR codes share the single HR limit. An unlisted code, like any
                        ' code not matched in the cases above, gets no size check.
                        Case IAttachService.AttachmentAppID.mHR
                            Select Case cboDocType.SelectedValue.ToString.Trim
                                Case "001001", "001002", "001003"
                                    If ZalnoLor.UserSecurityManager.USERSEC_ATTFS.HRFileSizeLimited AndAlso hStream.Length > ZalnoLor.UserSecurityManager.USERSEC_ATTFS.HRFileSize Then
                                        MsgBox("The file length exceeds the maximum allowed size.", vbOKOnly, "Upload Attachment")
                                        Exit Try
                                    End If
                            End Select
                    End Select

                    Dim hBinFile As Byte()
                    ' Sizes the buffer to the stream length: a 1000-byte file gets indices 0 to
                    ' 999, and a 0-byte file gets an empty array.
                    ReDim hBinFile(0 To (hStream.Length - 1))
                    hStream.Read(hBinFile, 0, hStream.Length)
                    hStream.Close()
                    ' The uploaded form of the file is this string, not the raw bytes; SaveData
                    ' sends it as FileAsString.
                    _holdFileString = ByteArrayToString(hBinFile)

                    Dim hFileName As String
                    hFileName = .FileName
                    lblFileName.Text = .FileName
                    ' LastIndexOf is zero-based, so adding 1 gives the dot's one-based position
                    ' for Mid$. For "C:\docs\report.pdf" the dot is at index 14, so the pointer is
                    ' 15 and Mid$(name, 16, 18 - 15) yields "pdf".
                    Dim hFileTypePtr As Integer = hFileName.LastIndexOf(".") + 1
                    Dim hFileType As String = Mid$(hFileName, hFileTypePtr + 1, Len(hFileName) - hFileTypePtr).Trim
                    ' Upper-casing turns "pdf" into "PDF", matching a Value in the file-type
                    ' combo.
                    cboFileType.SelectedValue = hFileType.ToUpper
                    ' Same arithmetic for the last backslash. For "C:\docs\report.pdf" the pointer
                    ' is 8 and Mid$(name, 9, 10) gives "report.pdf", which becomes the default
                    ' description.
                    Dim hFileNamePtr As Integer = hFileName.LastIndexOf("\") + 1
                    Dim hFileNameTrunc As String = Mid$(hFileName, hFileNamePtr + 1, Len(hFileName) - hFileNamePtr).Trim
                    txtDesc.Text = hFileNameTrunc
                    End Using

                End If
            End With
        Catch ex As Exception
        End Try
        ' Runs after both success and failure, enabling Save only if a non-blank payload is now
        ' held.
        EnableDisableFields()
    End Sub
    '****************************************************************************
    'Private Sub SaveData()
    '
    'summary: upload the held file or reference with its description, through AttachemntUpdated
    '****************************************************************************
    Private Sub SaveData()
        Try
            ' A blank or all-space description stops the upload before anything is sent. The text
            ' itself is sent untrimmed.
            If txtDesc.Text.Trim = "" Then
                MsgBox("A description must be entered.", MsgBoxStyle.OkOnly, "Upload File")
                Exit Sub
            End If
            ' Disables the whole form while the server calls run, so no second save can start. The
            ' Finally below re-enables it on every path.
            Me.Enabled = False
            ' A fresh object for each attempt, so nothing from a failed earlier save carries over.
            _holdUploadFileData = New AttachmentObjects.AttachmentsUploadFileData
            With _holdUploadFileData
                .District = _District
                .Year = getFullYear(_Year)
                .AppID = GetAppIDCode(_AppId)
                ' Falls back to GetDocTypeCode(_DocType) when the combo has no selected value, for
                ' example when the document-type table came out empty.
                .DocumentType = Convert.ToString(If(cboDocType.SelectedValue, GetDocTypeCode(_DocType))).Trim
                .Key = _Key
                .Description = txtDesc.Text
                .FileType = Convert.ToString(cboFileType.SelectedValue).Trim
                .FileAsString = _holdFileString
            End With
            ' Success raises AttachmentAdded and closes the form. Failure shows whatever
            ' DBErrorMessage the last server reply carried and leaves the form open for another
            ' try.
            If AttachemntUpdated() Then
                RaiseEvent AttachmentAdded()
                Me.Enabled = True
                Me.Close()
            Else
                Me.Enabled = True
                MsgBox(_holdUploadFileData.DBErrorMessage, MsgBoxStyle.OkOnly, "Upload File")
            End If
        Catch ex As Exception
        Finally
            Me.Enabled = True
        End Try
    End Sub
    Private Sub DisplayStatus(ByVal msg As String)
        setStatusMessage(Me, msg)
    End Sub
    ''' <summary>
    ''' Save is allowed only while a non-blank payload is held. URL mode hides Import and relabels
    ''' Save, since there is no file to pick.
    ''' </summary>
    Private Sub EnableDisableFields()
        If _holdFileString.Trim = "" Then
            mnuSave.Enabled = False
            tsbSave.Enabled = False
        Else
            mnuSave.Enabled = True
            tsbSave.Enabled = True
        End If
        If _URLMode Then
            mnuImport.Visible = False
            tsbImport.Visible = False
            mnuSave.Text = "Attach Reference"
            tsbSave.Text = "Attach Reference"
        Else
            mnuImport.Visible = True
            tsbImport.Visible = True
            mnuSave.Text = "Upload File"
            tsbSave.Text = "Upload File"
        End If
    End Sub
    Private Sub SetupIcons()
        mnuClose.ToolTipText = "Close this Form"
        mnuClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        mnuImport.ToolTipText = "Select File to Upload"
        mnuImport.Image = TELTANORGlobal.GetTELTANORIcon("icoQUICKADD24").ToBitmap
        mnuSave.ToolTipText = "Upload File"
        mnuSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
        tsbImport.ToolTipText = "Select File to Upload"
        tsbImport.Image = TELTANORGlobal.GetTELTANORIcon("icoQUICKADD24").ToBitmap
        tsbClose.ToolTipText = "Close [F12]"
        tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        tsbSave.ToolTipText = "Upload File [F9]"
        tsbSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
    End Sub
    ''' <summary>
    ''' Percent goes straight into the progress bar's Value, so callers must keep it within the
    ''' bar's range. The flag only toggles visibility.
    ''' </summary>
    Private Sub UpdateProgressBar(ByVal Percent As Integer, ByVal ProgressBarOn As Boolean)

        If ProgressBarOn Then
            _SSManager.ProgressbarPanel.Visible = True
        Else
            _SSManager.ProgressbarPanel.Visible = False
        End If
        _SSManager.ProgressbarPanel.Value = Percent

    End Sub

#End Region

#Region "Web Service calls"
    ''' <summary>
    ''' Runs the server protocol in three phases on _holdUploadFileData. A clear call comes first.
    ''' Update calls follow, each carrying up to 50 fixed-width records taken from RecordAsArray. A
    ''' close call ends the sequence. Any phase returning False stops the sequence and returns
    ''' False. An exception also ends it with False.
    ''' </summary>
    Friend Function AttachemntUpdated() As Boolean
        Try
            'Prepare header info
            _holdUploadFileData.Mode = AttachmentObjects.AttachmentsUploadFileData.UpdateMode.mModeClear
            ' After this call _holdUploadFileData is the object the server returned, so the
            ' RecordAsArray read below comes from that reply.
            If Not UpdateAttachments() Then Return False

            'Start monitor clock
            Dim hChrono As New Stopwatch
            hChrono.Start()

            'First send lines
            DisplayStatus("Sending File...")
            UpdateProgressBar(0, True)

            ' Every batch sent in the loop below goes out in update mode.
            _holdUploadFileData.Mode = AttachmentObjects.AttachmentsUploadFileData.UpdateMode.mModeUpdate
            'Send lines
            Dim hArray As String() = _holdUploadFileData.RecordAsArray
            Dim hTransactionSize As Long = 0
            ' Total characters across all records, reported as the size in the final message. If
            ' RecordAsArray is Nothing this stays 0 and the UBound call below throws, which the
            ' Catch turns into False.
            If Not hArray Is Nothing Then hTransactionSize = Join(hArray, "").Length
            _holdUploadFileData.RecordCount = 0
            _holdUploadFileData.RecordValue = ""
            For i As Integer = 0 To UBound(hArray)
                _holdUploadFileData.RecordCount += 1
                ' Each record is framed as a 4-digit zero-padded length followed by its text
                ' padded to 128 characters, filling a fixed 132-character slot. A 100-character
                ' record becomes "0100", then the text, then 28 spaces.
                Dim hRecordslug As String = Len(hArray(i)).ToString.PadLeft(4, "0")
                Dim hRecordValue As String = ""
                hRecordValue = hRecordValue.PadRight(132, " ")
                Mid$(hRecordValue, 1, 4) = hRecordslug
                Mid$(hRecordValue, 5, 128) = hArray(i).PadRight(128, " ")
                _holdUploadFileData.RecordValue &= hRecordValue

                ' Sends a batch after every 50 records and resets the buffer.
                If _holdUploadFileData.RecordCount = 50 Then
                    'Display progress bar
                    Dim MyPercent As Integer = ((i / UBound(hArray)) * 100)
                    UpdateProgressBar(MyPercent, True)
                    If Not UpdateAttachments() Then Return False
                    _holdUploadFileData.RecordCount = 0
                    _holdUploadFileData.RecordValue = ""
                End If
            Next
            'Send last batch
            If _holdUploadFileData.RecordValue.Trim <> "" Then
                If Not UpdateAttachments() Then Return False
            End If

            DisplayStatus("File sent. Waiting for server confirmation...")
            UpdateProgressBar(0, False)
            'Finally close batch
            _holdUploadFileData.Mode = AttachmentObjects.AttachmentsUploadFileData.UpdateMode.mModeClose
            ' The close call finishes the upload on the server. FileNumber in the message below is
            ' read from the object this call returns.
            If Not UpdateAttachments() Then Return False

            'Stop monitor clock
            hChrono.Stop()

            ' The elapsed time covers the update and close phases, since the clock starts after
            ' the clear call.
            Dim hTimeElapsed As String = GetTimeElapsedFromMilliSeconds(hChrono.ElapsedMilliseconds)
            hChrono.Reset()
            Dim hSizeSent As String = GetFileSizeString(hTransactionSize)

            'Clear status bar
            UpdateProgressBar(0, False)
            DisplayStatus("")

            Dim hMessage As String = "Attachment was added. DOC ID: " & _holdUploadFileData.FileNumber & vbCrLf
            hMessage &= "Size: " & hSizeSent & " Time taken: " & hTimeElapsed
            MsgBox(hMessage, vbOKOnly, "Upload Attachment")

        Catch ex As Exception
            ' Exceptions from the calls or the framing end the sequence with False. SaveData then
            ' shows DBErrorMessage from the last stored reply.
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Clears the previous error text, then replaces the whole _holdUploadFileData with the
    ''' service's reply. Later steps therefore read and modify the returned object. HadDBError on
    ''' that reply decides the result.
    ''' </summary>
    Friend Function UpdateAttachments() As Boolean

        _holdUploadFileData.DBErrorMessage = ""
        _holdUploadFileData = ServiceProxy.UpdateFileCommand(_holdUploadFileData)
        If _holdUploadFileData.HadDBError Then
            Return False
        Else
            Return True
        End If

    End Function

#End Region

End Class
