' Carries a school's id, code, name and region name, plus a selected flag.
Namespace DataTypes
Public Class SchoolInfoShort
	Public Sub New()
	End Sub

	Public Property IsSelected As Boolean
	Public Property RegionName As String
	Public Property SchoolId As Integer
	Public Property SchoolCode As String
	Public Property SchoolName As String

End Class
End Namespace
