Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading.Tasks

''' <summary>
''' The Transmit job: the tab-separated data from the sample data, uploaded to the import server
''' stand-in.
''' </summary>
Public Class TransmitTests

    ''' <summary>
    ''' Through the main form's Transmit. Its tracking record is not posted: the version that Load
    ''' sets is left empty, so the post stops at its own argument check.
    ''' </summary>
    <Fact>
    Public Sub TransmitUploadsTheSelectedClassroomsAndReportsTheImport()
        ' ImportServer points the AbcKotUrl setting at its own port, so the upload goes there.
        Using db As New HostDatabase(), importer As New ImportServer()
            db.SelectSchoolsAndClassrooms()
            ' The install id's first part is hexadecimal, as in the code's own example.
            db.Run("UPDATE ExtendedProperties SET value = @value WHERE name = @name", "@value", "00bb74ac-0000-0000-0000-000000000000", "@name", "TNGInstallmentID")
            Using main = db.LoadMainForm()
                ' The first part, 00bb74ac, read as hexadecimal is &HBB74AC, which is 12285100.
                Assert.Equal(&HBB74AC, AbcShared.SchoolInfo.BamID)
                HostDatabase.StartTransmit(main, ImportServer.Password)
                ' Armed after StartTransmit returns, because the upload runs on its worker and its
                ' result box appears later on the test thread.
                Dim result = AnswerMessageBox("Transmit", "OK")
                ' PumpUntil runs the message loop through which the worker reports and the timer
                ' answers.
                Assert.True(PumpUntil(Function() result() IsNot Nothing))
                ' The server's reply about the three classrooms, followed by the count of child
                ' records sent.
                Assert.Equal("Message from ABC Mouse:" & vbNewLine & vbNewLine & "Imported 3 teachers, 3 classes and 5 students." &
                             vbNewLine & vbNewLine & "Total count of Child Records transmitted: 5.", result())
            End Using
            ' A successful login stores the account that user 1 used.
            Assert.Equal(ImportServer.Email, StoredProcedures.GetAbcMouseEmailAddressForZalnevelUser(1, AbcShared.ZalnevelUser).AsLoadedEmailAddress)
            ' The first event log row is the upload's success entry.
            Assert.Equal("ABC Mouse: Successfully uploaded data file", db.Run("SELECT EventMessage FROM G_EventLog").Rows(0)("EventMessage"))
        End Using
    End Sub

    ''' <summary>
    ''' Red Robins becomes classroom 10, whose id is part of 101 and 103; the teachers' password is
    ''' the TeacherPassword setting.
    ''' </summary>
    <Fact>
    Public Sub TheFileHoldsTheFilteredClassroomsAndTheirEnrolledUntrackedChildren()
        Using db As New HostDatabase()
            ' Copies classroom 102 as 10 and moves its classroom and child records onto 10.
            ' Because 10 appears as text inside 101 and 103, the two builds below show that the
            ' filter picks whole ids only.
            For Each renumber In {"INSERT INTO G_WorkArea SELECT 10, SchoolID, WorkAreaName, IsActive FROM G_WorkArea WHERE WorkAreaID = 102",
                                  "UPDATE AR_Classroom SET WorkAreaID = 10 WHERE WorkAreaID = 102",
                                  "UPDATE AR_ChildSchool SET PrimaryWorkAreaID = 10 WHERE PrimaryWorkAreaID = 102"}
                db.Run(renumber)
            Next
            ' Appears as the last field of every Teachers line.
            Global.AbcMouse.My.MySettings.Default("TeacherPassword") = "Elm-Teachers-1"
            ' Set directly, because no Load fills it here.
            AbcShared.AbcKotChildTrackingID = New AbcKotTrackingItemId With {.AsLoadedTrackingItemId = 1}
            ' 31415926 prefixes every id: classroom 101 becomes 31415926101, and child 1001
            ' becomes 314159261001.
            Dim data As New AbcTransmissionData(1, 31415926)
            ' The first line ends with Environment.NewLine and every other line with vbCrLf; on
            ' Linux these differ, LF against CR LF.
            Assert.Equal("Version" & vbTab & "1S" & Environment.NewLine &
                         "Teachers" & vbTab & "31415926101" & vbTab & "Bluebirds" & vbTab & "bluebirds31415926101@me.com" & vbTab & "Elm-Teachers-1" & vbCrLf &
                         "Teachers" & vbTab & "31415926103" & vbTab & "Sunflower Room (Pre-K) Afternoon" & vbTab & "sunflowerroomprekaft31415926103@me.com" & vbTab & "Elm-Teachers-1" & vbCrLf &
                         "Classes" & vbTab & "31415926101" & vbTab & "31415926101" & vbTab & "Bluebirds" & vbCrLf &
                         "Classes" & vbTab & "31415926103" & vbTab & "31415926103" & vbTab & "Sunflower Room (Pre-K) Afternoon" & vbCrLf &
                         "Students" & vbTab & "314159261001" & vbTab & "31415926101" & vbTab & "Mia Garcia" & vbTab & "rosa.garcia@example.com" & vbTab & vbTab & "F" & vbCrLf &
                         "Students" & vbTab & "314159261002" & vbTab & "31415926101" & vbTab & "Noah Smith" & vbTab & "jane.smith@example.com" & vbTab & vbTab & "M" & vbCrLf &
                         "Students" & vbTab & "314159261007" & vbTab & "31415926103" & vbTab & "Ava Wilson" & vbTab & "ivy.wilson@example.com" & vbTab & vbTab & "F" & vbCrLf,
                         data.CreateAbcData("101,103").ToString())
            ' The count belongs to the latest build: the three children of classrooms 101 and 103.
            Assert.Equal(3, data.EnrolledChildCount)

            Dim onlyRedRobins = data.CreateAbcData("10").ToString()
            ' A child with no e-mail leaves that field empty; 3141592610 is the id of classroom
            ' 10.
            Assert.EndsWith("Students" & vbTab & "314159261003" & vbTab & "3141592610" & vbTab & "Alexandria-Catherine Mont" & vbTab & vbTab & vbTab & vbCrLf, onlyRedRobins)
            ' Rebuilt for classroom 10 alone, the count drops to its one child.
            Assert.Equal(1, data.EnrolledChildCount)
        End Using
    End Sub

    <Fact>
    Public Sub NoEnrolledChildrenStopsTheBuild()
        Using db As New HostDatabase()
            ' Classroom 301 of school 3 has no enrolled child, so the build throws.
            Dim ex = Assert.Throws(Of ApplicationException)(Sub() Call New AbcTransmissionData(3, 31415926).CreateAbcData("301"))
            Assert.Equal("There were no Enrolled children found in the current school.", ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub ARefusedLoginAndAnUnreachableServerEndInTheCodesOwnMessages()
        ' A minimal body; here the login outcome decides the result, not the data.
        Dim payload As New StringBuilder("Version" & vbTab & "1S" & vbCrLf)
        Using importer As New ImportServer()
            Dim refused As New WebCalls()
            ' The server accepts only its one password.
            refused.LogInAndTransmitData(ImportServer.Email, "wrong", payload)
            Assert.False(refused.TransmissionStatus)
            Assert.StartsWith("ABC Mouse reports the following problem..." & vbNewLine & vbNewLine & "Invalid e-mail address or password.", refused.TransmissionErrString)
            Assert.EndsWith("which will take you to the ABC Mouse website.", refused.TransmissionErrString)
        End Using
        ' Once the server is disposed, a fresh free port has no listener, so the request cannot
        ' connect.
        Global.AbcMouse.My.MySettings.Default("AbcKotUrl") = "http://127.0.0.1:" & FreePort() & "/"
        Dim unreachable As New WebCalls()
        unreachable.LogInAndTransmitData(ImportServer.Email, ImportServer.Password, payload)
        Assert.False(unreachable.TransmissionStatus)
        Assert.StartsWith("An unexpected error occurred...", unreachable.TransmissionErrString)
    End Sub

    <Fact>
    Public Sub TheUploadIsMultipartFormDataWithTheFieldsThenTheFile()
        ' HttpListener requires its prefix to end with a slash.
        Dim url = "http://127.0.0.1:" & FreePort() & "/"
        Using listener As New HttpListener()
            listener.Prefixes.Add(url)
            listener.Start()
            ' Runs on the thread pool because GetContext below blocks the test thread until the
            ' request arrives.
            Dim upload = Task.Run(Function() UploadHelper.Upload(url,
                {New FileToUpload(New MemoryStream(Encoding.UTF8.GetBytes("a" & vbTab & "b")), "file", "file", "text/csv")},
                New NameValueCollection From {{"email", "e@x.com"}, {"password", "pw"}}))
            Dim context = listener.GetContext()
            Dim body = New StreamReader(context.Request.InputStream).ReadToEnd()
            ' The boundary is taken from the Content-Type header that the upload sent.
            Dim boundary = context.Request.ContentType.Substring("multipart/form-data; boundary=".Length)
            ' Part headers end with Environment.NewLine and part bodies with vbCrLf, so on Linux
            ' the expected body mixes the two line ends.
            Dim line = Environment.NewLine
            Assert.Equal("--" & boundary & line & "Content-Disposition: form-data; name=""email""" & line & line & "e@x.com" & vbCrLf &
                         "--" & boundary & line & "Content-Disposition: form-data; name=""password""" & line & line & "pw" & vbCrLf &
                         "--" & boundary & line & "Content-Disposition: form-data; name=""file""; filename=""file""" & line &
                         "Content-Type: text/csv" & line & line & "a" & vbTab & "b" & vbCrLf &
                         "--" & boundary & "--" & vbCrLf, body)
            Assert.Equal("POST", context.Request.HttpMethod)
            Dim reply = Encoding.UTF8.GetBytes("done")
            context.Response.OutputStream.Write(reply, 0, reply.Length)
            context.Response.Close()
            ' Upload returns the response body as text.
            Assert.Equal("done", upload.Result)
        End Using
    End Sub

End Class
