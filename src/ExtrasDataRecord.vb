''' <summary>
''' Plain field record keyed by ids, a type byte and school; both data strings start empty.
''' </summary>
Friend NotInheritable Class ExtrasDataRecord
	Public ExtrasDataId_Pk As Integer
	Public ExtraID As Integer
	Public RecordType As Byte
	Public SchoolId As Integer
	Public KeyValue As String
	Public Data1 As String = String.Empty
	Public Data2 As String = String.Empty

End Class
