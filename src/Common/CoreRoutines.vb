Namespace Global.LorroZo.Common

    Public Module CoreRoutines

        ''' <summary>
        ''' The form's caption from its three parts: what the form does, whose data it shows and
        ''' the suite, for example "Manage Attachments - 001 - North District - TELTANOR/OASIS".
        ''' </summary>
        Public Sub SetupFormCaption(ByVal theForm As Form, ByVal title As String, ByVal subject As String, ByVal suite As String)
            theForm.Text = String.Join(" - ", {title, subject, suite}.Where(Function(part) Not String.IsNullOrWhiteSpace(part)))
        End Sub

        ''' <summary>
        ''' A two-digit year in four digits, 20xx below 50 and 19xx from 50 on; any other year stays
        ''' as it is.
        ''' </summary>
        Public Function getFullYear(ByVal value As String) As String
            If value.Trim.Length <> 2 Then Return value
            Return LorroZo.WCFServices.Services.GetFourDigitYear(value.Trim)
        End Function

    End Module

End Namespace

Namespace Global.LorroZo.Databases.GLDSYS

    ''' <summary>
    ''' A district record of the general ledger's system file.
    ''' </summary>
    Public Class DISTRICT
    End Class

End Namespace
