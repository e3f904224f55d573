Imports System.ComponentModel
Imports System.Data.SqlClient
Imports AbcMouse.DataTypes

''' <summary>
''' The rules that the Start, Schools, Classrooms and Tracking jobs rest on, on the sample data.
''' </summary>
Public Class DataRulesTests

    <Fact>
    Public Sub EmailIsInsertedOnceThenUpdatedOnlyWhenChangedAndRowsWithoutASchoolAreDropped()
        Using db As New HostDatabase()
            ' This row sits under user 1's key with SchoolID -1, that is, with no school. The read
            ' below must not return it, so PK stays -1, and must not leave it in the table, so the
            ' count check gives 0.
            db.Run("INSERT INTO G_ExtrasData (ExtraID, RecordType, SchoolID, KeyValue, Data1, Data2) VALUES (@extra, @type, @school, @key, @data1, @data2)",
                   "@extra", 10, "@type", 1, "@school", -1, "@key", "1", "@data1", "stray@example.com", "@data2", "")
            Dim user As New ZalnevelUserInfo With {.UserId = 1}
            Dim address = StoredProcedures.GetAbcMouseEmailAddressForZalnevelUser(1, user)
            Assert.Equal(-1, address.PK)
            Assert.Equal(0, db.Run("SELECT ExtraDataID FROM G_ExtrasData").Rows.Count)

            address.CurrentEmailAddress = "ann@example.com"
            ' PK -1 marks an address that has no row yet, so this save inserts.
            StoredProcedures.SaveAbcMouseEmailAddressForZalnevelUser(1, address, user)
            ' A retried Transmit saves the same object again, still with PK -1: the database refuses it.
            Assert.Throws(Of DataAccessLayerUniqueConstraintException)(
                Sub() StoredProcedures.SaveAbcMouseEmailAddressForZalnevelUser(1, address, user))
            ' Later saves must use this re-read object, because the object passed to the first
            ' save keeps its -1.
            Dim saved = StoredProcedures.GetAbcMouseEmailAddressForZalnevelUser(1, user)
            Assert.NotEqual(-1, saved.PK)
            Assert.Equal("ann@example.com", saved.AsLoadedEmailAddress)

            saved.CurrentEmailAddress = "ann.lee@example.com"
            ' Saving an object that has a real PK changes its row in place: the PK is the same
            ' afterwards and the table still holds one row.
            StoredProcedures.SaveAbcMouseEmailAddressForZalnevelUser(1, saved, user)
            Dim updated = StoredProcedures.GetAbcMouseEmailAddressForZalnevelUser(1, user)
            Assert.Equal(saved.PK, updated.PK)
            Assert.Equal("ann.lee@example.com", updated.AsLoadedEmailAddress)
            Assert.Equal(1, db.Run("SELECT ExtraDataID FROM G_ExtrasData").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TrackingItemIsInsertedThenUpdatedUnderTheSchoolsOneRecord()
        Using db As New HostDatabase()
            ' A PK of -1 and an item id of -1 are how the read reports that nothing is stored
            ' under 1 yet.
            Dim none = StoredProcedures.GetAbcMouseChildTrackingItemId(1)
            Assert.Equal(-1, none.PK)
            Assert.Equal(-1, none.AsLoadedTrackingItemId)

            none.CurrentTrackingItemId = 1
            ' This save inserts, as PK is -1; the save of the re-read object below updates and
            ' keeps the PK.
            StoredProcedures.SaveAbcMouseChildTrackingItemId(1, none)
            Dim saved = StoredProcedures.GetAbcMouseChildTrackingItemId(1)
            Assert.Equal(1, saved.AsLoadedTrackingItemId)

            saved.CurrentTrackingItemId = 2
            StoredProcedures.SaveAbcMouseChildTrackingItemId(1, saved)
            Dim updated = StoredProcedures.GetAbcMouseChildTrackingItemId(1)
            Assert.Equal(saved.PK, updated.PK)
            Assert.Equal(2, updated.AsLoadedTrackingItemId)
            ' Saving under 1 leaves nothing stored under 2.
            Assert.Equal(-1, StoredProcedures.GetAbcMouseChildTrackingItemId(2).PK)
        End Using
    End Sub

    <Fact>
    Public Sub SelectionsAreStoredPerSchoolAndReadBack()
        Using db As New HostDatabase()
            ' Indexes 0 and 2 are expected to be schools 1 and 3, so on the sample data the list
            ' comes back in that order. The save takes the list wrapped in a BindingList.
            Dim schools = New BindingList(Of SchoolInfoShort)(StoredProcedures.GetAllSchoolsList())
            schools(0).IsSelected = True
            schools(2).IsSelected = True
            StoredProcedures.SaveSchoolRecords(schools)
            Assert.Equal({1, 3}, StoredProcedures.GetAllSchoolsList().Where(Function(s) s.IsSelected).Select(Function(s) s.SchoolId))

            ' School 2's save must not clear school 1's choice: each school's first classroom, 101
            ' and 201, is still selected after both saves.
            For Each schoolId In {1, 2}
                Dim classrooms = New BindingList(Of ClassroomInfoShort)(StoredProcedures.GetAllClassroomsList(schoolId))
                classrooms(0).IsSelected = True
                StoredProcedures.SaveClassroomRecords(schoolId, classrooms)
            Next
            Assert.Equal({101}, StoredProcedures.GetAllClassroomsList(1).Where(Function(c) c.IsSelected).Select(Function(c) c.WorkAreaId))
            Assert.Equal({201}, StoredProcedures.GetAllClassroomsList(2).Where(Function(c) c.IsSelected).Select(Function(c) c.WorkAreaId))

            ' These new objects carry only SchoolId, and none is marked selected. Saving them must
            ' clear every earlier selection rather than only add new ones.
            StoredProcedures.SaveSchoolRecords(New BindingList(Of SchoolInfoShort)(StoredProcedures.GetAllSchoolsList().Select(
                Function(s) New SchoolInfoShort With {.SchoolId = s.SchoolId}).ToList()))
            Assert.DoesNotContain(StoredProcedures.GetAllSchoolsList(), Function(s) s.IsSelected)
        End Using
    End Sub

    <Fact>
    Public Sub ChildrenCarryingTheChosenTrackingItemAreLeftOut()
        Using db As New HostDatabase()
            ' This is shared state that GetEnrolledChildInfo is expected to honour. The test sets
            ' it before each call, because a value left by another test would otherwise decide the
            ' result. Child 1006 of school 1 is left out only while tracking item 1 is the chosen
            ' one.
            AbcShared.AbcKotChildTrackingID = New AbcKotTrackingItemId With {.AsLoadedTrackingItemId = 1}
            Assert.DoesNotContain(1006, StoredProcedures.GetEnrolledChildInfo(1).Keys)
            AbcShared.AbcKotChildTrackingID = New AbcKotTrackingItemId With {.AsLoadedTrackingItemId = 2}
            Assert.Contains(1006, StoredProcedures.GetEnrolledChildInfo(1).Keys)
        End Using
    End Sub

    <Fact>
    Public Sub DataLayerRunsNamesAsProceduresAndRaisesItsOwnExceptions()
        Using db As New HostDatabase()
            ' A name with no spaces is run as a stored procedure by the Query setter of
            ' SqlDataAccessLayer. In the sample data, school 2 is Oak Grove.
            Assert.Equal("Oak Grove", db.Run("G_Schools_Read", "@SchoolID", 2).Rows(0)("SchoolName"))

            ' Region 1 already exists in the sample data, so this insert breaks the key with
            ' number 2627. Run turns that into the unique-constraint exception with the
            ' SqlException inside.
            Dim unique = Assert.Throws(Of DataAccessLayerUniqueConstraintException)(
                Sub() db.Run("INSERT INTO G_Regions (RegionID, RegionName) VALUES (@id, @name)", "@id", 1, "@name", "East"))
            Assert.Equal(2627, DirectCast(unique.InnerException, SqlException).Number)
            ' There is no region 99, so the foreign key fails with 547 and Run raises the
            ' foreign-key exception.
            Assert.Throws(Of DataAccessLayerForeignKeyException)(
                Sub() db.Run("INSERT INTO G_Schools (SchoolID, RegionID, SchoolName) VALUES (@id, @region, @name)", "@id", 9, "@region", 99, "@name", "Nowhere"))
            ' One is SQL text and one is a bare name, so both command types meet errors that are
            ' neither unique nor foreign-key failures and fall to Case Else in Run.
            For Each failing In {"SELECT Missing FROM G_Regions", "G_NoSuchProcedure"}
                Dim other = Assert.ThrowsAny(Of DataAccessLayerException)(Sub() db.Run(failing))
                ' ThrowsAny would also pass on a subclass, so the exact type is checked here.
                Assert.Equal(GetType(DataAccessLayerException), other.GetType())
                Assert.IsType(Of SqlException)(other.InnerException)
            Next
        End Using
    End Sub

End Class
