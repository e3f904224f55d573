''' <summary>
''' Holds a school's ids, names, code and region; DisplayName joins region and school with a hyphen,
''' so "North" and "Elm" give "North-Elm".
''' </summary>
Friend NotInheritable Class SchoolInfo
	Public Property SchoolId() As Integer
	Public Property RegionId() As Integer
	Public Property SchoolName() As String = String.Empty
	Public Property RegionName() As String = String.Empty
	Public Property Code() As String = String.Empty
	Public Property BamID() As Integer
	Public ReadOnly Property DisplayName() As String
		Get
			Return String.Format("{0}-{1}", Me.RegionName, Me.SchoolName)
		End Get
	End Property
End Class
