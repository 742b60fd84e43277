Imports System.Configuration
Imports System.Diagnostics
Imports LorroZo.TELTANORNetBase
Imports LorroZo.WCFServices.Services

''' <summary>
''' The program's support jobs: telling of exceptions, its log, the progress window, and its exit
''' when the control center stops.
''' </summary>
<Collection("Control center")>
Public Class SupportTests

    ''' <summary>
    ''' The exception is thrown and caught so that it carries a stack trace naming this method,
    ''' which the detail must show, and an inner IOException that gives a second level.
    ''' </summary>
    Private Shared Function Thrown() As Exception
        Try
            Throw New InvalidOperationException("outer failure", New IO.IOException("inner failure"))
        Catch ex As Exception
            Return ex
        End Try
    End Function

    <Fact>
    Public Sub ExceptionDetailTellsTypeMessageStackAndInnerExceptionAndIsMailedToSupport()
        Dim detail As String = TELTANORExceptionManager.GetExceptionDetail(Thrown())
        Assert.Contains("Exception Type: System.InvalidOperationException", detail)
        Assert.Contains("Message: outer failure", detail)
        Assert.Contains("Thrown", detail)
        ' Inner exceptions are counted from 1 under their own header, each with its own type and
        ' message.
        Assert.Contains("---- Inner Exception 1 ----", detail)
        Assert.Contains("Exception Type: System.IO.IOException", detail)
        Assert.Contains("Message: inner failure", detail)

        ' The mail settings name a pickup directory, so a mailed exception is written there as a
        ' file rather than sent.
        Dim pickup As String = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), Net.Configuration.SmtpSection).SpecifiedPickupDirectory.PickupDirectoryLocation
        ' The files already there are noted first, so the one new file can be told apart; Single
        ' fails when no mail or more than one mail appears.
        Dim before = If(Directory.Exists(pickup), Directory.GetFiles(pickup), {})
        TELTANORExceptionManager.EmailException(Thrown())
        Dim mail As String = Directory.GetFiles(pickup).Except(before).Single()
        Dim text As String = File.ReadAllText(mail)
        ' The written mail must carry the support recipient and the outer message.
        Assert.Contains("To: support@teltanor.invalid", text)
        Assert.Contains("outer failure", text)
    End Sub

    <Fact>
    Public Sub LogIsWrittenOnlyWhileLoggingIsTurnedOn()
        ' ControlCenterFixture points APPDATA into its work folder, so this log folder belongs to
        ' the test run.
        Dim folder As String = Path.Combine(Environment.GetEnvironmentVariable("APPDATA"), "teltanor", "log")
        Directory.CreateDirectory(folder)
        ' This happens before the LOGGINGON.txt marker exists, so it must leave nothing in the
        ' logs, as checked below.
        AddToLog("not logged")
        File.WriteAllText(Path.Combine(folder, "LOGGINGON.txt"), "")
        Try
            ' With the marker present, the logged exception is written as a line starting with
            ' <M>Exception: and then the exception detail.
            TELTANORExceptionManager.LogException(Thrown(), False)
            Dim logs As String = String.Join("", Directory.GetFiles(folder, "*.log").Select(Function(f) File.ReadAllText(f)))
            Assert.Contains("<M>Exception: Exception Type: System.InvalidOperationException", logs)
            Assert.DoesNotContain("not logged", logs)
        Finally
            ' The marker is removed even on failure, so that logging is off again for the other
            ' tests.
            File.Delete(Path.Combine(folder, "LOGGINGON.txt"))
        End Try
    End Sub

    <Fact>
    Public Sub ProgressWindowShowsThePercentAndCloses()
        Ui.Run(
            Sub(ui)
                ' The window is reached only through shared methods, and the test finds the one
                ' open instance through OpenForms.
                frmProgress.ShowForm()
                frmProgress.SetFormCaption("Sending")
                frmProgress.UpdateStatusPercent(40)
                Dim shown = Application.OpenForms.OfType(Of frmProgress).Single()
                Assert.Equal("Sending", shown.Text)
                Assert.Equal(40, shown.ProgressBar1.Value)
                Assert.Equal("40%", shown.Percent.Text)
                ' 140 is beyond the bar's range, so the bar keeps its earlier 40.
                frmProgress.UpdateStatusPercent(140)
                Assert.Equal(40, shown.ProgressBar1.Value)
                frmProgress.CloseForm()
                Assert.Empty(Application.OpenForms.OfType(Of frmProgress))
            End Sub)
    End Sub

    <Fact>
    Public Sub ProgramExitsWithALogLineWhenTheControlCenterStops()
        ' A control center of the right name, on a port of its own.
        Dim host As String = Path.Combine(ControlCenterFixture.WorkFolder, "host", "qsscontrolcenter")
        Directory.CreateDirectory(Path.GetDirectoryName(host))
        File.Copy("/usr/bin/mono-sgen", host, True)
        Process.Start("chmod", "+x " & host).WaitForExit()
        Dim center As Process = Process.Start(New ProcessStartInfo(host, """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QssControlCenter.exe") & """ --address net.tcp://localhost:8744/AttachService --data """ & Path.Combine(ControlCenterFixture.WorkFolder, "data2") & """") With {.UseShellExecute = False})
        Dim folder As String = Path.Combine(Environment.GetEnvironmentVariable("APPDATA"), "teltanor", "log")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "LOGGINGON.txt"), "")
        Try
            Threading.Thread.Sleep(3000)
            Dim program As Process = Process.Start(New ProcessStartInfo("mono", "LorroZoWCFServicesServices.exe 1.7.400001.001.24.APPAY") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
            ' While the control center runs, the program must still be running after 8 seconds.
            Assert.False(program.WaitForExit(8000))
            ' Stopping the control center must make the program end within 15 seconds and write
            ' its termination line to a log named after it.
            center.Kill()
            Assert.True(program.WaitForExit(15000))
            Dim logs = Directory.GetFiles(folder, "LorroZoWCFServicesServices_*.log").Select(Function(f) File.ReadAllText(f))
            Assert.Contains(logs, Function(l) l.Contains("Controlcenter stopped. Attachment Manager being terminated"))
        Finally
            File.Delete(Path.Combine(folder, "LOGGINGON.txt"))
            If Not center.HasExited Then center.Kill()
        End Try
    End Sub

End Class
