' Static data-access helpers that run stored procedures and built SQL text through
' SqlDataAccessLayer, with most methods opening their own connection from
' DatabaseHelper.GetConnectionString. Settings for this extra live in G_ExtrasData rows keyed by
' ExtraID, RecordType, SchoolID and KeyValue: one email address per user, one child tracking item
' per school, and the selected schools and classrooms as comma lists in Data2. The Get methods
' fill AbcKotEmailAddress and AbcKotTrackingItemId with the PK and the as-loaded value. The
' matching Save methods insert or update only when the current value differs from those.
' GetEnrolledChildInfo chains several queries to build today's enrolled children and drops those
' tagged with the tracking item held in AbcShared.AbcKotChildTrackingID, so that value must be
' loaded first.
Imports System.ComponentModel
Imports System.Text
Imports AbcMouse.DataTypes
Imports Zalnevel.ExtrasAttribute

Friend NotInheritable Class StoredProcedures

  Friend Shared Function GetUserInfo(ByVal userId As Integer) As ZalnevelUserInfo
    Dim pui As New ZalnevelUserInfo
    Using datalayer As New SqlDataAccessLayer
      datalayer.CreateConnection(DatabaseHelper.GetConnectionString)
      datalayer.Query = "G_ZalneVelUser_Read"
      datalayer.AddParameter("@ZalneVelUserID", userId)
      Using dt As DataTable = datalayer.ExecuteDataTable()
        With pui
          .UserId = userId
          .Title = DirectCast(dt.Rows(0)("Title"), String)
          .Identifier = DirectCast(dt.Rows(0)("Identifier"), String)
          .UserName = DirectCast(dt.Rows(0)("UserName"), String)
          .UserGroupTID = DirectCast(dt.Rows(0)("UserGroupTID"), Integer)
          .IsActive = DirectCast(dt.Rows(0)("IsActive"), Boolean)
          .FirstName = DirectCast(dt.Rows(0)("FirstName"), String)
          .MiddleInit = DirectCast(dt.Rows(0)("MiddleInit"), String)
          .LastName = DirectCast(dt.Rows(0)("LastName"), String)
        End With
      End Using
    End Using
    Return pui
  End Function

  ''' <summary>
  ''' Reads school and region fields from the first row of G_Schools_Read, then reuses the same data
  ''' layer to run Utility_GetTNGInstallmentID and derive BamID. BamID keeps its default unless that
  ''' second query returns exactly one row.
  ''' </summary>
  Friend Shared Function GetSchoolInfo(ByVal schoolId As Integer) As SchoolInfo
    Dim sci As New SchoolInfo
    Using datalayer As New SqlDataAccessLayer
      datalayer.CreateConnection(DatabaseHelper.GetConnectionString)
      datalayer.Query = "G_Schools_Read"
      datalayer.AddParameter("@SchoolID", schoolId)
      Using dt As DataTable = datalayer.ExecuteDataTable()
        With sci
          .SchoolId = schoolId
          .RegionId = DirectCast(dt.Rows(0)("RegionID"), Integer)
          .SchoolName = DirectCast(dt.Rows(0)("SchoolName"), String)
          .RegionName = DirectCast(dt.Rows(0)("RegionName"), String)
          .Code = DirectCast(dt.Rows(0)("Code"), String)
        End With
      End Using

      datalayer.Query = "Utility_GetTNGInstallmentID"
      Using dt As DataTable = datalayer.ExecuteDataTable()
        If dt IsNot Nothing AndAlso dt.Rows.Count = 1 Then
          'Returns a guid but we want the first section to be used for our bam id.
          'ex: "00bb74ac-0000-0000-0000-000000000000"
          'We know the first 8 chars.  If the school guid ever changes, and AB-C Mouse IQ
          'is allowed to be installed multiple times then this line would need to change
          'with maybe a select script.  The main idea is that we need to identify the school
          'from bam's perspective and then impersonate a generic user for ZalneVel within bam.
          sci.BamID = Convert.ToInt32(Replace(DirectCast(dt.Rows(0)("value"), String), "-", "").Substring(0, 8), 16)
        End If
      End Using
    End Using
    Return sci
  End Function

  ''' <summary>
  ''' Returns the stored address for user.UserId with PK and AsLoadedEmailAddress filled and
  ''' CurrentEmailAddress left empty, or a blank object with PK -1 when none is stored. Callers set
  ''' CurrentEmailAddress and pass the object to SaveAbcMouseEmailAddressForZalnevelUser, which
  ''' compares the two values.
  ''' </summary>
  Friend Shared Function GetAbcMouseEmailAddressForZalnevelUser(ByVal schoolId As Integer, ByVal user As ZalnevelUserInfo) As AbcKotEmailAddress
    'StaffEmail20171026- This is what i expect to find
    DeleteBadAddressRecords()
    ' The purge above runs on every lookup and swallows its own errors, so a failed purge never
    ' stops the lookup.
    Dim retObj As AbcKotEmailAddress
    ' Email rows are keyed by KeyValue, which holds the user id as text, so the lookup uses
    ' UserId.ToString().
    Dim dic As Dictionary(Of String, ExtrasDataRecord) = GetExtrasDataRecords(schoolId, AbcShared.EXTRA_RECORD_EMAIL_ADDRESS)
    If dic.ContainsKey(user.UserId.ToString()) Then
      retObj = New AbcKotEmailAddress With {.PK = dic.Item(user.UserId.ToString()).ExtrasDataId_Pk, .AsLoadedEmailAddress = dic.Item(user.UserId.ToString()).Data1}
    Else
      retObj = New AbcKotEmailAddress
    End If
    Return retObj
  End Function

  Friend Shared Sub SaveAbcMouseEmailAddressForZalnevelUser(ByVal schoolId As Integer, ByVal address As AbcKotEmailAddress, ByVal user As ZalnevelUserInfo)
    'StaffEmail20171026-This is where I write user passed in notes email option.
    Using dl As New SqlDataAccessLayer
      dl.CreateConnection(DatabaseHelper.GetConnectionString)
      If (address.PK = -1 AndAlso address.CurrentEmailAddress <> String.Empty) Then
        dl.Query = "G_ExtrasData_InsertRecord"
        dl.AddParameter("@ExtraID", AbcShared.EXTRA_ID)
        dl.AddParameter("@RecordType", AbcShared.EXTRA_RECORD_EMAIL_ADDRESS)
        dl.AddParameter("@SchoolID", schoolId)
        ' KeyValue is the user id as text, matching how GetAbcMouseEmailAddressForZalnevelUser
        ' finds the row again; Data2 is unused and written empty.
        dl.AddParameter("@KeyValue", user.UserId.ToString())
        dl.AddParameter("@Data1", address.CurrentEmailAddress)
        dl.AddParameter("@Data2", "")
        dl.ExecuteNonQuery()
      ElseIf (address.PK <> -1 AndAlso (address.AsLoadedEmailAddress <> address.CurrentEmailAddress)) Then
        dl.Query = "G_ExtrasData_UpdateRecord"
        dl.AddParameter("@ExtraDataID", address.PK)
        dl.AddParameter("@ExtraID", AbcShared.EXTRA_ID)
        dl.AddParameter("@RecordType", AbcShared.EXTRA_RECORD_EMAIL_ADDRESS)
        dl.AddParameter("@SchoolID", schoolId)
        dl.AddParameter("@KeyValue", user.UserId.ToString())
        dl.AddParameter("@Data1", address.CurrentEmailAddress)
        dl.AddParameter("@Data2", "")
        dl.ExecuteNonQuery()
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Returns the school's tracking items for the TrackingEx description "Child" as the table from
  ''' G_TrackingItems_GetBySchoolIDTrackingExTID, with whatever rows it holds, including none.
  ''' </summary>
  Friend Shared Function GetTrackingItemsForSchool(ByVal schoolId As Integer) As DataTable
    Dim dt As DataTable
    Using dl As New SqlDataAccessLayer
      dl.CreateConnection(DatabaseHelper.GetConnectionString)
      dl.Query = "G_TrackingItems_GetBySchoolIDTrackingExTID"
      dl.AddParameter("@SchoolID", schoolId)
      dl.AddParameter("@TrackingExDesc", "Child")
      dt = dl.ExecuteDataTable()
    End Using
    Return dt
  End Function

  ''' <summary>
  ''' Saves the school's single child tracking item under KeyValue -1 with the same rule as the
  ''' email save. PK -1 with a current id other than -1 inserts; an existing PK with a changed id
  ''' updates; otherwise nothing is written. The id goes into Data1 as text and is parsed back by
  ''' GetAbcMouseChildTrackingItemId.
  ''' </summary>
  Friend Shared Sub SaveAbcMouseChildTrackingItemId(ByVal schoolId As Integer, ByVal trackingId As AbcKotTrackingItemId)
    Using dl As New SqlDataAccessLayer
      dl.CreateConnection(DatabaseHelper.GetConnectionString)
      If (trackingId.PK = -1 AndAlso trackingId.CurrentTrackingItemId <> -1) Then
        dl.Query = "G_ExtrasData_InsertRecord"
        dl.AddParameter("@ExtraID", AbcShared.EXTRA_ID)
        dl.AddParameter("@RecordType", AbcShared.EXTRA_RECORD_TRACKING_ID)
        dl.AddParameter("@SchoolID", schoolId)
        dl.AddParameter("@KeyValue", "-1")
        dl.AddParameter("@Data1", trackingId.CurrentTrackingItemId)
        dl.AddParameter("@Data2", "")
        dl.ExecuteNonQuery()
      ElseIf (trackingId.PK <> -1 AndAlso (trackingId.AsLoadedTrackingItemId <> trackingId.CurrentTrackingItemId)) Then
        dl.Query = "G_ExtrasData_UpdateRecord"
        dl.AddParameter("@ExtraDataID", trackingId.PK)
        dl.AddParameter("@ExtraID", AbcShared.EXTRA_ID)
        dl.AddParameter("@RecordType", AbcShared.EXTRA_RECORD_TRACKING_ID)
        dl.AddParameter("@SchoolID", schoolId)
        dl.AddParameter("@KeyValue", -1)
        dl.AddParameter("@Data1", trackingId.CurrentTrackingItemId)
        dl.AddParameter("@Data2", "")
        dl.ExecuteNonQuery()
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Loads the school's tracking record stored under KeyValue "-1"; with no records, PK and
  ''' AsLoadedTrackingItemId stay -1. If records exist but none is keyed "-1", the Item lookup
  ''' throws, and Data1 must parse as an integer or CType throws.
  ''' </summary>
  Friend Shared Function GetAbcMouseChildTrackingItemId(ByVal schoolId As Integer) As AbcKotTrackingItemId
    Dim retObj As New AbcKotTrackingItemId
    Dim dic As Dictionary(Of String, ExtrasDataRecord) = GetExtrasDataRecords(schoolId, AbcShared.EXTRA_RECORD_TRACKING_ID)
    If (dic IsNot Nothing AndAlso dic.Count > 0 AndAlso dic.Item("-1").SchoolId = schoolId) Then
      retObj.PK = dic.Item("-1").ExtrasDataId_Pk
      retObj.AsLoadedTrackingItemId = CType(dic.Item("-1").Data1, Integer)
    End If
    Return retObj
  End Function

  ''' <summary>
  ''' Looks up the TypeID of the "Child" entry in the TrackingEx type group; a missing or duplicated
  ''' type gives -1 instead of an exception, since only exactly one row is read.
  ''' </summary>
  Friend Shared Function GetTrackingExTidChild() As Integer
    Dim val As Integer = -1
    Using dl As New SqlDataAccessLayer
      dl.CreateConnection(DatabaseHelper.GetConnectionString)
      dl.Query = "G_TypesTable_ReadByGroupNameAndTypeDescription"
      dl.AddParameter("@GroupName", "TrackingEx")
      dl.AddParameter("@TypeDescription", "Child")
      Using dt As DataTable = dl.ExecuteDataTable()
        If (dt IsNot Nothing AndAlso dt.Rows.Count = 1) Then
          val = CType(dt.Rows(0)("TypeID"), Integer)
        End If
      End Using
    End Using
    Return val
  End Function

  ''' <summary>
  ''' Reads all G_ExtrasData rows for this extra, school and record type into a dictionary keyed by
  ''' KeyValue, with Data1 and Data2 trimmed. Each column is converted through its string form, so a
  ''' DBNull in a numeric column, or an ExtraID or RecordType above 255, throws during conversion.
  ''' </summary>
  Friend Shared Function GetExtrasDataRecords(ByVal schoolId As Integer, ByVal recordType As Integer) As Dictionary(Of String, ExtrasDataRecord)
    Dim dic As New Dictionary(Of String, ExtrasDataRecord)
    Using datalayer As New SqlDataAccessLayer
      datalayer.CreateConnection(DatabaseHelper.GetConnectionString)
      datalayer.Query = "G_ExtrasData_GetInfoByExtraIdSchoolIdTypeId"
      datalayer.AddParameter("@ExtraID", AbcShared.EXTRA_ID)
      datalayer.AddParameter("@SchoolID", schoolId)
      datalayer.AddParameter("@RecordType", recordType)
      Using dt As DataTable = datalayer.ExecuteDataTable()
        If (dt IsNot Nothing) Then
          For i As Integer = 0 To dt.Rows.Count - 1
            Dim rec As New ExtrasDataRecord
            With rec
              .ExtrasDataId_Pk = CInt(dt.Rows(i)("ExtraDataID").ToString)
              .ExtraID = CType(dt.Rows(i)("ExtraID").ToString, Byte)
              .RecordType = CType(dt.Rows(i)("RecordType").ToString, Byte)
              .SchoolId = CInt(dt.Rows(i)("SchoolID").ToString)
              .KeyValue = dt.Rows(i)("KeyValue").ToString
              .Data1 = dt.Rows(i)("Data1").ToString.Trim
              .Data2 = dt.Rows(i)("Data2").ToString.Trim
              ' Dictionary.Add throws on a repeated KeyValue, so two rows with the same key make
              ' the whole read fail; callers rely on one row per key.
              dic.Add(.KeyValue, rec)
            End With
          Next
        End If
      End Using
    End Using
    Return dic
  End Function

  ''' <summary>
  ''' Returns every classroom row for the school from AR_Classroom_GetAllInfoBySchoolID unchanged.
  ''' </summary>
  Friend Shared Function GetClassroomInfoForSchool(ByVal schoolId As Integer) As DataTable
    Dim dt As DataTable
    Using dl As New SqlDataAccessLayer
      dl.CreateConnection(DatabaseHelper.GetConnectionString)
      dl.Query = "AR_Classroom_GetAllInfoBySchoolID"
      dl.AddParameter("@SchoolID", schoolId)
      dt = dl.ExecuteDataTable()
    End Using
    Return dt
  End Function

  ''' <summary>
  ''' Builds the school's children enrolled today, keyed by ChildSchoolID, in three passes.
  ''' Enrollment rows decide who is included, a second query fills name, birth date, gender and
  ''' primary classroom, and a third fills ParentEmail. Children returned by
  ''' GetChildSchoolExTidsToExcludeByTracking are dropped before the later passes, and
  ''' ApplicationException is thrown when the enrollment query returns no rows at all.
  ''' </summary>
  Friend Shared Function GetEnrolledChildInfo(ByVal schoolId As Integer) As Dictionary(Of Integer, ChildInfo)
    Dim childDic As New Dictionary(Of Integer, ChildInfo)(300)
    Dim day As Date = Date.Today
    ' The enrollment window passed as @StartDate and @EndDate is the current local date, from
    ' midnight to 23:59:59.
    Dim dtStart As New Date(day.Year, day.Month, day.Day, 0, 0, 0)
    Dim dtEnd As New Date(day.Year, day.Month, day.Day, 23, 59, 59)
    ' Gathers the included ids as a comma list for the IN clauses of the two later queries.
    Dim sb As New StringBuilder(2000)
    Using datalayer As New SqlDataAccessLayer
      ' This list is fetched over its own connection before this one opens, and it reads
      ' AbcShared.AbcKotChildTrackingID, so the tracking item must already be loaded there.
      Dim childSchoolIdsToBeExcludedBasedOnTracking As List(Of Integer) = GetChildSchoolExTidsToExcludeByTracking(schoolId)
      datalayer.CreateConnection(DatabaseHelper.GetConnectionString)
      datalayer.Query = "G_TypesTable_ReadByGroupNameAndTypeDescription"
      datalayer.AddParameter("@GroupName", "EnrollmentStatus")
      datalayer.AddParameter("@TypeDescription", "Enrolled")
      Dim dt As DataTable = datalayer.ExecuteDataTable()
      ' The "Enrolled" status type must exist or Rows(0) throws; its TypeID goes to the enrollment
      ' query as @EnrolledTID.
      Dim typeIdEnrolled As Integer = DirectCast(dt.Rows(0)("TypeID"), Integer)

      datalayer.Query = "AR_Enrollment_LoadAllBySchoolID"
      datalayer.AddParameter("@SchoolID", schoolId)
      datalayer.AddParameter("@EnrolledTID", typeIdEnrolled)
      datalayer.AddParameter("@StartDate", dtStart)
      datalayer.AddParameter("@EndDate", dtEnd)
      dt = datalayer.ExecuteDataTable()
      If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
        Dim childSchoolId As Integer
        For i As Integer = 0 To dt.Rows.Count - 1
          childSchoolId = DirectCast(dt.Rows(i)("ChildSchoolID"), Integer)
          ' A child is skipped when excluded by tracking or already added, so repeated enrollment
          ' rows give one entry; e.g. rows 12, 12, 15 with 15 excluded give one entry and the list
          ' "12,".
          If (Not (childSchoolIdsToBeExcludedBasedOnTracking.Contains(childSchoolId) OrElse childDic.ContainsKey(childSchoolId))) Then
            childDic.Add(childSchoolId, New ChildInfo(childSchoolId))
            sb.Append(childSchoolId & ",")
          End If
        Next
      Else
        Throw New ApplicationException("There were no Enrolled children found in the current school.")
      End If
      ' Every enrolled child is excluded by tracking: there is no one to look up.
      If childDic.Count = 0 Then Return childDic

      ' TrimEnd drops the trailing comma, turning "12,15," into "12,15" for the IN list.
      datalayer.Query = GetChildInfoSQL(sb.ToString().TrimEnd(","))
      dt = datalayer.ExecuteDataTable()
      Dim cid As Integer
      For i As Integer = 0 To dt.Rows.Count - 1
        cid = DirectCast(dt.Rows(i)("ChildSchoolID"), Integer)
        ' Rows for ids not in the dictionary are ignored, and children with no matching row are
        ' left as constructed.
        If childDic.ContainsKey(cid) Then
          childDic.Item(cid).PrimaryClassroomID = DirectCast(dt.Rows(i)("PrimaryWorkAreaID"), Integer)
          childDic.Item(cid).LastName = dt.Rows(i)("LastName").ToString.Trim()
          childDic.Item(cid).FirstName = dt.Rows(i)("FirstName").ToString.Trim()
          childDic.Item(cid).MiddleInitial = dt.Rows(i)("MiddleInit").ToString.Trim()
          ' DOB and PrimaryWorkAreaID are cast directly, so a null in either column throws.
          childDic.Item(cid).DOB = DirectCast(dt.Rows(i)("DOB"), Date)
          childDic.Item(cid).Gender = dt.Rows(i)("Gender").ToString.Trim
          childDic.Item(cid).ParentEmail = String.Empty
        End If
      Next

      ' Parent rows arrive ordered by ChildSchoolID then ViewOrder and each row overwrites the
      ' last, so the final lives-with parent in view order decides the address; if that one fails
      ' IsEmailValid, ParentEmail ends empty even when an earlier parent's address was valid.
      datalayer.Query = GetParentEmailSQL(sb.ToString().TrimEnd(","))
      dt = datalayer.ExecuteDataTable()
      Dim tempParentEmail As String
      For i As Integer = 0 To dt.Rows.Count - 1
        cid = DirectCast(dt.Rows(i)("ChildSchoolID"), Integer)
        If (childDic.ContainsKey(cid)) Then
          ' Addresses are trimmed and lower-cased before being checked and stored.
          tempParentEmail = dt.Rows(i)("Email").ToString.Trim.ToLower
          If (IsEmailValid(tempParentEmail)) Then
            childDic.Item(cid).ParentEmail = tempParentEmail
          Else
            childDic.Item(cid).ParentEmail = String.Empty
          End If
        End If
      Next
    End Using
    Return childDic
  End Function

  ''' <summary>
  ''' Returns the distinct ChildSchoolIDs in the school tagged with the loaded child tracking item
  ''' under the Child tracking type. When no item was loaded the id is -1 and the query matches only
  ''' rows with that id. Any error is swallowed and yields an empty list, so no child is then
  ''' excluded.
  ''' </summary>
  Friend Shared Function GetChildSchoolExTidsToExcludeByTracking(ByVal schoolId As Integer) As List(Of Integer)
    Dim childSchoolIds As New List(Of Integer)
    Try
      Dim trackingTid As Integer = AbcShared.AbcKotChildTrackingID.AsLoadedTrackingItemId
      Using sdl As New SqlDataAccessLayer
        sdl.CreateConnection(DatabaseHelper.GetConnectionString)
        sdl.Query = GetExcludeByTrackingSQL(schoolId, GetTrackingExTidChild(), trackingTid)
        Dim dt As DataTable = sdl.ExecuteDataTable()
        If (dt IsNot Nothing) Then
          For i As Integer = 0 To dt.Rows.Count - 1
            Dim val As Integer = CType(dt.Rows(i)("ChildSchoolID"), Integer)
            ' A child with several matching tracking rows is added once.
            If (Not childSchoolIds.Contains(val)) Then
              childSchoolIds.Add(val)
            End If
          Next
        End If
      End Using
    Catch
    End Try
    Return childSchoolIds
  End Function

#Region " School Settings Form "

  ''' <summary>
  ''' Deletes every email-address record for this extra saved with SchoolID -1, across all users;
  ''' errors are swallowed so the lookup that calls it goes on regardless.
  ''' </summary>
  Private Shared Sub DeleteBadAddressRecords()
    Try
      Dim query As String = "DELETE FROM G_ExtrasData WHERE ExtraID = " & AbcShared.EXTRA_ID &
                            " AND RecordType = " & AbcShared.EXTRA_RECORD_EMAIL_ADDRESS & " AND SchoolID = -1"
      Using datalayer As New SqlDataAccessLayer
        datalayer.CreateConnection(DatabaseHelper.GetConnectionString)
        datalayer.Query = query
        datalayer.ExecuteNonQuery()
      End Using
    Catch
      'Do nothing here
    End Try
  End Sub

  ''' <summary>
  ''' Stores the selected school ids as one comma list. The built SQL deletes every selected-schools
  ''' record for this extra, then inserts a single row with SchoolID and KeyValue -1 and the list in
  ''' Data2, which GetAllSchoolsList reads back. With nothing selected, the row gets an empty Data2;
  ''' a null list writes nothing.
  ''' </summary>
  Friend Shared Sub SaveSchoolRecords(ByVal schoolsList As BindingList(Of SchoolInfoShort))
    If (schoolsList Is Nothing) Then Exit Sub
    Dim selectedSchoolCsv As String = ""
    For Each school As SchoolInfoShort In schoolsList
      If school.IsSelected Then
        selectedSchoolCsv &= school.SchoolId & ","
      End If
    Next
    ' Removes the trailing comma, e.g. "3,7," becomes "3,7".
    selectedSchoolCsv = selectedSchoolCsv.TrimEnd(",")
    Dim query As String = GetSaveSelectedSchoolsSQL(selectedSchoolCsv)
    Using datalayer As New SqlDataAccessLayer
      datalayer.CreateConnection(DatabaseHelper.GetConnectionString)
      datalayer.Query = query
      datalayer.ExecuteNonQuery()
    End Using
  End Sub

  ''' <summary>
  ''' Same pattern per school: the delete is limited to schoolId, and the inserted row uses schoolId
  ''' as both SchoolID and KeyValue, the key GetAllClassroomsList looks up, with the WorkAreaId list
  ''' in Data2.
  ''' </summary>
  Friend Shared Sub SaveClassroomRecords(ByVal schoolId As Integer, ByVal classRoomsList As BindingList(Of ClassroomInfoShort))
    If (classRoomsList Is Nothing) Then Exit Sub
    Dim selectedClassroomsCsv As String = ""
    For Each classroom As ClassroomInfoShort In classRoomsList
      If classroom.IsSelected Then
        selectedClassroomsCsv &= classroom.WorkAreaId & ","
      End If
    Next
    selectedClassroomsCsv = selectedClassroomsCsv.TrimEnd(",")
    Dim query As String = GetSaveSelectedClassroomsSQL(schoolId, selectedClassroomsCsv)
    Using datalayer As New SqlDataAccessLayer
      datalayer.CreateConnection(DatabaseHelper.GetConnectionString)
      datalayer.Query = query
      datalayer.ExecuteNonQuery()
    End Using
  End Sub

  Private Shared Function IsEmailValid(ByVal addr As String) As Boolean
    If String.IsNullOrEmpty(addr) Then
      Return False
    End If
    Dim atIndex As Integer = addr.IndexOf("@"c)
    Dim DotIndex As Integer = addr.IndexOf("."c)
    If (atIndex = -1) OrElse (DotIndex = -1) Then
      Return False
    End If

    If addr.IndexOf("@"c, atIndex + 1) <> -1 Then
      'An email address directly shouldn't have two @'s in the address.
      'What about if they try to email a change?
      Return False
    End If

    If addr.IndexOf("..", atIndex + 1, StringComparison.Ordinal) <> -1 Then
      'Can't have a domain portion with two dots in a row.
      Return False
    End If

    If (addr.StartsWith("@") OrElse addr.StartsWith(".")) OrElse (addr.EndsWith("@") OrElse addr.EndsWith(".")) Then
      'Can't start or end with restricted chars.
      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' childSchoolIds is spliced into the IN list, so it must be a non-empty comma list of integers,
  ''' as GetEnrolledChildInfo builds it.
  ''' </summary>
  Private Shared Function GetChildInfoSQL(ByVal childSchoolIds As String) As String
    Return "SELECT AR_ChildSchool.ChildSchoolID,AR_ChildSchool.PrimaryWorkAreaID,G_Person.LastName," &
                "G_Person.FirstName,G_Person.MiddleInit,G_Person.DOB,G_Person.Gender FROM dbo.AR_ChildSchool INNER JOIN " &
                "dbo.G_Person ON dbo.AR_ChildSchool.PersonID = dbo.G_Person.PersonID " &
                "WHERE ChildSchoolID IN(" & childSchoolIds & ")"
  End Function

  ''' <summary>
  ''' Only people related to the child with IsLivesWith = 1 are returned, and GetEnrolledChildInfo
  ''' depends on the ORDER BY to let the last row per child win.
  ''' </summary>
  Private Shared Function GetParentEmailSQL(ByVal childSchoolIds As String) As String
    Return "SELECT AR_ChildRel.PersonID,AR_ChildRel.ChildSchoolID,AR_ChildRel.ViewOrder," &
           "G_Person.Email FROM dbo.AR_ChildRel INNER JOIN " &
           "dbo.G_Person ON dbo.AR_ChildRel.PersonID = dbo.G_Person.PersonID " &
           "WHERE ChildSchoolID IN(" & childSchoolIds & ") AND IsLivesWith = 1 ORDER BY ChildSchoolID,ViewOrder"
  End Function

  ''' <summary>
  ''' Finds the school's children whose person has tracking data of the given type and item; e.g.
  ''' (5, 3, 9) yields SchoolID = 5, TrackingExTID = 3 and TrackingItemID = 9 in the WHERE clause.
  ''' </summary>
  Private Shared Function GetExcludeByTrackingSQL(ByVal schoolId As Integer, ByVal trackingExTid As Integer, ByVal trackingItemId As Integer) As String
    Dim val As String = String.Format("SELECT AR_ChildSchool.ChildSchoolID FROM dbo.G_TrackingData INNER JOIN dbo.G_Person ON G_Person.PersonID = " &
                            "G_TrackingData.TargetID INNER JOIN dbo.AR_ChildSchool ON AR_ChildSchool.PersonID = G_Person.PersonID " &
                            "WHERE AR_ChildSchool.SchoolID = {0} AND G_TrackingData.TrackingExTID = {1} AND G_TrackingData.TrackingItemID = {2};", schoolId, trackingExTid, trackingItemId)
    Return val
  End Function

  ''' <summary>
  ''' {0} and {1} appear in both statements, so the delete and the insert hit the same record type;
  ''' {2} fills Data2, leaving Data1 empty.
  ''' </summary>
  Private Shared Function GetSaveSelectedSchoolsSQL(ByVal selectedSchoolIds As String) As String
    Dim val As String = String.Format("DELETE FROM G_ExtrasData where ExtraID = {0} and RecordType = {1};" &
                                     "INSERT INTO G_ExtrasData(ExtraID,RecordType,SchoolID,KeyValue,Data1,Data2)" &
                                     "VALUES({0},{1},-1, -1, '','{2}');", AbcShared.EXTRA_ID, AbcShared.EXTRA_RECORD_SELECTED_SCHOOLS, selectedSchoolIds)
    Return val
  End Function

  ''' <summary>
  ''' {3} is the school id, used in the delete filter and as both SchoolID and KeyValue of the new
  ''' row; {2}, the WorkAreaId list, goes to Data2.
  ''' </summary>
  Private Shared Function GetSaveSelectedClassroomsSQL(ByVal schoolId As Integer, ByVal selectedWorkAreaIds As String) As String
    Dim val As String = String.Format("DELETE FROM G_ExtrasData where ExtraID = {0} and RecordType = {1} ANd SchoolId = {3};" &
                                     "INSERT INTO G_ExtrasData(ExtraID,RecordType,SchoolID,KeyValue,Data1,Data2)" &
                                     "VALUES({0},{1},{3},{3},'','{2}');", AbcShared.EXTRA_ID, AbcShared.EXTRA_RECORD_SELECTED_CLASSROOMS, selectedWorkAreaIds, schoolId)
    Return val
  End Function

  ''' <summary>
  ''' Lists every school except the SchoolID -1 row, ordered by region sort order then school sort
  ''' order, and GetAllSchoolsList keeps that order.
  ''' </summary>
  Private Shared Function GetMasterSchoolsListSQL() As String
    Dim val As String =
            "SELECT RegionName,SchoolID,G_Schools.Code,SchoolName
                FROM G_Schools
                INNER JOIN G_Regions ON G_Regions.RegionID = G_Schools.RegionID
                WHERE SchoolID <> -1
                ORDER BY G_Regions.SortOrder,G_Schools.SortOrder;"
    Return val
  End Function

  ''' <summary>
  ''' The inner join keeps only active work areas of the school that also have an AR_Classroom row.
  ''' </summary>
  Private Shared Function GetMasterClassroomsListSQL(ByVal schoolID As Integer) As String
    Dim val As String =
            String.Format("SELECT G_WorkArea.WorkAreaID,WorkAreaName
                FROM G_WorkArea
                INNER JOIN AR_Classroom ON AR_Classroom.WorkAreaID = G_WorkArea.WorkAreaID
                WHERE G_WorkArea.isActive = 1 AND  G_WorkArea.SchoolID = {0}", schoolID)
    Return val
  End Function

  ''' <summary>
  ''' Writes an info-level entry stamped with the local time, the machine name and
  ''' AbcShared.ZalnevelUser's id. Any failure, including an unset ZalnevelUser, is swallowed, so
  ''' logging never interrupts the caller.
  ''' </summary>
  Friend Shared Sub WriteEventLog(ByVal schoolId As Integer, ByVal eventMessage As String)
    Try
      Using dl As New SqlDataAccessLayer
        dl.CreateConnection(DatabaseHelper.GetConnectionString)
        dl.Query = "G_EventLog_Insert"
        dl.AddParameter("@Severity", EventTypeEnum.Info)
        dl.AddParameter("@EventType", 0)
        'Any Procompliance Component type 1 - 75
        dl.AddParameter("@Component", ProCOMPLIANCEComponentEnum.GenericProCOMPLIANCE)
        dl.AddParameter("@EventDate", System.DateTime.Now)
        dl.AddParameter("@ZalnevelUserID", AbcShared.ZalnevelUser.UserId)
        dl.AddParameter("@Computer", Environment.MachineName)
        dl.AddParameter("@EventMessage", eventMessage)
        dl.AddParameter("@SchoolID", schoolId)
        dl.ExecuteNonQuery()
      End Using
    Catch

    End Try
  End Sub

  ''' <summary>
  ''' Returns every school unselected, then marks those whose ids appear in the stored
  ''' selected-schools list. Empty pieces are skipped, e.g. "3,7," splits to "3", "7" and "". Ids no
  ''' longer listed are ignored, and a non-numeric piece makes CInt throw.
  ''' </summary>
  Friend Shared Function GetAllSchoolsList() As List(Of SchoolInfoShort)
    Dim retList As New List(Of SchoolInfoShort)
    Dim dt As DataTable
    Using dl As New SqlDataAccessLayer
      dl.CreateConnection(DatabaseHelper.GetConnectionString)
      dl.Query = GetMasterSchoolsListSQL()
      dt = dl.ExecuteDataTable()
      For i As Integer = 0 To dt.Rows.Count - 1
        retList.Add(New SchoolInfoShort With {
                        .IsSelected = False,
                        .RegionName = dt.Rows(i)("RegionName").ToString(),
                        .SchoolId = DirectCast(dt.Rows(i)("SchoolID"), Integer),
                        .SchoolCode = dt.Rows(i)("Code").ToString(),
                        .SchoolName = dt.Rows(i)("SchoolName").ToString()
                    })
      Next
    End Using

    Dim evdrDic As Dictionary(Of String, ExtrasDataRecord) = GetExtrasDataRecords(-1, AbcShared.EXTRA_RECORD_SELECTED_SCHOOLS)
    ' Nothing is marked unless exactly one row exists for SchoolID -1 and its Data2 is non-empty;
    ' that row must be keyed "-1", as SaveSchoolRecords writes it, or the Item lookup throws.
    If (evdrDic IsNot Nothing AndAlso evdrDic.Count = 1 AndAlso (Not String.IsNullOrEmpty(evdrDic.Item("-1").Data2))) Then
      Dim arr() As String = evdrDic.Item("-1").Data2.Split(","c)
      For Each schoolidStr As String In arr
        If (Not String.IsNullOrEmpty(schoolidStr)) Then
          Dim itm As SchoolInfoShort = retList.Find(Function(x) x.SchoolId = CInt(schoolidStr))
          If (itm IsNot Nothing) Then itm.IsSelected = True
        End If
      Next
    End If
    Return retList
  End Function

  ''' <summary>
  ''' Returns a fixed one-item list built in code, without reading the database.
  ''' </summary>
  Friend Shared Function GetSelectedSchoolsList() As List(Of SchoolInfoShort)
    Return New List(Of SchoolInfoShort)() From {
            New SchoolInfoShort With {
                                            .IsSelected = True,
                                            .SchoolId = 1,
                                            .SchoolCode = "xxx",
                                            .SchoolName = "FRED"
            }
        }
  End Function

  ''' <summary>
  ''' Returns the school's active classrooms unselected, then marks those whose WorkAreaIds appear
  ''' in Data2 of the record keyed by this school id. A missing record or empty Data2 leaves all of
  ''' them unselected. Unknown ids are ignored, and non-numeric pieces make CInt throw.
  ''' </summary>
  Friend Shared Function GetAllClassroomsList(ByVal schoolId As Integer) As List(Of ClassroomInfoShort)
    Dim retList As New List(Of ClassroomInfoShort)
    Dim dt As DataTable
    Using dl As New SqlDataAccessLayer
      dl.CreateConnection(DatabaseHelper.GetConnectionString)
      dl.Query = GetMasterClassroomsListSQL(schoolId)
      dt = dl.ExecuteDataTable()
      For i As Integer = 0 To dt.Rows.Count - 1
        retList.Add(New ClassroomInfoShort With {
                        .IsSelected = False,
                        .WorkAreaId = DirectCast(dt.Rows(i)("WorkAreaID"), Integer),
                        .ClassroomName = dt.Rows(i)("WorkAreaName").ToString()
                    })
      Next
    End Using

    Dim schoolIdStr As String = schoolId.ToString
    Dim evdrDic As Dictionary(Of String, ExtrasDataRecord) = GetExtrasDataRecords(schoolId, AbcShared.EXTRA_RECORD_SELECTED_CLASSROOMS)
    If (evdrDic IsNot Nothing AndAlso evdrDic.ContainsKey(schoolIdStr) AndAlso (Not String.IsNullOrEmpty(evdrDic.Item(schoolIdStr).Data2))) Then
      Dim arr() As String = evdrDic.Item(schoolIdStr).Data2.Split(","c)
      For Each workAreaIdStr As String In arr
        If (Not String.IsNullOrEmpty(workAreaIdStr)) Then
          Dim itm As ClassroomInfoShort = retList.Find(Function(x) x.WorkAreaId = CInt(workAreaIdStr))
          If (itm IsNot Nothing) Then itm.IsSelected = True
        End If
      Next
    End If
    Return retList
  End Function

#End Region ' End School Settings Form

End Class
