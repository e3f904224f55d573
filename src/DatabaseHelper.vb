''' <summary>
''' Keeps one shared connection string, set through a write-only property, and reads the database
''' version from the 'VER' extended property; any failure or missing value yields the empty Version
''' 0.0.
''' </summary>
Friend NotInheritable Class DatabaseHelper

	Private Shared _databaseConnection As String = String.Empty

	Public Shared WriteOnly Property DatabaseConnection As String
		Set(value As String)
			_databaseConnection = value
		End Set
	End Property

	Friend Shared Function GetConnectionString() As String
		Return _databaseConnection
	End Function

	Public Shared Function GetDatabaseVersion() As Version
		Dim databaseVersion As New Version()

		Try

			Using db As New SqlDataAccessLayer()
				db.CreateConnection(GetConnectionString())

				db.Query = "SELECT value FROM fn_listextendedproperty('VER', default, default, default, default, default, default)"

				Dim result As Object = db.ExecuteScalar()

				If result IsNot Nothing Then
					Dim versionString As String = result.ToString()

					If versionString.Split("."c).Length = 3 Then
						versionString &= ".0"
					End If

					databaseVersion = New Version(versionString)
				End If

			End Using

		Catch
		End Try

		Return databaseVersion
	End Function

End Class
