''' <summary>
''' Holds a user account's ids, login name, group, active flag and name parts, with strings starting
''' empty. DisplayName ignores title and middle initial, so "Ann" and "Lee" give "Ann Lee", and
''' unset names give one space.
''' </summary>
Friend NotInheritable Class ZalnevelUserInfo
	Public Property UserId() As Integer
	Public Property Title() As String = String.Empty
	Public Property PersonId() As Integer
	Public Property Identifier() As String = String.Empty
	Public Property UserName() As String = String.Empty
	Public Property UserGroupTID() As Integer
	Public Property IsActive() As Boolean
	Public Property FirstName() As String = String.Empty
	Public Property MiddleInit() As String = String.Empty
	Public Property LastName() As String = String.Empty
	Public ReadOnly Property DisplayName() As String
		Get
			Return Me.FirstName & " " & Me.LastName
		End Get
	End Property
End Class
