#Region " Namespace "

Imports System.IO
Imports System.Text

#End Region

''' <summary>
''' MimePart whose Data is a UTF-8 in-memory copy of the last string assigned to StringData, or
''' Nothing before any assignment.
''' </summary>
Friend NotInheritable Class StringMimePart
	Inherits MimePart

	' ########################################################################################
	' #  PUBLIC PROPERTIES 
	' ########################################################################################

#Region " PUBLIC PROPERTIES "

	Public WriteOnly Property StringData As String
		Set(value As String)
			' Each assignment builds a fresh stream at position 0; "é" becomes two bytes, and a
			' Nothing value makes GetBytes throw.
			_data = New MemoryStream(Encoding.UTF8.GetBytes(value))
		End Set
	End Property

	Public Overrides ReadOnly Property Data As Stream
		Get
			Return _data
		End Get
	End Property

#End Region

	' ########################################################################################
	' #  PRIVATE DATA
	' ########################################################################################

#Region " PRIVATE DATA "

	Private _data As Stream

#End Region

End Class
