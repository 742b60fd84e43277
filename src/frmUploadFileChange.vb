' Lets a user change an existing URL-type attachment reference and its description. The
' constructor stores the district, document number, type, description, year and application ID.
' Load then sets up the form and fetches the stored reference through ServiceProxy. Edits to the
' reference or description mark the form dirty, and only that enables Save. A successful UpdateURL
' raises AttachmentAdded and closes the form, while service errors appear on the status strip and
' in a message box.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.ConstantsAndStructures
Imports LorroZo.GUI.Controls
Imports LorroZo.ConstantsAndStructures.TELTANOREnumerations
Imports AttachmentObjects
Imports System.ComponentModel

Public Class frmUploadFileChange
    ''' <summary>
    ''' Raised only after UpdateURL returns True, just before the form closes, so subscribers learn
    ''' that the stored reference and description were changed.
    ''' </summary>
    Public Event AttachmentAdded()
    ''' <summary>
    ''' Created in the Load handler, so it is Nothing until the form has loaded.
    ''' </summary>
    Private _SSManager As TELTANORStatusStripManager   'Class used to manage StatusStrip
    ''' <summary>
    ''' While this stays False, each assignment to Mode also refreshes the Save buttons through
    ''' EnableDisableFields.
    ''' </summary>
    Private _InitialLoad As Boolean = False
    Private _Mode As DATA_FORM_MODE       'Holds form data state
    ''' <summary>
    ''' Request object for RetrieveFile, which replaces it with the object the proxy returns, so
    ''' results must be read from this field after the call.
    ''' </summary>
    Private _holdRetrieveFileData As New AttachmentsRetrieveFileData
    Private _holdUpdateURLData As New AttachmentsUpdateURLData
    ''' <summary>
    ''' True once the user edits the reference or description, and the only condition that enables
    ''' Save.
    ''' </summary>
    Private _booDirty As Boolean = False
    Private _FileNumber As String = ""
    Private _District As String = ""
    Private _DocNum As String = ""
    Private _DocType As String = ""
    Private _Desc As String = ""
    Private _AppId As IAttachService.AttachmentAppID
    Private _Year As String = ""

    ''' <summary>
    ''' Only stores the identifying values; nothing is fetched until the Load event runs LoadData.
    ''' </summary>
    Public Sub New(ByVal pDistrict As String, ByVal pDocNum As String, ByVal pDocType As String, ByVal pDesc As String, ByVal pYear As String, ByVal pAppID As IAttachService.AttachmentAppID)
        ' Required for Windows Form Designer support
        InitializeComponent()
        Me.Icon = TELTANORGlobal.GetTELTANORIcon("icoFOLDER24")
        _District = pDistrict
        _DocNum = pDocNum
        _DocType = pDocType
        _Desc = pDesc
        _Year = pYear
        _AppId = pAppID
    End Sub
    '****************************************************************************
    'Property Mode
    '
    'input none
    'output the current mode of the form
    '
    'summary: properties to provide access to the current form mode
    Public Property Mode() As DATA_FORM_MODE
        Get
            Return (_Mode)
        End Get
        Set(ByVal value As DATA_FORM_MODE)
            '**StandardCode
            _Mode = value

            ' Any failure here is ignored; before Load creates _SSManager the call fails on
            ' Nothing and Mode is still stored.
            Try
                _SSManager.SetUpStatusStrips( _
                    True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.SIMPLE_MESSAGE_PANEL, Mode)
            Catch ex As Exception

            End Try
            If _InitialLoad = False Then
                EnableDisableFields()
            End If
        End Set
    End Property
    '****************************************************************************
    'frmUploadFileChange FormLoad
    '
    'input 
    '    ByVal sender As System.Object
    '    ByVal e As System.EventArgs) 
    'output 
    '    sets up initial form screen and loads dropdowns()
    '
    'summary: form load event
    Private Sub frmUploadFileChange_Load(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles MyBase.Load
        ' Icons and combo data sources are set before the status strip and saved settings, and the
        ' caption is built from the application ID, district and year.
        Call SetupIcons()
        Call LoadDropdowns()
        GetFormCaption(_AppId, Me, _District, _Year)
        'Pass control of StatusStrip object to TELTANORStatusStrip class

        _SSManager = New TELTANORStatusStripManager(Me)
        ' Mode is passed unchanged, so if nothing has set it, this is the enum's default value.
        _SSManager.SetUpStatusStrips( _
                    True, True, True, True, False, True, True, True, True, TELTANORStatusStripMode.SIMPLE_MESSAGE_PANEL, Mode)
        LoadSettings()
        EnableDisableFields()
        ' Locks the form to a URL reference: the file type is fixed to its single "URL" row and
        ' neither combo can be edited.
        With Me
            .lblFile.Text = "Reference :"
            .lblType.Text = "Reference Type:"
            .txtURL.Visible = True
            .cboFileType.SelectedValue = "URL"
            .cboFileType.Editable = False
            .cboDocType.Editable = False
        End With
        ' Runs last so that the TextChanged events raised while fields are filled come after every
        ' other setup step.
        LoadData()
    End Sub
    Private Sub frmUploadFileChange_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Call SaveSettings()
    End Sub

    Private Sub tsbSave_Click(sender As Object, e As EventArgs) Handles mnuSave.Click, tsbSave.Click
        SaveData()
    End Sub

    Private Sub tsmClose_Click(sender As Object, e As EventArgs) Handles tsbClose.Click, mnuClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every text change, including the one LoadData causes, which is why LoadData clears
    ''' the dirty flag afterwards.
    ''' </summary>
    Private Sub txtURL_TextChanged(sender As Object, e As EventArgs) Handles txtURL.TextChanged
        _booDirty = True
        EnableDisableFields()
    End Sub

    Private Sub txtDesc_TextChanged(sender As Object, e As EventArgs) Handles txtDesc.TextChanged
        _booDirty = True
        EnableDisableFields()
    End Sub

    ''' <summary>
    ''' Builds both combo sources as in-memory Value/Description tables; errors in either block are
    ''' swallowed, leaving that combo unbound.
    ''' </summary>
    Private Sub LoadDropdowns()
        Try
            Dim hold As New DataTable("holdDataSet")
            hold.Columns.Add("Value", System.Type.GetType("System.String"))
            hold.Columns.Add("Description", System.Type.GetType("System.String"))
            Dim row As DataRow
            row = hold.NewRow()
            row.Item("Value") = "URL"
            row.Item("Description") = "URL"
            hold.Rows.Add(row)
            Dim xCol As String = "Description"
            Dim xDir As String = " ASC"
            Dim xPattern As String = "{0} {1}"
            ' With the pattern and the leading space in xDir, the sort string becomes "Description
            ' ASC".
            hold.DefaultView.Sort = String.Format(xPattern, xCol, xDir)
            cboFileType.DataSource = hold

            cboFileType.DisplayMember = "Description"
            cboFileType.ValueMember = "Value"
            ' No row has the value " ", so nothing matches; the Load handler selects "URL"
            ' afterwards.
            cboFileType.SelectedValue = " "
        Catch ex As Exception

        End Try
        ' Document types are limited to REQ and PO; LoadData selects the one passed to the
        ' constructor by its value.
        Try
            Dim hold As New DataTable("holdDataSet")
            hold.Columns.Add("Value", System.Type.GetType("System.String"))
            hold.Columns.Add("Description", System.Type.GetType("System.String"))
            Dim row As DataRow
            row = hold.NewRow()
            row.Item("Value") = "REQ"
            row.Item("Description") = "REQ    - Requisition"
            hold.Rows.Add(row)
            row = hold.NewRow()
            row.Item("Value") = "PO"
            row.Item("Description") = "PO     - Purchase Order"
            hold.Rows.Add(row)
            Dim xCol As String = "Description"
            Dim xDir As String = " ASC"
            Dim xPattern As String = "{0} {1}"
            ' Kept in its own Try so a sort failure still lets the table be bound to cboDocType.
            Try
                hold.DefaultView.Sort = String.Format(xPattern, xCol, xDir)
            Catch ex As Exception

            End Try
            cboDocType.DataSource = hold

            cboDocType.DisplayMember = "Description"
            cboDocType.ValueMember = "Value"
        Catch ex As Exception

        End Try
    End Sub

    '****************************************************************************
    'Private Sub SaveSettings()
    '
    'input:none
    'output:none
    '****************************************************************************
    Private Sub SaveSettings()
        SaveCustomSettings.SaveFormSettings(Me, "")
    End Sub
    ''' <summary>
    ''' Fetches the stored reference for the district and document ID; if the service reports an
    ''' error, the message goes to the status strip and the fields stay empty.
    ''' </summary>
    Private Sub LoadData()
        Try
            _holdRetrieveFileData = New AttachmentsRetrieveFileData
            With _holdRetrieveFileData
                .District = _District
                .DocID = _DocNum
                .ShowProgress = False
            End With
            If RetrieveFile(False) Then
                Try
                    ' Setting these fields fires both TextChanged handlers and marks the form
                    ' dirty, so the flag is reset below and Save stays disabled until the user
                    ' edits.
                    Me.txtURL.Text = _holdRetrieveFileData.FileAsString().Trim
                    Me.txtDesc.Text = _Desc
                    Me.cboDocType.SelectedValue = _DocType
                    Me._booDirty = False
                    EnableDisableFields()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
    '****************************************************************************
    'Private Sub LoadSettings()
    '
    'input:none
    'output:none
    '****************************************************************************
    Private Sub LoadSettings()
        SaveCustomSettings.LoadFormSettings(Me, 579, 131, "")
    End Sub
    '****************************************************************************
    'Private Sub SaveData()
    '
    'input:none
    'output:none
    'summary: save attachment reference data from form
    '****************************************************************************
    Private Sub SaveData()
        ' Checks the description before the reference, so with both blank only the description
        ' message is shown and nothing is sent.
        Try
            If Me.txtDesc.Text.Trim = "" Then
                MsgBox("A description must be entered.", MsgBoxStyle.OkOnly, "Upload File")
                Exit Sub
            End If
            If Me.txtURL.Text.Trim = "" Then
                MsgBox("A reference must be entered.", MsgBoxStyle.OkOnly, "Upload File")
                Exit Sub
            End If
            ' The form is disabled during the service call to block a second save; Finally
            ' re-enables it on every path, including exceptions, whose message is shown.
            Me.Enabled = False
            ' A fresh request object is built on every save, so no error state from an earlier
            ' attempt carries over.
            _holdUpdateURLData = New AttachmentsUpdateURLData
            With _holdUpdateURLData
                .DocID = _DocNum
                .Desc = Me.txtDesc.Text.ToString
                .Path = Me.txtURL.Text.ToString
            End With
            ' On success the event is raised before Close, so subscribers run while the form still
            ' exists.
            If UpdateURL() Then
                RaiseEvent AttachmentAdded()
                Me.Enabled = True
                Me.Close()
            Else
                ' The message comes from the object the proxy returned, which UpdateURL stored
                ' back into the field.
                MsgBox(_holdUpdateURLData.DBErrorMessage, MsgBoxStyle.OkOnly, "Change Attachment")
                Me.Enabled = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Change Attachment")
        Finally
            Me.Enabled = True
        End Try
    End Sub
    '****************************************************************************
    'Private Sub DisplayStatus(ByVal msg As String)
    '
    'input:none
    'output:none
    'summary: display messages
    '****************************************************************************
    Private Sub DisplayStatus(ByVal msg As String)
        TELTANORStatusStripManager.setStatusMessage(Me, msg)
    End Sub

    ''' <summary>
    ''' Save is available exactly when the dirty flag is set; both the menu item and the toolbar
    ''' button follow it.
    ''' </summary>
    Private Sub EnableDisableFields()
        If _booDirty Then
            Me.mnuSave.Enabled = True
            Me.tsbSave.Enabled = True
        Else
            Me.mnuSave.Enabled = False
            Me.tsbSave.Enabled = False
        End If
    End Sub
    '****************************************************************************
    'Private Sub SetupIcons() 
    '
    'summary:	initial menu toolstrip setup 
    '****************************************************************************
    Private Sub SetupIcons()
        Me.mnuClose.ToolTipText = "Close this Form"
        Me.mnuClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        Me.mnuSave.ToolTipText = "Save"
        Me.mnuSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
        Me.tsbClose.ToolTipText = "Close [F12]"
        Me.tsbClose.Image = TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        Me.tsbSave.ToolTipText = "Save [F9]"
        Me.tsbSave.Image = TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
    End Sub
    ''' <summary>
    ''' The value is set whether the bar is shown or hidden.
    ''' </summary>
    Private Sub UpdateProgressBar(ByVal Percent As Integer, ByVal ProgressBarOn As Boolean)
        If ProgressBarOn Then
            _SSManager.ProgressbarPanel.Visible = True
        Else
            _SSManager.ProgressbarPanel.Visible = False
        End If
        _SSManager.ProgressbarPanel.Value = Percent
    End Sub
    ''' <summary>
    ''' DisplayProgress is not read; progress display is controlled by the request's ShowProgress
    ''' field, which LoadData sets to False.
    ''' </summary>
    Friend Function RetrieveFile(ByVal DisplayProgress As Boolean) As Boolean
        'retrieves the attachment data from the service
        _holdRetrieveFileData.DBErrorMessage = ""
        _holdRetrieveFileData = ServiceProxy.RetrieveFileCommand(_holdRetrieveFileData)
        If _holdRetrieveFileData.HadDBError = True Then
            DisplayStatus(_holdRetrieveFileData.DBErrorMessage)
        End If
        Return Not _holdRetrieveFileData.HadDBError
    End Function
    ''' <summary>
    ''' Works the same way as RetrieveFile: it clears the old message, stores the returned object
    ''' back into the field, shows any error on the status strip and returns True only when there
    ''' was no database error.
    ''' </summary>
    Friend Function UpdateURL() As Boolean
        _holdUpdateURLData.DBErrorMessage = ""
        _holdUpdateURLData = ServiceProxy.UpdateURLCommand(_holdUpdateURLData)
        If _holdUpdateURLData.HadDBError = True Then
            DisplayStatus(_holdUpdateURLData.DBErrorMessage)
        End If
        Return Not _holdUpdateURLData.HadDBError
    End Function

End Class
