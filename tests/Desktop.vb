Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text.RegularExpressions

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
        Return WaitFor(Function() IsWindowShown(title), seconds)
    End Function

    Friend Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do
            If condition() Then Return True
            Threading.Thread.Sleep(250)
        Loop While Date.Now < deadline
        Return False
    End Function

    Friend Function IsWindowShown(title As String) As Boolean
        Return ShownWindows(title).Count > 0
    End Function

    ''' <summary>
    ''' The ids of the mapped windows (forms and their controls) that carry that title.
    ''' </summary>
    Friend Function ShownWindows(title As String) As List(Of String)
        Return Run("xwininfo", "-root -tree").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).
            Select(Function(line) line.Trim()).Where(Function(line) line.Contains("""" & title & """")).
            Select(Function(line) line.Split(" "c)(0)).Where(Function(id) Run("xwininfo", "-id " & id).Contains("IsViewable")).ToList()
    End Function

    ''' <summary>
    ''' Clicks the middle of the shown window with that title, as the user does with the mouse.
    ''' </summary>
    Friend Sub ClickWindow(title As String)
        Dim info = Run("xwininfo", "-id " & ShownWindows(title).First())
        Dim value = Function(name As String) CInt(Regex.Match(info, name & ":\s+(-?\d+)").Groups(1).Value)
        Run("xdotool", "mousemove " & (value("Absolute upper-left X") + value("Width") \ 2) & " " &
                                      (value("Absolute upper-left Y") + value("Height") \ 2) & " click 1")
    End Sub

    Friend Sub PressKeys(title As String, keys As String)
        Run("xdotool", "windowfocus " & ShownWindows(title).First() & " key " & keys)
    End Sub

    Private Function Run(program As String, arguments As String) As String
        Using p = Process.Start(New ProcessStartInfo(program, arguments) With {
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
