Imports System.Configuration
Imports System.Net.Mail
Imports System.Text

Namespace Global.LorroZo.TELTANORNetBase

    ''' <summary>
    ''' Tells of an exception: its detail as text, in the program's log and by mail to support.
    ''' </summary>
    Public Class TELTANORExceptionManager

        ''' <summary>
        ''' The type, message, source and stack trace of the exception and of each inner exception.
        ''' </summary>
        Public Shared Function GetExceptionDetail(ByVal ex As Exception) As String
            Dim detail As New StringBuilder
            Dim level As Integer = 0
            Do While ex IsNot Nothing
                If level > 0 Then detail.AppendLine().AppendLine("---- Inner Exception " & level & " ----")
                detail.AppendLine("Exception Type: " & ex.GetType().FullName)
                detail.AppendLine("Message: " & ex.Message)
                detail.AppendLine("Source: " & ex.Source)
                detail.AppendLine("Stack Trace:").AppendLine(ex.StackTrace)
                ex = ex.InnerException
                level += 1
            Loop
            Return detail.ToString()
        End Function

        ''' <summary>
        ''' Writes the exception's detail to the program's log, and shows it too when asked.
        ''' </summary>
        Public Shared Sub LogException(ByVal ex As Exception, ByVal showMessage As Boolean)
            Dim detail As String = GetExceptionDetail(ex)
            LorroZo.WCFServices.Services.AddToLog("Exception: " & detail)
            If showMessage Then MsgBox(detail, MsgBoxStyle.Critical, "Exception")
        End Sub

        ''' <summary>
        ''' Mails the exception's detail to the support address (appSettings ExceptionEmailTo) with
        ''' the SMTP settings of App.config.
        ''' </summary>
        Public Shared Sub EmailException(ByVal ex As Exception)
            Dim section = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), Net.Configuration.SmtpSection)
            Using client As New SmtpClient
                If section.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then
                    client.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory
                    client.PickupDirectoryLocation = section.SpecifiedPickupDirectory.PickupDirectoryLocation
                    IO.Directory.CreateDirectory(client.PickupDirectoryLocation)
                End If
                Using mail As New MailMessage(section.From, ConfigurationManager.AppSettings("ExceptionEmailTo"))
                    mail.Subject = "Exception in " & GetType(TELTANORExceptionManager).Assembly.GetName().Name & " on " & Environment.MachineName & ": " & ex.GetType().Name
                    mail.Body = "User: " & Environment.UserName & vbCrLf & "Time: " & Now.ToString() & vbCrLf & vbCrLf & GetExceptionDetail(ex)
                    client.Send(mail)
                End Using
            End Using
        End Sub

    End Class

End Namespace
