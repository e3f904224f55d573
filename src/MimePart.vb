#Region " Namespaces "

Imports System.Text
Imports System.IO

Imports System.Collections.Specialized

#End Region

Friend MustInherit Class MimePart

	' ########################################################################################
	' #  CONSTRUCTOR
	' ########################################################################################

#Region " CONSTRUCTOR "

	Protected Sub New()
		Me._headers = New NameValueCollection()

	End Sub

#End Region

	' ########################################################################################
	' #  PUBLIC PROPERTIES
	' ########################################################################################

#Region " PUBLIC PROPERTIES "

	''' <summary>
	''' Get the MIME headers for this part.
	''' </summary>
	Public ReadOnly Property Headers As NameValueCollection
		Get
			Return _headers
		End Get
	End Property

	''' <summary>
	''' Gets the MIME header data for this MimePart in byte array form.
	''' </summary>
	Public ReadOnly Property Header As Byte()
		Get
			Return _header
		End Get
	End Property

	''' <summary>
	''' Gets the stream holding the content of this MimePart.
	''' </summary>
	Public MustOverride ReadOnly Property Data As Stream

#End Region

	' ########################################################################################
	' #  PUBLIC METHODS
	' ########################################################################################

#Region " PUBLIC METHODS "

	' Creates the header data in byte array form, returning the total length of this part.
	Public Function GenerateHeaderFooterData(boundary As String) As Long
		Dim sb As New StringBuilder()
		sb.Append("--")
		sb.Append(boundary)
		sb.AppendLine()

		For Each key As String In _headers.AllKeys
			sb.Append(key)
			sb.Append(": ")
			sb.AppendLine(_headers(key))
		Next

		sb.AppendLine()
		_header = Encoding.UTF8.GetBytes(sb.ToString())

		Return _header.Length + Me.Data.Length + 2L
	End Function

#End Region

	' ########################################################################################
	' #  PRIVATE DATA
	' ########################################################################################

#Region " PRIVATE DATA "

	Private _headers As NameValueCollection

	Private _header As Byte()

#End Region
End Class
