#Region " Namespaces "

Imports System.Net

Imports System.Text

Imports System.Collections.Specialized

#End Region

''' <summary>
''' Posts one tracking record per call to a remote endpoint and turns the plain-text reply into an
''' allow or deny answer, keeping any server-supplied denial text in shared state for
''' AccessDeniedMessage.
''' </summary>
Friend NotInheritable Class ExtraTracking

    ' ########################################################################################
    ' #  PRIVATE CONSTANTS
    ' ########################################################################################

#Region " PRIVATE CONSTANTS "

    ''' <summary>
    ''' Form target for PostExtraTrackingRecord; its reply is read as text by ParseResponse.
    ''' </summary>
    Private Const TRACKING_URL As String = "https://www.extras-portal.example/registration/submit_extra_information.aspx"

    Private Const STANDARD_DENIED_MESSAGE As String = _
        "The functionality that this Extra provides is no longer supported by Zalnevel.  We apologize for any inconvenience that this may cause."

    ''' <summary>
    ''' Shown instead of a server reason equal to "version update required", compared without regard
    ''' to case.
    ''' </summary>
    Private Const STANDARD_VERSION_MESSAGE As String = _
        "Your version of this Extra does not meet the minimum version requirement. You will need to update to the most recent version." & _
        ControlChars.NewLine & ControlChars.NewLine & _
        "Close the Extra and return to Zalnevel:" & ControlChars.NewLine & _
        "Use the (Utilities - Zalnevel Extras - Add/Enable Extras) menu item to take you directly to the Extras download page."

#End Region

    ' ########################################################################################
    ' #  PRIVATE VARIABLES
    ' ########################################################################################

#Region " PRIVATE VARIABLES "

    ''' <summary>
    ''' Held as UTF-8 bytes and turned back into the same string when sent as the CS form field.
    ''' </summary>
    Private Shared CS As Byte() = Encoding.UTF8.GetBytes("YOUR_EXTRA_CHECKSUM_PLACEHOLDER")

    ''' <summary>
    ''' Shared by all callers: cleared at the start of each post and set only when ParseResponse
    ''' sees a pipe-separated denial, so AccessDeniedMessage should be read right after the call
    ''' that returned False.
    ''' </summary>
    Private Shared _specificDeniedMessage As String = String.Empty

#End Region

    ' ########################################################################################
    ' #  PUBLIC PROPERTIES
    ' ########################################################################################

#Region " PUBLIC PROPERTIES "

    ''' <summary>
    ''' An empty stored reason gives the standard message; a non-empty one is returned as is unless
    ''' it is the version keyword.
    ''' </summary>
    Public Shared ReadOnly Property AccessDeniedMessage As String
        Get
            If _specificDeniedMessage <> String.Empty Then
                If _specificDeniedMessage.ToLower = "version update required" Then
                    Return STANDARD_VERSION_MESSAGE
                Else
                    Return _specificDeniedMessage
                End If
            End If

            Return STANDARD_DENIED_MESSAGE
        End Get
    End Property

#End Region

    ' ########################################################################################
    ' #  PUBLIC METHODS
    ' ########################################################################################

#Region " PUBLIC METHODS "

    ''' <summary>
    ''' Returns False only when the server explicitly denies the record; invalid arguments throw
    ''' before any request, while any exception during truncation, posting or parsing returns True.
    ''' </summary>
    Public Shared Function PostExtraTrackingRecord(companyID As Integer, extraID As Integer, schoolID As Integer, zalnevelUser As String, data1 As String, data2 As String, extraVersion As String) As Boolean
        If companyID < 1 Then
            Throw New ArgumentOutOfRangeException("companyID")
        End If
        ' Requires exactly eight digits, 10000000 to 99999999; the earlier check matters because
        ' -1234567 also has eight characters.
        If companyID.ToString.Length <> 8 Then
            Throw New ArgumentOutOfRangeException("companyID")
        End If
        If extraID < 1 Then
            Throw New ArgumentOutOfRangeException("extraID")
        End If
        ' -1 is accepted as a special value; 0 and any other negative are rejected.
        If schoolID < 1 AndAlso schoolID <> -1 Then
            Throw New ArgumentOutOfRangeException("schoolID")
        End If
        ' Appending String.Empty turns Nothing into an empty string, so a null or blank user is
        ' reported by the check below rather than failing on Trim.
        zalnevelUser = (zalnevelUser & String.Empty).Trim
        If zalnevelUser = String.Empty Then
            Throw New ArgumentNullException("zalnevelUser")
        End If
        ' The version is not trimmed, so a whitespace-only value passes.
        If String.IsNullOrEmpty(extraVersion) Then
            Throw New ArgumentNullException("extraVersion")
        End If
        data1 = (data1 & String.Empty).Trim
        data2 = (data2 & String.Empty).Trim
        _specificDeniedMessage = String.Empty

        Try
            ' Each text field is cut to 255 characters after trimming.
            If zalnevelUser.Length > 255 Then
                zalnevelUser = zalnevelUser.Substring(0, 255)
            End If
            If data1.Length > 255 Then
                data1 = data1.Substring(0, 255)
            End If
            If data2.Length > 255 Then
                data2 = data2.Substring(0, 255)
            End If

            Dim response As String = String.Empty

            Using wc As New WebClient
                Dim nvc As NameValueCollection = New NameValueCollection(8)
                nvc.Add("CS", System.Text.Encoding.UTF8.GetString(CS))
                nvc.Add("BID", companyID.ToString)
                nvc.Add("ExtraID", extraID.ToString)
                nvc.Add("SchoolID", schoolID.ToString)
                nvc.Add("ZalnevelUser", zalnevelUser)
                nvc.Add("Data1", data1)
                nvc.Add("Data2", data2)
                nvc.Add("ExtraVersion", extraVersion)

                ' UploadValues sends the eight fields as a URL-encoded POST body; the reply bytes
                ' are decoded as UTF-8 and trimmed before parsing.
                Dim responseBytes As Byte() = wc.UploadValues(TRACKING_URL, "POST", nvc)
                response = New UTF8Encoding().GetString(responseBytes).Trim
            End Using

            Return ParseResponse(response)
        Catch
            Return True
        End Try
    End Function

#End Region

    ' ########################################################################################
    ' #  PRIVATE METHODS
    ' ########################################################################################

#Region " PRIVATE METHODS "

    Private Shared Function ParseResponse(responseBody As String) As Boolean
        Try
            ' "true" and "false" match in any case; any other reply must be exactly two
            ' pipe-separated parts, so "no|Extra retired" stores "Extra retired" and returns
            ' False, while "abc" or "a|b|c" return True.
            If responseBody.ToLower = "true" Then
                Return True
            ElseIf responseBody.ToLower = "false" Then
                Return False
            Else
                Dim parts As String() = responseBody.Split("|"c)
                If parts.Length <> 2 Then
                    Return True
                End If
                If parts(0).ToLower = "true" Then
                    Return True
                End If
                _specificDeniedMessage = parts(1).Trim
                Return False
            End If
        Catch
            Return True
        End Try
    End Function

#End Region

End Class
