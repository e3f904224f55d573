<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test runs the program as its own process and judges it only by the windows that xwininfo
''' finds.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub WrongArgumentsCloseTheProgramAndAnUnreachableDatabaseIsReported()
        ' Too few arguments, then a non-number in the second place, then a non-number in the
        ' third; each must end the program within 20 seconds.
        For Each args In {New String() {"a", "1"}, New String() {"a", "x", "1"}, New String() {"a", "1", "x"}}
            Using p = StartProgram(args)
                Assert.True(p.WaitForExit(20000), "the program stays open for " & String.Join(" ", args))
            End Using
        Next

        ' Nothing listens on a free port, and the three-second connect timeout makes the failure
        ' show quickly.
        Using p = StartProgram("Data Source=127.0.0.1," & FreePort() & ";Connect Timeout=3;User ID=sa;Password=x", "1", "1")
            Try
                Assert.True(WaitForWindow("ABC Mouse Extra", 30))
                Assert.False(IsWindowShown("Zalnevel - ABC Mouse - Connector"))
            Finally
                p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StartShowsUserSchoolVersionsAndWarnsThatNoSchoolIsSelected()
        ' Without SelectSchoolsAndClassrooms, the start opens the Schools window that warns of no
        ' selection.
        Using db As New HostDatabase(), p = StartProgram(db.ConnectionString, "1", "1")
            Try
                Assert.True(WaitForWindow("Zalnevel - ABC Mouse - Connector", 30))
                Assert.True(WaitForWindow("Schools", 10))
                ' Labels are X windows whose title is their text, so IsWindowShown finds them.
                For Each label In {"Ann Lee", "North-Elm Street", "For: Elm Street", "Database Version: 10.3.0.0"}
                    Assert.True(IsWindowShown(label), label)
                Next
            Finally
                p.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Versions are compared as versions: 9.0.0 is too old, 10.10.0 is new enough.
    ''' </summary>
    <Fact>
    Public Sub TooOldADatabaseIsRefused()
        Using db As New HostDatabase()
            ' As plain text, 9.0.0 sorts after 10.10.0 because 9 is greater than 1. Only a
            ' comparison as versions refuses the first one and accepts the second.
            For Each version In {"9.0.0", "10.10.0"}
                db.Run("UPDATE ExtendedProperties SET value = @value WHERE name = @name", "@value", version, "@name", "VER")
                Using p = StartProgram(db.ConnectionString, "1", "1")
                    Try
                        Dim refused = version = "9.0.0"
                        Assert.True(WaitForWindow(If(refused, "ABC Mouse Extra", "Zalnevel - ABC Mouse - Connector"), 30), version)
                        Assert.Equal(Not refused, IsWindowShown("Zalnevel - ABC Mouse - Connector"))
                    Finally
                        p.Kill()
                    End Try
                End Using
            Next
        End Using
    End Sub

End Class
