' Keeps one shared progress window that callers on any thread can show, caption, advance, centre
' and close through shared methods. Methods that use the shared window first recreate it if it is
' missing or disposed, so they work in any order and after a close. Caption and percent updates
' move themselves onto the window's UI thread by re-invoking through a delegate. All shared
' methods swallow their exceptions.
Imports LorroZo.TELTANORNetBase
Public Class frmProgress
    ''' <summary>
    ''' Created when the type initializes. Closing a shown modeless form disposes it, which is why
    ''' the methods check IsDisposed before use.
    ''' </summary>
    Dim Shared frm As New frmProgress

    Public Delegate Sub CaptionUpdater(ByVal theForm As frmProgress, ByVal Caption As String)
    Public Delegate Sub ProgressUpdater(ByVal Percent As Integer)

    Public Shared Sub CenterForm(ByVal frm As frmProgress, ByRef theForm As Form)
        Try
            ' The frame size is outer size minus client size. For example, a Width of 816 with a
            ' client width of 800 gives 16.
            Dim lnBarWidth As Integer = theForm.Width - theForm.ClientSize.Width
            Dim lnBarHeight As Integer = theForm.Height - theForm.ClientSize.Height

            ' With theForm at 816 wide, a border of 16 and frm at 300 wide, this gives (800-300)/2
            ' = 250. The offset is added to theForm's outer Left edge.
            Dim lnLeft As Integer = Math.Round((theForm.Width - lnBarWidth - frm.Width) / 2, 0, MidpointRounding.AwayFromZero)
            Dim lnTop As Integer = Math.Round((theForm.Height - lnBarHeight - frm.Height) / 2, 0, MidpointRounding.AwayFromZero)

            frm.Left = theForm.Left + lnLeft
            frm.Top = theForm.Top + lnTop
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub CenterForm(ByRef theForm As Form)
        Try
            If frm Is Nothing OrElse frm.IsDisposed Then frm = New frmProgress

            ' Get the height of the Title Bar
            Dim lnBarWidth As Integer = theForm.Width - theForm.ClientSize.Width
            Dim lnBarHeight As Integer = theForm.Height - theForm.ClientSize.Height

            ' This is the same arithmetic as the other overload, applied to the shared window.
            Dim lnLeft As Integer = Math.Round((theForm.Width - lnBarWidth - frm.Width) / 2, 0, MidpointRounding.AwayFromZero)
            Dim lnTop As Integer = Math.Round((theForm.Height - lnBarHeight - frm.Height) / 2, 0, MidpointRounding.AwayFromZero)

            frm.Left = theForm.Left + lnLeft
            frm.Top = theForm.Top + lnTop
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub SetFormCaption(ByVal theForm As frmProgress, ByVal Caption As String)
        Try
            With theForm
                If .InvokeRequired Then
                    ' Invoke runs this same method on the form's thread with the same arguments,
                    ' where InvokeRequired is False and Text is set.
                    .Invoke(New CaptionUpdater(AddressOf SetFormCaption), New Object() {theForm, Caption})
                Else
                    .Text = Caption
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub SetFormCaption(ByVal Caption As String)
        Try
            If frm Is Nothing OrElse frm.IsDisposed Then frm = New frmProgress
            With frm
                If .InvokeRequired Then
                    ' The delegate type selects the two-argument overload, which sets the caption
                    ' on the UI thread.
                    .Invoke(New CaptionUpdater(AddressOf SetFormCaption), New Object() {frm, Caption})
                Else
                    .Text = Caption
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub UpdateStatusPercent(ByVal Percent As Integer)
        Try
            If frm Is Nothing OrElse frm.IsDisposed Then frm = New frmProgress
            With frm
                If .ProgressBar1.InvokeRequired Then
                    .Invoke(New ProgressUpdater(AddressOf UpdateStatusPercent), New Object() {Percent})
                Else
                    ' Value throws if Percent is outside the bar's Minimum to Maximum range. The
                    ' catch then skips the label, showing and refresh.
                    .ProgressBar1.Value = Percent
                    .Percent.Text = (Percent).ToString & "%"
                    ' The first percent update shows a hidden window, so no separate ShowForm call
                    ' is needed.
                    If frm.Visible Then
                        frm.Activate()
                    Else
                        frm.Show()
                        frm.Activate()
                    End If
                    .ProgressBar1.Refresh()
                    ' DoEvents processes pending messages so the window repaints while the
                    ' caller's long work holds this thread.
                    Application.DoEvents()
                End If
            End With
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub ShowForm()
        On Error Resume Next
        If frm Is Nothing OrElse frm.IsDisposed Then frm = New frmProgress
        If frm.Visible Then
            frm.Activate()
        Else
            frm.Show()
            frm.Activate()
        End If
    End Sub

    Public Shared Sub CloseForm()
        On Error Resume Next
        ' Returns with no live window. The next show or update creates a new one.
        If frm Is Nothing OrElse frm.IsDisposed Then Return
        frm.Close()
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Icon = TELTANORGlobal.GetTELTANORIcon("icoFOLDER24")
    End Sub
End Class
