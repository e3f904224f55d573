' Stands in for the ABC Mouse import server, which can't be had here: takes the multipart upload
' that the Extra's UploadHelper writes (fields "email" and "password", file part "file") for the
' one account given on its command line, checks the tab-separated file and answers with the JSON
' object that WebCalls reads, {"err":"...","suc":"..."}.
Imports System.Net
Imports System.Text.RegularExpressions

Module Program

    ''' <summary>
    ''' The fields of each kind of row, its kind included.
    ''' </summary>
    Private ReadOnly FieldCounts As New Dictionary(Of String, Integer) From {{"Teachers", 5}, {"Classes", 4}, {"Students", 7}}

    Function Main(args As String()) As Integer
        If args.Length <> 3 Then
            Console.Error.WriteLine("usage: dotnet AbcMouseImporter.dll <port> <email> <password>")
            Return 2
        End If
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("AbcMouseImporter listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Dim context = listener.GetContext()
            Dim answer As String
            Try
                Dim fields = ReadForm(context.Request)
                If Not (fields.ContainsKey("email") AndAlso fields.ContainsKey("password") AndAlso fields.ContainsKey("file")) Then
                    answer = Reply("The upload must carry the fields email, password and file.", "")
                ElseIf fields("email") <> args(1) OrElse fields("password") <> args(2) Then
                    answer = Reply("Invalid e-mail address or password.", "")
                Else
                    answer = Import(fields("file"))
                End If
            Catch ex As Exception
                answer = Reply("The upload could not be read.", "")
            End Try
            Dim bytes = Encoding.UTF8.GetBytes(answer)
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Function

    ''' <summary>
    ''' The parts of a multipart/form-data body by field name. A part's header lines may end in
    ''' CRLF or in LF alone.
    ''' </summary>
    Private Function ReadForm(request As HttpListenerRequest) As Dictionary(Of String, String)
        Dim boundary = "--" & Regex.Match(request.ContentType, "boundary=(.+)$").Groups(1).Value.Trim(""""c)
        Dim body As String
        Using reader As New StreamReader(request.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using
        Dim fields As New Dictionary(Of String, String)
        For Each part In body.Split({boundary}, StringSplitOptions.None).Skip(1)
            If part.StartsWith("--") Then Exit For
            Dim m = Regex.Match(part, "^\r?\n(.*?)\r?\n\r?\n(.*)\r\n$", RegexOptions.Singleline)
            Dim name = Regex.Match(m.Groups(1).Value, "name=""([^""]*)""")
            If m.Success AndAlso name.Success Then fields(name.Groups(1).Value) = m.Groups(2).Value
        Next
        Return fields
    End Function

    ''' <summary>
    ''' Checks the file line by line and counts its teachers, classes and students.
    ''' </summary>
    Private Function Import(file As String) As String
        Dim lines = file.Split({vbLf}, StringSplitOptions.None).Select(Function(l) l.TrimEnd(ControlChars.Cr)).ToList()
        If lines.Last() = "" Then lines.RemoveAt(lines.Count - 1)
        If lines.Count = 0 OrElse lines(0) <> "Version" & vbTab & "1S" Then Return Reply("Line 1: the file must start with Version 1S.", "")
        Dim counts = FieldCounts.Keys.ToDictionary(Function(k) k, Function(k) 0)
        For i = 1 To lines.Count - 1
            Dim fields = lines(i).Split(ControlChars.Tab)
            If Not FieldCounts.ContainsKey(fields(0)) Then Return Reply("Line " & (i + 1) & ": unknown kind of row.", "")
            If fields.Length <> FieldCounts(fields(0)) Then
                Return Reply("Line " & (i + 1) & ": a " & fields(0) & " row has " & fields.Length & " fields, not " & FieldCounts(fields(0)) & ".", "")
            End If
            counts(fields(0)) += 1
        Next
        Return Reply("", "Imported " & counts("Teachers") & " teachers, " & counts("Classes") & " classes and " & counts("Students") & " students.")
    End Function

    Private Function Reply(err As String, suc As String) As String
        Return "{""err"":""" & err & """,""suc"":""" & suc & """}"
    End Function

End Module
