Imports System.IO

Namespace Global.LorroZo.TELTANORNetBase

    ''' <summary>
    ''' The user's settings store: one table of form places and sizes, read from
    ''' %APPDATA%\teltanor\settings\ on first use and written back by UpdateSettings.
    ''' </summary>
    Public Class QSSXDSProxy

        Private Shared _settings As DataTable

        Private Shared ReadOnly Property SettingsFile As String
            Get
                Return Environment.GetEnvironmentVariable("APPDATA") & "\teltanor\settings\" & GetType(QSSXDSProxy).Assembly.GetName().Name & ".xml"
            End Get
        End Property

        Friend Shared ReadOnly Property FormSettings As DataTable
            Get
                If _settings Is Nothing Then
                    _settings = New DataTable("FormSettings")
                    _settings.Columns.Add("FormKey", GetType(String))
                    For Each name In {"Left", "Top", "Width", "Height", "WindowState"}
                        _settings.Columns.Add(name, GetType(Integer))
                    Next
                    _settings.PrimaryKey = {_settings.Columns("FormKey")}
                    If File.Exists(SettingsFile) Then _settings.ReadXml(SettingsFile)
                End If
                Return _settings
            End Get
        End Property

        ''' <summary>
        ''' Writes the settings that this run has changed to the user's settings file.
        ''' </summary>
        Public Shared Sub UpdateSettings()
            If _settings Is Nothing Then Exit Sub
            Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile.Replace("\"c, Path.DirectorySeparatorChar)))
            _settings.WriteXml(SettingsFile, XmlWriteMode.WriteSchema)
        End Sub

    End Class

    ''' <summary>
    ''' Keeps a form's place and size between runs, under the form's name and a suffix.
    ''' </summary>
    Public Class SaveCustomSettings

        ''' <summary>
        ''' Puts the form where it was last closed; the first time it gets the given width and
        ''' height, or its designed size where that is larger.
        ''' </summary>
        Public Shared Sub LoadFormSettings(ByVal theForm As Form, ByVal width As Integer, ByVal height As Integer, ByVal suffix As String)
            Dim row As DataRow = QSSXDSProxy.FormSettings.Rows.Find(theForm.Name & suffix)
            If row Is Nothing Then
                theForm.Size = New Size(Math.Max(width, theForm.Width), Math.Max(height, theForm.Height))
                Exit Sub
            End If
            theForm.StartPosition = FormStartPosition.Manual
            theForm.Bounds = New Rectangle(CInt(row("Left")), CInt(row("Top")), CInt(row("Width")), CInt(row("Height")))
            If CInt(row("WindowState")) = FormWindowState.Maximized Then theForm.WindowState = FormWindowState.Maximized
        End Sub

        Public Shared Sub SaveFormSettings(ByVal theForm As Form, ByVal suffix As String)
            Dim table As DataTable = QSSXDSProxy.FormSettings
            Dim row As DataRow = table.Rows.Find(theForm.Name & suffix)
            If row Is Nothing Then
                row = table.NewRow()
                row("FormKey") = theForm.Name & suffix
                table.Rows.Add(row)
            End If
            Dim bounds As Rectangle = If(theForm.WindowState = FormWindowState.Normal, theForm.Bounds, theForm.RestoreBounds)
            row("Left") = bounds.Left : row("Top") = bounds.Top : row("Width") = bounds.Width : row("Height") = bounds.Height
            row("WindowState") = If(theForm.WindowState = FormWindowState.Maximized, FormWindowState.Maximized, FormWindowState.Normal)
        End Sub

    End Class

End Namespace
