<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    <Fact>
    Public Sub WrongArgumentsCloseTheProgramAndAnUnreachableDatabaseIsReported()
        For Each args In {New String() {"a", "1"}, New String() {"a", "x", "1"}, New String() {"a", "1", "x"}}
            Using p = StartProgram(args)
                Assert.True(p.WaitForExit(20000), "the program stays open for " & String.Join(" ", args))
            End Using
        Next

        Using p = StartProgram("Data Source=127.0.0.1," & FreePort() & ";Connect Timeout=3;User ID=sa;Password=x", "1", "1")
            Try
                Assert.True(WaitForWindow("ABC Mouse Extra", 30))
                Assert.False(IsWindowShown("Zalnevel - ABC Mouse - Connector"))
            Finally
                p.Kill()
            End Try
        End Using
    End Sub

End Class
