''' <summary>
''' This class is declared in AbcMouse, not AbcMouse.DataTypes.
''' </summary>
Public Class ClassroomInfoShort

	Public Sub New()
	End Sub

	Public Property IsSelected As Boolean

	Public Property WorkAreaId As Integer

	Public Property ClassroomName As String

End Class
