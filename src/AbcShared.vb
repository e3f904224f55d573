''' <summary>
''' Holds shared settings and objects for the whole process in Shared fields behind guarded
''' properties, alongside fixed integer constants and a minimum version string. The four object
''' properties must be assigned before they are read, because each getter throws rather than return
''' Nothing. The state is not tied to any instance and can be replaced at any time through the
''' setters, so every caller sees the last value assigned.
''' </summary>
Friend NotInheritable Class AbcShared

    Public Const EXTRA_ID As Integer = 10
    Public Const EXTRA_RECORD_EMAIL_ADDRESS As Integer = 1
    Public Const EXTRA_RECORD_TRACKING_ID As Integer = 2
	Public Const EXTRA_RECORD_SELECTED_SCHOOLS As Integer = 3
	Public Const EXTRA_RECORD_SELECTED_CLASSROOMS As Integer = 4

	Public Const MIN_AgeToIncludeInTransmission As Integer = 24
	Public Const MAX_AgeToIncludeInTransmission As Integer = 84

	Private Shared _zalnevelUser As ZalnevelUserInfo		'PERHAPS THIS SHOULD BE READONLY
	Private Shared _schoolInfo As SchoolInfo			'PERHAPS THIS SHOULD BE READONLY
	Private Shared _abcKotEmailAddress As AbcKotEmailAddress	'PERHAPS THIS SHOULD BE READONLY
	Private Shared _abcKotTrackingItemId As AbcKotTrackingItemId  'PERHAPS THIS SHOULD BE READONLY

    Public Shared Property ZalnevelUser() As ZalnevelUserInfo
        Get
            ' Reading fails fast: before the setter runs, this throws an ApplicationException
            ' instead of returning Nothing. Assigning Nothing makes later reads throw again. The
            ' other three properties follow the same rule.
            If _zalnevelUser Is Nothing Then Throw New ApplicationException("ZalnevelUser is not initialized")
            Return _zalnevelUser
        End Get
        Set(Value As ZalnevelUserInfo)
            _zalnevelUser = Value
        End Set
    End Property

    Public Shared Property SchoolInfo() As SchoolInfo
        Get
            If _schoolInfo Is Nothing Then Throw New ApplicationException("SchoolInfo is not initialized")
            Return _schoolInfo
        End Get
        Set(Value As SchoolInfo)
            _schoolInfo = Value
        End Set
    End Property

    Public Shared Property AbcKotEmailAddress() As AbcKotEmailAddress
        Get
            If _abcKotEmailAddress Is Nothing Then Throw New ApplicationException("AbcKotEmailAddress is not initialized")
            Return _abcKotEmailAddress
        End Get
        Set(Value As AbcKotEmailAddress)
            _abcKotEmailAddress = Value
        End Set
    End Property

    Public Shared Property AbcKotChildTrackingID() As AbcKotTrackingItemId
        Get
            If _abcKotTrackingItemId Is Nothing Then Throw New ApplicationException("AbcKotTrackingItemId is not initialized")
            Return _abcKotTrackingItemId
        End Get
        Set(Value As AbcKotTrackingItemId)
            _abcKotTrackingItemId = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed only through the read-only MinVersion property, so no outside code can change it.
    ''' </summary>
    Private Shared _minVersion As String = "10.2.4024.0"
    Public Shared ReadOnly Property MinVersion() As String
        Get
            Return _minVersion
        End Get
    End Property

End Class
