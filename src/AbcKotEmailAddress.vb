''' <summary>
''' Tracks an email address as loaded and as edited; PK -1 means no stored row.
''' </summary>
Friend NotInheritable Class AbcKotEmailAddress
  Public Property PK As Integer = -1
  Public Property AsLoadedEmailAddress As String = String.Empty
  Public Property CurrentEmailAddress As String = String.Empty
End Class
