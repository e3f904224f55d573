''' <summary>
''' The import server stand-in on a free port of this machine, with the one account it accepts;
''' the program's AbcKotUrl setting points at it.
''' </summary>
Friend NotInheritable Class ImportServer
    Implements IDisposable

    Public Const Email As String = "staff@elmstreet.example"
    Public Const Password As String = "abcmouse"
    Private ReadOnly _server As Process

    Public Sub New()
        Dim port = FreePort()
        _server = StartStandIn("AbcMouseImporter", port, Email, Password)
        Global.AbcMouse.My.MySettings.Default("AbcKotUrl") = "http://127.0.0.1:" & port & "/"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Kill()
        _server.WaitForExit()
    End Sub

End Class
