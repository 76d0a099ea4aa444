Imports System.IO
Imports System.Web
Imports System.Web.Hosting

''' <summary>
''' Plays the web server's part: hosts ASP.NET on the example folder, serves one request for
''' Default.aspx and writes the rendered page to standard output.
''' </summary>
Public Class Program
    Inherits MarshalByRefObject

    Public Shared Sub Main()
        Dim folder As String = Path.GetDirectoryName(Path.GetDirectoryName(GetType(Program).Assembly.Location))
        Dim host As Program = CType(ApplicationHost.CreateApplicationHost(GetType(Program), "/", folder), Program)
        Console.Write(host.Serve("Default.aspx"))
    End Sub

    Public Function Serve(ByVal page As String) As String
        Dim writer As New StringWriter
        HttpRuntime.ProcessRequest(New SimpleWorkerRequest(page, "", writer))
        Return writer.ToString()
    End Function

End Class
