''' <summary>
''' Tracks a tracking item id as loaded and as edited; PK -1 means no stored row.
''' </summary>
Public Class AbcKotTrackingItemId
  Public Property PK As Integer = -1
  Public Property AsLoadedTrackingItemId As Integer = -1
  Public Property CurrentTrackingItemId As Integer = -1
End Class
