Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Lock and unlock from the host, Notepad, help and links, and exit.
''' </summary>
Public Class HostJobsTests

    ''' <summary>
    ''' Exact window title that xwininfo is searched for; ShownWindows matches it only inside
    ''' quotes, so a longer title that contains it does not count.
    ''' </summary>
    Private Const MainTitle As String = "Zalnevel - ABC Mouse - Connector"

    <Fact>
    Public Sub TheHostsLockMovesTheFormsUnderTheSplashAndItsUnlockPutsThemBack()
        ' main is never shown: PostMessage reads main.Handle, which creates the window the
        ' messages go to. other starts at (300, 200), the point the unlock must restore.
        Using main As New frmAbcMouse(), other As New Form With {.Text = "Other", .StartPosition = FormStartPosition.Manual, .Location = New Point(300, 200), .Size = New Size(400, 300)}
            other.Show()
            Dim splash As Form = Nothing
            Dim locked As Point
            Dim covered As Size
            ' Runs from the WhenShown timer while the lock's splash is up, so it sees the locked
            ' layout. The unlock is posted only here, after the lock has taken effect.
            WhenShown("Zalnevel",
                Sub(f)
                    splash = f
                    locked = other.Location
                    covered = f.Size
                    PostMessage(main, &H8750)
                End Sub)
            PostMessage(main, &H8750) ' an unlock before any lock has nothing to restore
            PostMessage(main, &H8250)
            ' The splash is disposed only once the unlock has been handled, so this waits out the
            ' whole round. The DoEvents calls inside PumpUntil also drive the WhenShown timer.
            Assert.True(PumpUntil(Function() splash IsNot Nothing AndAlso splash.IsDisposed))
            ' While locked, other stood at the screen origin.
            Assert.Equal(Point.Empty, locked)
            ' The splash is at least 400 by 300, so it covers other; its size goes into the
            ' failure message.
            Assert.True(covered.Width >= other.Width AndAlso covered.Height >= other.Height, covered.ToString())
            ' other is back at (300, 200): the unlock restored the place it had before the lock.
            Assert.Equal(New Point(300, 200), other.Location)
        End Using
    End Sub

    <Fact>
    Public Sub CtrlAltNShowsNotepadWhichWritesTheDataBesideTheProgram()
        Dim written = Path.Combine(ProgramFolder, "AbcMouseTransmissionData.txt")
        ' A copy left from an earlier run would make the wait below pass at once.
        File.Delete(written)
        Using db As New HostDatabase()
            db.SelectSchoolsAndClassrooms()
            ' The connection string is followed by the two numbers the program requires; the start
            ' tests show that a non-number in either place makes it exit.
            Using p = StartProgram(db.ConnectionString, "1", "1")
                Try
                    Assert.True(WaitForWindow(MainTitle, 30))
                    ' Checked first, so that the wait below can only be met by the window the keys
                    ' open.
                    Assert.False(IsWindowShown("Notepad"))
                    ' xdotool focuses the main window's X id, then sends the key chord to it.
                    PressKeys(MainTitle, "ctrl+alt+n")
                    Assert.True(WaitForWindow("Notepad", 10))
                    ClickWindow("Notepad")
                    ' Clicking Notepad writes the file. With no transmission run yet, it holds
                    ' only the no-data notice.
                    Assert.True(WaitFor(Function() File.Exists(written), 10))
                    Assert.Equal("There is no Transmission Data to view.", File.ReadAllText(written))
                    ' Mono 6.8 hands no file to an opener, so the code's own message box follows.
                    Assert.True(WaitFor(Function() ShownWindows("Notepad").Count = 2, 10))
                Finally
                    ' Killed in Finally, so a failed assert leaves no program window behind for
                    ' the next test's window searches.
                    p.Kill()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Mono 6.8 hands no address to an opener (it finds xdg-open, then gives up), so each of them
    ''' ends in the code's own warning.
    ''' </summary>
    <Fact>
    Public Sub F1TheHelpButtonAndTheLinksHandOnTheirAddressesOrWarn()
        Using main As New frmAbcMouse()
            Dim helpWarning = "An unexpected error was encountered while launching the help link."
            Dim triggers As New List(Of Tuple(Of Action, String)) From {
                Tuple.Create(Of Action, String)(Sub() Raise(main, "OnKeyDown", New KeyEventArgs(Keys.F1)), helpWarning),
                Tuple.Create(Of Action, String)(Sub() Raise(main, "OnHelpButtonClicked", New CancelEventArgs()), helpWarning),
                Tuple.Create(Of Action, String)(Sub() Raise(main.linkKotMainEntryPoint, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(main.linkKotMainEntryPoint.Links(0))),
                    "An unexpected error was encountered while launching your browser to http://www.abcmouse.com/."),
                Tuple.Create(Of Action, String)(Sub() Raise(main.linkKotLoginHelp, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(main.linkKotLoginHelp.Links(0))),
                    "An unexpected error was encountered while launching your browser to http://www.abcmouse.com/forgotpwd.")}
            For Each trigger In triggers
                ' Armed before the trigger because the warning box is modal: Invoke returns only
                ' after the timer has read the box's text and clicked OK.
                Dim warning = AnswerMessageBox("Help", "OK")
                trigger.Item1.Invoke()
                Assert.Equal(trigger.Item2, warning())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheProgramButAUserCloseIsRefusedWhileAnUploadRuns()
        Using db As New HostDatabase()
            db.SelectSchoolsAndClassrooms()
            Using p = StartProgram(db.ConnectionString, "1", "1")
                Assert.True(WaitForWindow(MainTitle, 30))
                ' Exit is a button whose X window title is its text. Clicking it must end the
                ' process within 15 seconds.
                ClickWindow("Exit")
                Assert.True(p.WaitForExit(15000))
            End Using

            ' This listener accepts a connection but never answers. The upload therefore stays in
            ' progress for as long as the test holds the connection.
            Dim importer As New TcpListener(IPAddress.Loopback, 0)
            importer.Start()
            Global.AbcMouse.My.MySettings.Default("AbcKotUrl") = "http://127.0.0.1:" & DirectCast(importer.LocalEndpoint, IPEndPoint).Port & "/"
            Using main = db.LoadMainForm()
                HostDatabase.StartTransmit(main, ImportServer.Password)
                ' Pending turns true once the worker has connected, which means the upload is
                ' running.
                Assert.True(PumpUntil(Function() importer.Pending()))
                Using upload = importer.AcceptTcpClient()
                    ' Closing while the upload runs is refused, so the form is not disposed.
                    main.Close()
                    Assert.False(main.IsDisposed)
                End Using
                ' Dropping the connection and stopping the listener make the upload fail. The
                ' worker reports back through main's window, and a Transmit box follows, which is
                ' answered OK.
                importer.Stop()
                Dim result = AnswerMessageBox("Transmit", "OK")
                Assert.True(PumpUntil(Function() result() IsNot Nothing))
                ' With the upload over, the same Close now goes through.
                main.Close()
                Assert.True(main.IsDisposed)
            End Using
        End Using
    End Sub

End Class
