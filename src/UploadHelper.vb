#Region " Namespaces "

Imports System.Net
Imports System.Collections.Generic
Imports System.IO
Imports System.Text

Imports System.Collections.Specialized

#End Region

Friend NotInheritable Class UploadHelper

	' ########################################################################################
	' #  PUBLIC METHODS
	' ########################################################################################

#Region " PUBLIC METHODS "

	''' <summary>
	''' Uploads the specified files to the specified URL by creating a new HttpWebRequest
	''' and populating the request with the specified form fields and files.  It then returns the
	''' response body as a string.
	''' </summary>
	''' <param name="url">The url to upload the files and form fields to.</param>
	''' <param name="files">An array of FileToUpload containing the content and information
	''' regarding the files that are to be uploaded.</param>
	''' <param name="form">A collection of key/value pairs representing the form fields to upload.</param>
	Public Shared Function Upload(url As String, files As FileToUpload(), form As NameValueCollection) As String
		Using stream As Stream = Upload(DirectCast(Net.WebRequest.Create(url), HttpWebRequest), files, form).GetResponseStream()

			Using reader As New StreamReader(stream)
				Return reader.ReadToEnd()
			End Using

		End Using
	End Function

	''' <summary>
	''' Uploads the specified files using the specified HttpWebRequest, returning the HttpWebResponse of the upload.
	''' </summary>
	''' <param name="req">The HttpWebRequest to upload the files and form fields to.  The HttpWebRequest must be
	''' created and set up prior to invoking this method.</param>
	''' <param name="files">An array of FileToUpload containing the content and information
	''' regarding the files that are to be uploaded.</param>
	''' <param name="form">A collection of key/value pairs representing the form fields to upload.</param>
	Public Shared Function Upload(req As HttpWebRequest, files As FileToUpload(), form As NameValueCollection) As HttpWebResponse
		Dim mimeParts As New List(Of MimePart)()

		Try
			req.KeepAlive = True
			For Each key As String In form.AllKeys
				Dim mp As New StringMimePart()

				mp.Headers("Content-Disposition") = "form-data; name=""" & key & """"
				mp.StringData = form(key)

				mimeParts.Add(mp)
			Next key

			Dim unnamedFileCount As Integer = 0

			For Each file As FileToUpload In files
				Dim smp As New StreamMimePart()

				If String.IsNullOrEmpty(file.FieldName) Then
					unnamedFileCount += 1
					file.FieldName = "file" & unnamedFileCount
				End If

				smp.Headers("Content-Disposition") = "form-data; name=""" & file.FieldName & """; filename=""" & file.FileName & """"
				smp.Headers("Content-Type") = file.ContentType

				smp.SetStream(file.Data)

				mimeParts.Add(smp)
			Next file

			Dim boundary As String = "----------" & DateTime.Now.Ticks.ToString("x")

			req.ContentType = "multipart/form-data; boundary=" & boundary
			req.Method = "POST"

			Dim contentLength As Long = 0L
			Dim closingBoundary As Byte() = Encoding.UTF8.GetBytes("--" & boundary & "--" & vbCrLf)

			For Each mp As MimePart In mimeParts
				contentLength += mp.GenerateHeaderFooterData(boundary)
			Next mp

			req.ContentLength = contentLength + closingBoundary.Length

			Dim buffer As Byte() = New Byte(8191) {}
			Dim lineBreak As Byte() = Encoding.UTF8.GetBytes(vbCrLf)

			Using stream As Stream = req.GetRequestStream()

				' Write each part out to the stream
				For Each mp As MimePart In mimeParts
					stream.Write(mp.Header, 0, mp.Header.Length)

					Dim readLen As Integer = buffer.Length

					Do
						readLen = mp.Data.Read(buffer, 0, readLen)

						If readLen = 0 Then
							Exit Do
						End If

						stream.Write(buffer, 0, readLen)
					Loop

					mp.Data.Dispose()

					stream.Write(lineBreak, 0, lineBreak.Length)
				Next mp

				stream.Write(closingBoundary, 0, closingBoundary.Length)
			End Using

			' Request the response:
			Return DirectCast(req.GetResponse(), HttpWebResponse)
		Catch
			For Each mp As MimePart In mimeParts
				If mp.Data IsNot Nothing Then
					mp.Data.Dispose()
				End If
			Next mp

			Throw
		End Try
	End Function

#End Region

End Class
