' Holds one child's record: school and classroom ids, name parts, birth date, gender and parent
' email. The constructor takes the school id, and everything else is assigned afterwards through
' plain properties. Only Gender changes its input when set.
Option Strict On

Friend NotInheritable Class ChildInfo
	Private _PrimaryClassroomID As Integer
	Public Property PrimaryClassroomID() As Integer
		Get
			Return Me._PrimaryClassroomID
		End Get
		Set
			Me._PrimaryClassroomID = value
		End Set
	End Property
	Private _ChildSchoolID As Integer
	Public Property ChildSchoolID() As Integer
		Get
			Return Me._ChildSchoolID
		End Get
		Set
			Me._ChildSchoolID = value
		End Set
	End Property
	Private _LastName As String
	Public Property LastName() As String
		Get
			Return Me._LastName
		End Get
		Set
			Me._LastName = value
		End Set
	End Property
	Private _FirstName As String
	Public Property FirstName() As String
		Get
			Return Me._FirstName
		End Get
		Set
			Me._FirstName = value
		End Set
	End Property
	Private _MiddleInitial As String
	Public Property MiddleInitial() As String
		Get
			Return Me._MiddleInitial
		End Get
		Set
			Me._MiddleInitial = value
		End Set
	End Property
	Private _DOB As Date
	Public Property DOB() As Date
		Get
			Return Me._DOB
		End Get
		Set
			Me._DOB = value
		End Set
	End Property
	Public _gender As String
	Public Property Gender() As String
		Get
			Return Me._gender
		End Get
		Set
			' Appending an empty string turns a Nothing value into an empty string, so the setter
			' never stores Nothing.
			value += ""

			' The code "U" is stored as empty, so reading it back gives "" rather than "U"; any
			' other value is kept as given.
			If value = "U" Then
				Me._gender = String.Empty
			Else
				Me._gender = value
			End If
		End Set
	End Property
	Private _ParentEmail As String

	Public Property ParentEmail() As String
		Get
			Return Me._ParentEmail
		End Get
		Set
			Me._ParentEmail = value
		End Set
	End Property

	''' <summary>
	''' Only the school id is set here; the other properties keep their defaults (zero or Nothing)
	''' until assigned.
	''' </summary>
	Public Sub New(childSchoolId As Integer)

		Me.ChildSchoolID = childSchoolId

	End Sub

End Class
