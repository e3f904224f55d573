#Region " Namespace "

Imports System.IO

#End Region

''' <summary>
''' MimePart whose Data is whichever stream was last passed to SetStream, and Nothing before that.
''' </summary>
Friend NotInheritable Class StreamMimePart
	Inherits MimePart

	' ########################################################################################
	' #  PUBLIC METHODS
	' ########################################################################################

#Region " PUBLIC METHODS "

	''' <summary>
	''' Stores a reference to the caller's stream without rewinding it, so a reader starts at
	''' whatever position the caller left.
	''' </summary>
	Public Sub SetStream(stream As Stream)
		Me._data = stream
	End Sub

#End Region

	' ########################################################################################
	' #  PUBLIC PROPERTIES
	' ########################################################################################

#Region " PUBLIC PROPERTIES "

	Public Overrides ReadOnly Property Data As Stream
		Get
			' Returns the stored stream itself, so every reader shares its position.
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
