Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>
''' Starts the built program as the host does and looks at the windows it shows on the X display.
''' </summary>
Friend Module Desktop

    Friend ReadOnly ProgramFolder As String = AppDomain.CurrentDomain.BaseDirectory

    Friend Function StartProgram(ParamArray args As String()) As Process
        Dim info As New ProcessStartInfo("mono", String.Join(" ", {"AbcMouse.exe"}.Concat(args.Select(Function(a) """" & a & """")))) With {
            .WorkingDirectory = ProgramFolder,
            .UseShellExecute = False
        }
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(info)
    End Function

    ''' <summary>
    ''' True once a mapped window with that title is on the display, False after the timeout.
    ''' </summary>
    Friend Function WaitForWindow(title As String, seconds As Integer) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do
            If IsWindowShown(title) Then Return True
            Threading.Thread.Sleep(250)
        Loop While Date.Now < deadline
        Return False
    End Function

    Friend Function IsWindowShown(title As String) As Boolean
        For Each line In XWinInfo("-root -tree").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim text = line.Trim()
            If text.Contains("""" & title & """") AndAlso
               XWinInfo("-id " & text.Split(" "c)(0)).Contains("IsViewable") Then Return True
        Next
        Return False
    End Function

    Private Function XWinInfo(arguments As String) As String
        Using p = Process.Start(New ProcessStartInfo("xwininfo", arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>
    ''' Starts a stand-in of stubs/ with dotnet and waits for the line that says it listens.
    ''' </summary>
    Friend Function StartStandIn(name As String, ParamArray args As Object()) As Process
        Dim dll = GetType(Desktop).Assembly.GetCustomAttributes(Of AssemblyMetadataAttribute)().First(Function(a) a.Key = name).Value
        Dim server = Process.Start(New ProcessStartInfo("dotnet", String.Join(" ", New Object() {dll}.Concat(args).Select(Function(a) """" & a.ToString() & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        server.StandardOutput.ReadLine()
        Return server
    End Function

    Friend Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = DirectCast(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

End Module
