''' <summary>
''' A dialog for editing the description of one stored document and saving it through a service
''' call. The constructor keeps the document id, current description, district, year and application
''' id. Load uses them to build the caption, status strip and text box. Save or Close is blocked
''' while the cursor shows busy. A save rejects blank text, sends an update object to
''' ServiceProxy.UpdateDescCommand and, if no database error comes back, raises DescriptionChanged
''' with the new text and closes. Otherwise it shows the returned error message and stays open.
''' </summary>
Public Class frmUploadChgDesc

#Region "Private Member Data"
    ''' <summary>
    ''' Created only in the Load handler, so it is Nothing before the form loads; the Mode setter
    ''' depends on its Try block for that case.
    ''' </summary>
    Private _SSManager As TELTANORNetBase.TELTANORStatusStripManager
    Private _InitialLoad As Boolean = False
    Private _Mode As ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE
    Private _DocID As String = ""
    Private _Description As String = ""
    ''' <summary>
    ''' Carries txtDesc.Text exactly as typed, without trimming, so surrounding spaces reach the
    ''' listener.
    ''' </summary>
    Public Event DescriptionChanged(ByVal NewDescription As String)
    ''' <summary>
    ''' Rebuilt on each save and then replaced by the object the service returns, so its error
    ''' fields describe the last call.
    ''' </summary>
    Private _holdUpdateDescData As New AttachmentObjects.AttachmentsUpdateDescData
    Private _AppId As IAttachService.AttachmentAppID
    Private _District As String = ""
    Private _Year As String = ""

#End Region

#Region "Constructors"
    Public Sub New()
        'For the developer only
        InitializeComponent()

    End Sub

    Public Sub New(ByVal pDocID As String, ByVal pDesc As String, ByVal pDistrict As String, ByVal pYear As String, ByVal pAppID As IAttachService.AttachmentAppID)

        InitializeComponent()

        Me.Icon = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoFOLDER24")

        _DocID = pDocID
        _Description = pDesc
        _AppId = pAppID

        _District = pDistrict

        _Year = pYear

    End Sub
#End Region

#Region "Public Properties"

    Public Property Mode() As ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE
        Get
            Mode = _Mode
        End Get
        Set(ByVal Value As ConstantsAndStructures.TELTANOREnumerations.DATA_FORM_MODE)
            _Mode = Value
            Try
                ' Reapplies the status strip layout so a mode change after loading shows at once.
                _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, , Mode)
            Catch ex As Exception 'if ss manager not yet created...do nothing
            End Try
        End Set
    End Property

#End Region

#Region "Form Event Handlers"
    Private Sub frmUploadChgDesc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SetupIcons()

            ' The caption comes from the application id plus the district and year given to the
            ' constructor.
            modGlobal.GetFormCaption(_AppId, Me, _District, _Year)

            _SSManager = New TELTANORNetBase.TELTANORStatusStripManager(Me)

            _SSManager.SetUpStatusStrips(True, True, True, True, False, True, True, True, True, , Mode)

            'Load any persisted settings for this form
            LoadSettings()

            ' The text box is filled last, after icons, caption and status strip are set up.
            txtDesc.Text = _Description

        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmUploadChgDesc_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Persist form settings
        SaveSettings()

    End Sub
#End Region

#Region "Events From Any Menu or Toolbar"
    Private Sub tsbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click, tsbSave.Click
        ' The wait cursor doubles as a busy flag: a second click while a save runs returns at
        ' once.
        If Me.Cursor = Cursors.WaitCursor Then Exit Sub 'Don't allow multiple clicks
        'This event is raised when a toolbar or menu save button/option is clicked.
        Try
            Me.Cursor = Cursors.WaitCursor
            SaveData()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub tsmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click, tsbClose.Click
        If Me.Cursor = Cursors.WaitCursor Then Exit Sub 'Don't allow multiple clicks
        'This event is raised when a toolbar or menu close button/option is clicked.
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Closing raises FormClosing, which calls SaveSettings before the form goes away.
            Me.Close()
        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Local Methods"
    Private Sub SaveSettings()

    End Sub
    Private Sub LoadSettings()

    End Sub

    Private Sub SaveData()
        Try
            'Will attempt to save the data in all of the controls on this form or display an appropriate error message.

            If txtDesc.Text.Trim = "" Then
                ' Text such as three spaces trims to an empty string, so it gets this message and
                ' nothing is sent.
                MsgBox("A description must be entered.", MsgBoxStyle.OkOnly, "Upload File")
                Exit Sub
            End If

            ' The form stays disabled during the service call so the text can't change mid-save;
            ' the Finally block re-enables it on every path, including the early exits.
            Me.Enabled = False

            ' A new object per attempt keeps error flags from an earlier failed save from carrying
            ' over.
            _holdUpdateDescData = New AttachmentObjects.AttachmentsUpdateDescData
            With _holdUpdateDescData
                .DocID = _DocID
                .Description = txtDesc.Text
            End With

            If DescriptionUpdated() Then
                'raise description changed event on data row update
                RaiseEvent DescriptionChanged(txtDesc.Text)
                Me.Enabled = True
                ' Closing only after a successful update means listeners already hold the new text
                ' when the dialog ends.
                Me.Close()
            Else
                'Inform user
                Me.Enabled = True
                ' The message is the one the service put on the returned object.
                MsgBox(_holdUpdateDescData.DBErrorMessage, MsgBoxStyle.OkOnly, "Change Description")
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Change Description")
        Finally
            ' ensure form is enabled
            Me.Enabled = True
        End Try
    End Sub


    Private Sub DisplayStatus(ByVal msg As String)
        ' Writes the message to this form's status strip.
        TELTANORNetBase.TELTANORStatusStripManager.setStatusMessage(Me, msg)
    End Sub

    Private Sub SetupIcons()
        Me.mnuClose.ToolTipText = "Close this Form"
        Me.mnuClose.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        Me.mnuSave.ToolTipText = "Upload File"
        Me.mnuSave.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap

        Me.tsbClose.ToolTipText = "Close [F12]"
        Me.tsbClose.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoEXITS24").ToBitmap
        Me.tsbSave.ToolTipText = "Upload File [F9]"
        Me.tsbSave.Image = TELTANORNetBase.TELTANORGlobal.GetTELTANORIcon("icoDISJ24").ToBitmap
    End Sub
#End Region

#Region "Database Functions"

    'Attempt to update the description to the database.
    Private Function DescriptionUpdated() As Boolean

        ' The old message is cleared before the call, but the next line replaces the whole object
        ' with the service's result.
        _holdUpdateDescData.DBErrorMessage = ""

        _holdUpdateDescData = ServiceProxy.UpdateDescCommand(_holdUpdateDescData)
        If _holdUpdateDescData.HadDBError Then
            DisplayStatus(_holdUpdateDescData.DBErrorMessage)
        End If
        ' True only when the returned object reports no database error.
        Return Not _holdUpdateDescData.HadDBError

    End Function

#End Region

End Class
