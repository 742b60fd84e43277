Imports LorroZo.ConstantsAndStructures.TELTANOREnumerations

Namespace Global.LorroZo.TELTANORNetBase

    Public Enum TELTANORStatusStripMode
        ''' <summary>Every panel asked for, the form's mode included.</summary>
        mDEFAULT
        ''' <summary>The panels asked for, but not the form's mode.</summary>
        NODISPLAY
        ''' <summary>Only the message panel and the progress bar.</summary>
        SIMPLE_MESSAGE_PANEL
    End Enum

    ''' <summary>
    ''' Puts a status strip at the bottom of a form: the message that setStatusMessage writes, the
    ''' progress bar that a form drives through ProgressbarPanel, and the user's district, year and
    ''' name, the form's mode, the date, the time and the program's version.
    ''' </summary>
    Public Class TELTANORStatusStripManager

        Private Const STRIP_NAME As String = "TELTANORStatusStrip"
        Private Const MESSAGE_PANEL As String = "MessagePanel"

        Private ReadOnly _strip As New StatusStrip With {.Name = STRIP_NAME, .ShowItemToolTips = True}
        Private ReadOnly _message As New ToolStripStatusLabel With {.Name = MESSAGE_PANEL, .Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly _progressbar As New ToolStripProgressBar With {.Visible = False}

        Public Sub New(ByVal theForm As Form)
            _strip.Items.Add(_message)
            _strip.Items.Add(_progressbar)
            theForm.Controls.Add(_strip)
        End Sub

        Public ReadOnly Property ProgressbarPanel As ToolStripProgressBar
            Get
                Return _progressbar
            End Get
        End Property

        Public Sub SetUpStatusStrips(ByVal showMessage As Boolean, ByVal showDistrict As Boolean, ByVal showYear As Boolean, ByVal showUser As Boolean,
                                     ByVal showProgressbar As Boolean, ByVal showMode As Boolean, ByVal showDate As Boolean, ByVal showTime As Boolean,
                                     ByVal showVersion As Boolean, Optional ByVal stripMode As TELTANORStatusStripMode = TELTANORStatusStripMode.mDEFAULT,
                                     Optional ByVal formMode As DATA_FORM_MODE = DATA_FORM_MODE.View)
            Do While _strip.Items.Count > 2
                _strip.Items.RemoveAt(2)
            Loop
            _message.Visible = showMessage
            _progressbar.Visible = showProgressbar
            If stripMode = TELTANORStatusStripMode.SIMPLE_MESSAGE_PANEL Then Exit Sub
            Dim version = GetType(TELTANORStatusStripManager).Assembly.GetName().Version
            Dim panels = {
                (showDistrict, "Dist " & TELTANORClass.UserDiNo.ToString("000")),
                (showYear, "FY " & TELTANORClass.UserYear),
                (showUser, Environment.UserName),
                (showMode AndAlso stripMode = TELTANORStatusStripMode.mDEFAULT, formMode.ToString()),
                (showDate, Today.ToShortDateString()),
                (showTime, Now.ToShortTimeString()),
                (showVersion, "v" & version.ToString())}
            For Each panel In panels
                If panel.Item1 Then _strip.Items.Add(New ToolStripStatusLabel(panel.Item2) With {.BorderSides = ToolStripStatusLabelBorderSides.Left})
            Next
        End Sub

        ''' <summary>
        ''' Writes the message on the form's status strip; a form without one is left as it is.
        ''' </summary>
        Public Shared Sub setStatusMessage(ByVal theForm As Form, ByVal theMessage As String)
            Dim strip = TryCast(theForm.Controls(STRIP_NAME), StatusStrip)
            If strip Is Nothing Then Exit Sub
            strip.Items(MESSAGE_PANEL).Text = theMessage
            strip.Refresh()
        End Sub

    End Class

End Namespace
