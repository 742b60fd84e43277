' Stand-in for the QSS Control Center, the suite's local program that hosts the AttachService.
' The real one cannot be had here; this one hosts the service over net.tcp on this machine, at the
' address of the Attachments Manager's App.config, until it is stopped.
Imports System.IO
Imports System.ServiceModel
Imports System.Xml.Linq

Public Class ControlCenter

    ''' <summary>The folder that holds the attachments (--data).</summary>
    Public Shared Property DataFolder As String
    ''' <summary>The user's year, district and security records (--usersec).</summary>
    Public Shared Property UsersecFile As String
    ''' <summary>District numbers and names (--districts).</summary>
    Public Shared Property DistrictsFile As String
    ''' <summary>The user's data folder that the program downloads into (--userdata).</summary>
    Public Shared Property UserDataFolder As String

    Public Shared Sub Main(ByVal args() As String)
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Dim home As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "qsscontrolcenter")
        DataFolder = GetOption(args, "--data", Path.Combine(home, "attachments"))
        UsersecFile = GetOption(args, "--usersec", Path.Combine(here, "usersec.txt"))
        DistrictsFile = GetOption(args, "--districts", Path.Combine(here, "districts.txt"))
        UserDataFolder = GetOption(args, "--userdata", Path.Combine(home, "user"))
        Dim address As String = GetOption(args, "--address", ProgramEndpointAddress(Path.Combine(here, "LorroZoWCFServicesServices.exe.config")))

        Using host As New ServiceHost(GetType(AttachService))
            host.AddServiceEndpoint(GetType(LorroZo.WCFServices.Services.TELTANORAttachService.IAttachService), CreateBinding(), address)
            host.Open()
            Console.WriteLine("QSS Control Center stand-in: AttachService at " & address & ", attachments in " & DataFolder)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub

    Public Shared Function CreateBinding() As NetTcpBinding
        Dim binding As New NetTcpBinding(SecurityMode.None)
        binding.MaxReceivedMessageSize = 67108864
        binding.MaxBufferSize = 67108864
        binding.ReaderQuotas.MaxStringContentLength = 67108864
        binding.ReaderQuotas.MaxArrayLength = 67108864
        Return binding
    End Function

    ''' <summary>
    ''' The address of the endpoint "AttachService" in the program's configuration.
    ''' </summary>
    Private Shared Function ProgramEndpointAddress(ByVal configFile As String) As String
        Return XDocument.Load(configFile).Descendants("endpoint").First(Function(e) CStr(e.Attribute("name")) = "AttachService").Attribute("address").Value
    End Function

    Private Shared Function GetOption(ByVal args() As String, ByVal name As String, ByVal defaultValue As String) As String
        Dim index As Integer = Array.IndexOf(args, name)
        If index >= 0 AndAlso index + 1 < args.Length Then Return args(index + 1)
        Return defaultValue
    End Function

    ''' <summary>
    ''' The KEY=VALUE lines of a text file; lines starting with # are comments.
    ''' </summary>
    Public Shared Function ReadKeyValueFile(ByVal fileName As String) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If Not File.Exists(fileName) Then Return values
        For Each line In File.ReadAllLines(fileName)
            Dim split As Integer = line.IndexOf("="c)
            If line.TrimStart().StartsWith("#") OrElse split < 0 Then Continue For
            values(line.Substring(0, split).Trim()) = line.Substring(split + 1)
        Next
        Return values
    End Function

End Class
