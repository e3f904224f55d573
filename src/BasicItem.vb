''' <summary>
''' Pairs a display text with an ID and a key. ToString returns the text, and CompareTo orders items
''' by comparing their text strings.
''' </summary>
Public NotInheritable Class BasicItem
    Implements IComparable

#Region " Constructors "

    ''' <summary>
    ''' The defaults are empty text, ID -1 and key 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _ItemText = String.Empty
        _ItemID = -1
        _primaryKey = 0
    End Sub

    ''' <summary>
    ''' The key stays at its default of 0. The text is stored as given, untrimmed, unlike through
    ''' the ItemText setter.
    ''' </summary>
    Public Sub New(itemText As String, itemID As Integer)
        MyBase.New()
        _ItemText = itemText
        _ItemID = itemID
    End Sub

    Public Sub New(itemText As String, itemID As Integer, primaryKey As Integer)
        MyBase.New()
        _ItemText = itemText
        _ItemID = itemID
        _primaryKey = primaryKey
    End Sub

#End Region

#Region " Properties "

    Private _ItemText As String
    Public Property ItemText() As String
        Get
            Return _ItemText
        End Get
        Set(
            ByVal Value As String
            )
            ' Values are stored trimmed, so " a " becomes "a". Passing Nothing throws
            ' NullReferenceException.
            _ItemText = Value.Trim()
        End Set
    End Property

    Private _ItemID As Integer
    Public Property ItemID() As Integer
        Get
            Return _ItemID
        End Get
        Set
            _ItemID = Value
        End Set
    End Property

    Private _primaryKey As Integer
    Public Property PrimaryKey() As Integer
        Get
            Return _primaryKey
        End Get
        Set
            _primaryKey = Value
        End Set
    End Property


    Public Overrides Function ToString() As String
        Return _ItemText
    End Function

#End Region

#Region " IComparable Implementation "

    ''' <summary>
    ''' Nothing or any non-BasicItem argument throws ArgumentException. If this item's text is
    ''' Nothing, which the constructors allow, the comparison throws NullReferenceException.
    ''' </summary>
    Public Function CompareTo(obj As [Object]) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is BasicItem Then
            Dim t As BasicItem = CType(obj, BasicItem)

            Return Me.ItemText.CompareTo(t.ItemText)
        Else
            Throw New ArgumentException("object is not a BasicItem")
        End If
    End Function

#End Region
End Class
