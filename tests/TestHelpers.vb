Imports System.Diagnostics
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports LorroZo.WCFServices.Services

''' <summary>
''' Starts the control center stand-in on fresh data for the whole run, and stops it at the end.
''' </summary>
Public Class ControlCenterFixture
    Implements IDisposable

    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Public Shared ReadOnly WorkFolder As String = Path.Combine(Path.GetTempPath(), "attachments-tests-" & Process.GetCurrentProcess().Id)
    Public Shared ReadOnly OpenedList As String = Path.Combine(WorkFolder, "opened.txt")
    Private Shared _center As Process

    Public Sub New()
        Directory.CreateDirectory(WorkFolder)
        ' An opener that only writes down what it was given.
        Dim opener As String = Path.Combine(WorkFolder, "bin", "xdg-open")
        Directory.CreateDirectory(Path.GetDirectoryName(opener))
        File.WriteAllText(opener, "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & OpenedList & "'" & vbLf)
        Process.Start("chmod", "+x " & opener).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Path.GetDirectoryName(opener) & ":" & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("APPDATA", Path.Combine(WorkFolder, "appdata"))
        _center = StartControlCenter("mono")
        modGlobal.CurrentAppId = IAttachService.AttachmentAppID.Accounts_Payable
        modGlobal.CurrentDocType = IAttachService.AttachmentDocType.Requisition
        modGlobal.CurrentDistrict = "001"
        modGlobal.CurrentYear = "24"
        modGlobal.CallingAppName = "APPAY"
        ServiceProxy.PushGlobalInfoToNetBase()
        ServiceProxy.GetTELTANORPathDataQCCUser()
    End Sub

    ''' <summary>
    ''' Starts the stand-in with the given mono binary and waits for its port.
    ''' </summary>
    Public Shared Function StartControlCenter(ByVal monoBinary As String) As Process
        Dim args As String = String.Format("""{0}"" --data ""{1}"" --userdata ""{2}"" --usersec ""{3}"" --districts ""{4}""",
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QssControlCenter.exe"), Path.Combine(WorkFolder, "data"),
            Path.Combine(WorkFolder, "user"), Path.Combine(Root, "tests", "usersec.txt"), Path.Combine(Root, "stubs", "QssControlCenter", "districts.txt"))
        Dim center As Process = Process.Start(New ProcessStartInfo(monoBinary, args) With {.UseShellExecute = False})
        For attempt As Integer = 1 To 100
            If center.HasExited Then Throw New InvalidOperationException("The control center stand-in stopped: is another one running?")
            Try
                Using client As New TcpClient("127.0.0.1", 8733)
                    Return center
                End Using
            Catch ex As SocketException
                Thread.Sleep(200)
            End Try
        Next
        Throw New InvalidOperationException("The control center stand-in did not start.")
    End Function

    ''' <summary>Runs the action while the control center is stopped, as in a connection failure, and starts it again.</summary>
    Public Shared Sub WhileStopped(ByVal action As Action)
        ' The program's next call then finds nothing to connect to.
        ServiceProxy.DisconnectService()
        _center.Kill()
        _center.WaitForExit()
        Try
            action()
        Finally
            _center = StartControlCenter("mono")
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ServiceProxy.DisconnectService()
        If Not _center.HasExited Then _center.Kill()
        _center.WaitForExit()
    End Sub
End Class

<CollectionDefinition("Control center")>
Public Class ControlCenterCollection
    Implements ICollectionFixture(Of ControlCenterFixture)
End Class

''' <summary>
''' Runs a test's forms on a thread of their own, and answers the modal windows they open.
''' </summary>
Public Class Ui

    ''' <summary>The texts of the message boxes that were answered, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The answers to give to message boxes, in order; OK when none is left.</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>The file to pick in the next file dialog, as a user who types its name and presses Open.</summary>
    Public Property FileToChoose As String
    ''' <summary>Called once for each other modal form that opens.</summary>
    Public Property OnDialog As Action(Of Form)
    Private ReadOnly _handled As New HashSet(Of Form)

    Public Shared Sub Run(ByVal test As Action(Of Ui))
        Dim failure As Exception = Nothing
        Dim ui As New Ui
        Dim thread As New Thread(
            Sub()
                Dim watcher As New Windows.Forms.Timer With {.Interval = 100}
                AddHandler watcher.Tick, AddressOf ui.Watch
                watcher.Start()
                Try
                    test(ui)
                Catch ex As Exception
                    failure = ex
                Finally
                    watcher.Stop()
                    For Each f In Application.OpenForms.Cast(Of Form).ToList()
                        f.Close()
                    Next
                    ' The dialogs that the program leaves to the collector go while the display is there.
                    For Each f In ui._handled
                        f.Dispose()
                    Next
                End Try
            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        If Not thread.Join(120000) Then Throw New TimeoutException("The test's forms did not finish.")
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Private Sub Watch(ByVal sender As Object, ByVal e As EventArgs)
        Try
            WatchForms()
        Catch ex As Exception
            Console.Error.WriteLine("Watch: " & ex.ToString())
        End Try
    End Sub

    Private Sub WatchForms()
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse _handled.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                _handled.Add(f)
                Messages.Add(CStr(Field(f, "msgbox_text")))
                Dim answer As DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                Later(Sub() f.DialogResult = answer)
            ElseIf f.GetType().Name = "DialogForm" AndAlso FileToChoose IsNot Nothing Then
                _handled.Add(f)
                Dim dialog = CType(Field(f, "owner"), FileDialog)
                CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = FileToChoose
                FileToChoose = Nothing
                Later(Sub() Invoke(dialog, "OnClickOpenSaveButton", dialog, EventArgs.Empty))
            ElseIf f.Modal AndAlso f.Enabled AndAlso OnDialog IsNot Nothing Then
                _handled.Add(f)
                Dim handler As Action(Of Form) = OnDialog
                Later(Sub() handler(f))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs the action from the message loop once the watcher's tick is over, so that the watcher
    ''' sees the modal windows that the action opens.
    ''' </summary>
    Public Shared Sub Later(ByVal action As Action)
        Dim once As New Windows.Forms.Timer With {.Interval = 1}
        AddHandler once.Tick,
            Sub()
                once.Stop()
                once.Dispose()
                action()
            End Sub
        once.Start()
    End Sub

    ''' <summary>Clicks the item once it is enabled, as a user waits for a button to come on.</summary>
    Public Shared Sub ClickWhenEnabled(ByVal item As ToolStripItem)
        If item.Enabled Then item.PerformClick() Else Later(Sub() ClickWhenEnabled(item))
    End Sub

    Public Shared Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim type As Type = target.GetType()
        Do
            Dim info = type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
            If info IsNot Nothing Then Return info.GetValue(target)
            type = type.BaseType
        Loop While type IsNot Nothing
        Throw New MissingFieldException(target.GetType().Name, name)
    End Function

    Public Shared Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Dim type As Type = target.GetType()
        Dim method As MethodInfo = type.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        Do While method Is Nothing
            type = type.BaseType
            method = type.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        Loop
        Return method.Invoke(target, args)
    End Function

    ''' <summary>The text of the next message box, once it has been answered.</summary>
    Public Function NextMessage(ByVal click As Action) As String
        Dim count As Integer = Messages.Count
        click()
        Dim until As Date = Now.AddSeconds(20)
        Do While Messages.Count = count AndAlso Now < until
            Pump(50)
        Loop
        Pump()
        Return If(Messages.Count > count, Messages(count), "(no message)")
    End Function

    ''' <summary>Lets the forms run for a moment.</summary>
    Public Shared Sub Pump(Optional ByVal milliseconds As Integer = 300)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do While Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

End Class
