' Builds a tab-delimited text export for one school. CreateAbcData loads its classrooms and
' enrolled children and notes which classrooms are some child's primary one. It writes a version
' line, then Teachers, Classes and Students rows into one shared StringBuilder. Every row must
' pass IsInClassroomFilter, and MakeId prefixes every ID with the bamId. The builder, filter and
' classroom list are fields that only CreateAbcData sets, so the private Add methods work only
' during that call.
Imports System.Text


Friend NotInheritable Class AbcTransmissionData

#Region " Fields "

    Private _sb As StringBuilder
    Private _schoolId As Integer
    Private _bamId As Integer
    Private _classroomIdsFilter As String
    Private _uniquePrimaryClassroomIDs As List(Of Integer)

    Private Const _delimiter As String = vbTab

#End Region


#Region " Constructors "

    ''' <summary>
    ''' Both IDs must be at least 1. Otherwise the constructor throws ArgumentOutOfRangeException,
    ''' naming the bad parameter.
    ''' </summary>
    Public Sub New(schoolId As Integer, bamId As Integer)
        If schoolId < 1 Then Throw New ArgumentOutOfRangeException("schoolId")
        If bamId < 1 Then Throw New ArgumentOutOfRangeException("bamId")

        _schoolId = schoolId
        _bamId = bamId
    End Sub

#End Region


#Region " Properties "

    ''' <summary>
    ''' Counts only the Students rows actually written. CreateAbcData resets it to 0, so it reflects
    ''' the most recent call.
    ''' </summary>
    Private _EnrolledChildCount As Integer
    Friend Property EnrolledChildCount() As Integer
        Get
            Return _EnrolledChildCount
        End Get
        Set
            _EnrolledChildCount = Value
        End Set
    End Property

#End Region


