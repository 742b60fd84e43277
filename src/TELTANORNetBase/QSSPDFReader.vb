Imports LorroZo.WCFServices.Services

Namespace Global.LorroZo.TELTANORNetBase

    ''' <summary>
    ''' Shows a PDF file with the system's viewer, as a shell "open" does, through the program's
    ''' ShellExecuteA. The window's place and size are kept for a viewer that takes them.
    ''' </summary>
    Public Class QSSPDFReader

        Private Const SW_SHOWMAXIMIZED As Integer = 3

        Public Property FormTop As Integer
        Public Property FormLeft As Integer
        Public Property FormWidth As Integer
        Public Property FormHeight As Integer
        Public Property MaximizeWindow As Boolean

        ''' <summary>
        ''' Opens folder &amp; fileName; True when the shell took it (ShellExecute answers above 32).
        ''' </summary>
        Public Function ShowPDFFile(ByVal fileName As String, ByVal folder As String, ByVal useQSSReader As Boolean) As Boolean
            Dim showCmd As Integer = If(MaximizeWindow, SW_SHOWMAXIMIZED, SW_SHOWNORMAL)
            Return ShellExecuteA(IntPtr.Zero, "open", folder & fileName, "", folder, showCmd).ToInt64() > 32
        End Function

    End Class

End Namespace
