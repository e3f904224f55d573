Option Explicit On 

Imports System.Text
Imports System.IO
Imports System.Collections.Specialized

''' <summary>
''' Sends CSV text with login credentials in one multipart upload and reports the outcome through
''' TransmissionStatus and TransmissionErrString instead of throwing.
''' </summary>
Friend NotInheritable Class WebCalls

#Region "  VARS (PRIVATE) "
       Private _TransmissionStatus As Boolean
       Private _TransmissionErrString As String
       ''' <summary>
       ''' Prefix for an error text returned by the server; LOGIN_ERR is appended when that text
       ''' mentions the e-mail address or password.
       ''' </summary>
       Private Const ERR_MSG As String = "ABC Mouse reports the following problem..." & vbNewLine & vbNewLine
       Private Const UNEXPECTED_ERR As String = "An unexpected error occurred..." & vbNewLine & vbNewLine
       Private Const DATA_SUCCESS As String = "Message from ABC Mouse:" & vbNewLine & vbNewLine
       Private Const LOGIN_ERR As String = "If you really can’t remember your email address or password you can try the ""forgot password"" link which will take you to the ABC Mouse website."
       ''' <summary>
       ''' Used when both keys are present but both values are empty.
       ''' </summary>
       Private Const RESPONSE_UNKNOWN As String = "Unable to determine the success or failure of the import. The response was not as expected."

#End Region 'VARS

#Region " Properties "

       Public Property TransmissionStatus() As Boolean
           Get
               Return _TransmissionStatus
           End Get
           Set(ByVal value As Boolean)
               _TransmissionStatus = value
           End Set
       End Property

       Public Property TransmissionErrString() As String
           Get
               Return _TransmissionErrString
           End Get
           Set(ByVal value As String)
               _TransmissionErrString = value
           End Set
       End Property

#End Region

#Region " Constructor "

       ''' <summary>
       ''' Starts the message empty so it can be read before any transmission; the status starts
       ''' False.
       ''' </summary>
       Public Sub New()
           Me.TransmissionErrString = String.Empty
       End Sub

#End Region

#Region "  METHODS (PUBLIC) "

       ''' <summary>
       ''' Read the two properties afterwards: every path, including thrown exceptions, sets both.
       ''' </summary>
       Public Sub LogInAndTransmitData(ByVal email As String, ByVal password As String, ByVal data As StringBuilder)
           Try
               Dim transmitUrl As Uri = New Uri(My.Settings.AbcKotUrl)
               Using ms As New MemoryStream
                   Dim utf8 As New UTF8Encoding
                   Dim dataBytes As Byte() = utf8.GetBytes(data.ToString)
                   ms.Write(dataBytes, 0, dataBytes.Length)
                   ms.Flush()
                   ' Rewinds after writing so the upload reads the CSV from its first byte instead
                   ' of an empty remainder.
                   ms.Position = 0

                   ' One file part with field and file name "file" and content type text/csv;
                   ' email and password travel as plain form fields beside it.
                   Dim files As FileToUpload() = New FileToUpload() {New FileToUpload(ms, "file", "file", "text/csv")}
                   Dim nvc As NameValueCollection = New NameValueCollection(2)
                   nvc.Add("email", email)
                   nvc.Add("password", password)
                   ' ParseResponse throws on an empty or unrecognised reply, which the Catch below
                   ' turns into a failed status.
                   Dim response As ParsedResponse = ParseResponse(AbcMouse.UploadHelper.Upload(transmitUrl.AbsoluteUri, files, nvc))

                   If response.err.Length = 0 Then
                       TransmissionStatus = True
                       TransmissionErrString = String.Concat(DATA_SUCCESS, response.suc)
                   Else
                       TransmissionStatus = False
                       ' Case-insensitive search; for example a reply error "Invalid E-mail
                       ' address or password" adds the forgot-password hint.
                       If response.err.ToLower.IndexOf("e-mail address or password") <> -1 Then
                           TransmissionErrString = String.Concat(ERR_MSG, response.err, vbNewLine & vbNewLine, LOGIN_ERR)
                       Else
                           TransmissionErrString = String.Concat(ERR_MSG, response.err)
                       End If
                   End If
               End Using
           Catch ex As Exception
               ' Covers a bad URL setting, upload failures and parse errors alike.
               TransmissionStatus = False
               TransmissionErrString = String.Concat(UNEXPECTED_ERR, ex.Message)
           End Try
       End Sub
#End Region

#Region  " METHODS (PRIVATE) "
       ''' <summary>
       ''' Finds values by text search rather than a JSON parser, using only the first occurrence of
       ''' each quoted key.
       ''' </summary>
       Private Function ParseResponse(ByVal rawResponse As String) As ParsedResponse
           If Not rawResponse Is Nothing Then
               rawResponse = rawResponse.Trim
           End If

           If String.IsNullOrEmpty(rawResponse) Then
               Throw New ApplicationException("The Response was Null Or Empty")
           End If

           Dim bHasErr As Boolean = rawResponse.IndexOf("""err""") > -1
           Dim bHasSuc As Boolean = rawResponse.IndexOf("""suc""") > -1

           If bHasErr And bHasSuc Then
               ' For {"err":"","suc":"ok"}, i is 1, the first quote at or after i+5 is at 7, so f
               ' is 8 and l is 8, giving an empty err; the same steps give "ok" for suc.
               Dim i As Integer = rawResponse.IndexOf("""err""")
               Dim f As Integer = rawResponse.IndexOf(""""c, i + 5) + 1
               Dim l As Integer = rawResponse.IndexOf(""""c, f)
               Dim errText As String = rawResponse.Substring(f, l - f).Trim

               i = rawResponse.IndexOf("""suc""")
               f = rawResponse.IndexOf(""""c, i + 5) + 1
               l = rawResponse.IndexOf(""""c, f)
               Dim suc As String = rawResponse.Substring(f, l - f).Trim

               ' A non-empty error wins even when a success text is also present.
               If errText.Length > 0 Then
                   Return New ParsedResponse(errText, String.Empty)
               ElseIf suc.Length > 0 Then
                   Return New ParsedResponse(String.Empty, suc)
               Else
                   Return New ParsedResponse(RESPONSE_UNKNOWN, String.Empty)
               End If
           End If

           ' Reached whenever either key is absent.
           Throw New ApplicationException("Invalid Response, invalid JSON string missing err and suc values.")

       End Function
#End Region 'PRIVATE

       ''' <summary>
       ''' Carries either an error or a success text, with JSON-escaped "\/" turned back into "/",
       ''' so "a\/b" becomes "a/b"; both arguments must be non-null.
       ''' </summary>
       Private Class ParsedResponse
           Public Sub New(ByVal errStr As String, ByVal sucString As String)
               err = ""
               suc = ""

               errStr = errStr.Replace("\/", "/")
               sucString = sucString.Replace("\/", "/")

               Me.err = errStr
               Me.suc = sucString

           End Sub

           Public Property err() As String
               Get
                   Return _err
               End Get
               Set(ByVal Value As String)
                   _err = Value
               End Set
           End Property
           Private _err As String

           Public Property suc() As String
               Get
                   Return _suc
               End Get
               Set(ByVal Value As String)
                   _suc = Value
               End Set
           End Property
           Private _suc As String
       End Class
End Class