#Region " Methods "

    Friend Function CreateAbcData(classroomIdsFilter As String) As StringBuilder
        ' A Nothing or empty filter matches no classroom, so only the version line is written.
        ' Commas around the list let each ID be matched whole.
        _classroomIdsFilter = "," & If(classroomIdsFilter, "") & ","
        ' A new builder for each call keeps earlier output from being appended to. The 3000 is
        ' only an initial capacity.
        _sb = New StringBuilder(3000)

        EnrolledChildCount = 0

        Dim dtClassrooms = StoredProcedures.GetClassroomInfoForSchool(_schoolId)
        Dim dictChildren = StoredProcedures.GetEnrolledChildInfo(_schoolId)

        'Build a list to keep track of the unique
        'WorkAreaIDs that will represent Teachers and Classes
        _uniquePrimaryClassroomIDs = New List(Of Integer)(99)
        ' Each distinct primary classroom ID is added once. Only classrooms with at least one
        ' enrolled child can later become Teachers or Classes rows.
        For Each childId In dictChildren.Keys
            If Not _uniquePrimaryClassroomIDs.Contains(dictChildren(childId).PrimaryClassroomID) Then
                _uniquePrimaryClassroomIDs.Add(dictChildren(childId).PrimaryClassroomID)
            End If
        Next

        ' This writes "Version", a tab and "1S". The line ends with Environment.NewLine, while the
        ' row templates end with vbCrLf.
        _sb.AppendFormat("{1}{0}{2}" & Environment.NewLine, _delimiter, "Version", "1S")

        'Add Teachers
        'Add Classes
        'Add Students 
        AddTeachers(dtClassrooms)
        AddClassrooms(dtClassrooms)
        AddStudents(dictChildren)

        Return _sb
    End Function

    Private Sub AddTeachers(dtClassrooms As DataTable)

        Const ROW_TEMPLATE As String = "{1}{0}{2}{0}{3}{0}{4}{0}{5}" & vbCrLf
        Const DataType As String = "Teachers"

        For i = 0 To dtClassrooms.Rows.Count - 1
            ' DirectCast needs the WorkAreaID cell to hold a boxed Integer. Any other type, or
            ' DBNull, throws InvalidCastException.
            If _uniquePrimaryClassroomIDs.Contains(DirectCast(dtClassrooms.Rows(i)("WorkAreaID"), Integer)) Then
                If IsInClassroomFilter(dtClassrooms.Rows(i)("WorkAreaID").ToString()) Then
                    _sb.AppendFormat(
                        ROW_TEMPLATE,
                        _delimiter,
                        DataType,
                        MakeId(dtClassrooms.Rows(i)("WorkAreaID").ToString()),                        'ID
                        dtClassrooms.Rows(i)("WorkAreaName").ToString(),                              'FirstName
                        MakeTeacherUserName(dtClassrooms.Rows(i)("WorkAreaName").ToString(),           'Username
                                            dtClassrooms.Rows(i)("WorkAreaID").ToString()),
                        My.Settings.TeacherPassword                                                   'Password
                    )
                End If
            End If
        Next

    End Sub

    Private Sub AddClassrooms(dtClassrooms As DataTable)

        Const ROW_TEMPLATE As String = "{1}{0}{2}{0}{3}{0}{4}" & vbCrLf
        Const DataType As String = "Classes"

        For i = 0 To dtClassrooms.Rows.Count - 1
            ' These are the same two checks as in AddTeachers, so Classes rows cover exactly the
            ' classrooms that got Teachers rows. ID and Code both hold the prefixed classroom ID.
            If _uniquePrimaryClassroomIDs.Contains(DirectCast(dtClassrooms.Rows(i)("WorkAreaID"), Integer)) Then
                If IsInClassroomFilter(dtClassrooms.Rows(i)("WorkAreaID").ToString()) Then
                    _sb.AppendFormat(
                        ROW_TEMPLATE,
                        _delimiter,
                        DataType,
                        MakeId(dtClassrooms.Rows(i)("WorkAreaID").ToString()),          'ID
                        MakeId(dtClassrooms.Rows(i)("WorkAreaID").ToString()),          'Code
                        dtClassrooms.Rows(i)("WorkAreaName").ToString() 'Name                                     
                    )
                End If
            End If
        Next

    End Sub

    Private Sub AddStudents(dictStudents As Dictionary(Of Integer, ChildInfo))

        Const ROW_TEMPLATE As String = "{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}" & vbCrLf
        Const DataType As String = "Students"
        Dim today As Date = Date.Today

        For Each childId In dictStudents.Keys
            ' A child with PrimaryClassroomID 0 or less is skipped, even if the filter lists that
            ' number.
            If dictStudents(childId).PrimaryClassroomID > 0 Then
                If IsInClassroomFilter(dictStudents(childId).PrimaryClassroomID.ToString()) Then
                    ' ParentEmail must not be Nothing, because ToLower is called on it. The
                    ' teacher code column is always written empty.
                    _sb.AppendFormat(
                        ROW_TEMPLATE,
                        _delimiter,
                        DataType,
                        MakeId(dictStudents(childId).ChildSchoolID.ToString()),            'ID
                        MakeId(dictStudents(childId).PrimaryClassroomID.ToString()),    'ClassID
                        GetStudentName(dictStudents(childId).FirstName, dictStudents(childId).LastName),     'Name (FirstName and LastName)
                        dictStudents(childId).ParentEmail.ToLower(),      'UserName
                        "",     'Teacher Code   'THERE IS NO TRANSLATION FOR THE TEACHER ID CONCEPT AT LEAST NOT PHYSICALLY REPRESENTED IN OUR MATERIALIZED TABLE
                        dictStudents(childId).Gender)       'Gender

                    EnrolledChildCount += 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' This joins the two with no separator: bamId 7 and id "12" give "712".
    ''' </summary>
    Private Function MakeId(ByVal id As String) As String
        Return String.Concat(_bamId.ToString(), id)
    End Function


    ''' <summary>
    ''' The ID's text, between commas, is searched for in the filter string, so only a whole ID in
    ''' the list matches.
    ''' </summary>
    Private Function IsInClassroomFilter(ByVal classroomId As String) As Boolean
        ' With filter ",3,12,", classroomId "2" searches for ",2," and fails, while "12" finds
        ' ",12,".
        Return _classroomIdsFilter.IndexOf("," & classroomId & ",", StringComparison.Ordinal) > -1
    End Function

    Private Function MakeTeacherUserName(ByVal classroomName As String, ByVal classroomId As String) As String
        Dim result As String = String.Empty

        For Each ch In classroomName.ToCharArray()
            If Char.IsLetterOrDigit(ch) Then
                result &= ch
                If result.Length > 19 Then
                    Exit For
                End If
            End If
        Next

        Return String.Format("{0}{1}{2}{3}", result, _bamId.ToString(), classroomId, "@me.com").ToLower()
    End Function

    Private Function GetStudentName(first As String, last As String) As String
        ' Trim drops the joining space when one part is empty, so "Ann" and "" give "Ann". Longer
        ' names are then cut to their first 25 characters.
        Dim fullname As String = String.Format("{0} {1}", first, last).Trim()
        If fullname.Length > 25 Then
            fullname = fullname.Substring(0, 25)
        End If
        Return fullname
    End Function

#End Region

End Class
