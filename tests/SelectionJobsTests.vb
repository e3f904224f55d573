Imports System.ComponentModel

''' <summary>
''' The Schools, Classrooms and Tracking jobs, through the program's own forms.
''' </summary>
Public Class SelectionJobsTests

    <Fact>
    Public Sub SchoolsListsEverySchoolSavesTheSelectionAndAsksBeforeDroppingChanges()
        ' Fresh sample data, with DatabaseHelper pointed at it, so the form reads and writes
        ' through the program's own calls.
        Using db As New HostDatabase()
            Using f As New frmSchools()
                f.Show()
                Dim rows = f.DataGridSchools.Rows.Cast(Of DataGridViewRow)().Select(
                    Function(r) String.Join("/", r.Cells("colRegionName").Value, r.Cells("colSchoolCode").Value, r.Cells("colSchoolName").Value))
                ' The grid holds all three schools, in this order, as region/code/name.
                Assert.Equal({"North/ELM/Elm Street", "North/OAK/Oak Grove", "South/PINE/Pine Hill"}, rows)
                ' Save stays disabled until the selection changes, and it is disabled again after
                ' a save.
                Assert.False(f.btnSave.Enabled)
                f.btnAll.PerformClick()
                f.btnSave.PerformClick()
                Assert.False(f.btnSave.Enabled)

                ' None leaves an unsaved change, so Close asks first.
                f.btnNone.PerformClick()
                ' Armed before Close because the question is modal inside Close; Cancel keeps the
                ' form open.
                Dim asked = AnswerMessageBox("Exit", "Cancel")
                f.Close()
                Assert.StartsWith("There are unsaved Changes.", asked())
                Assert.False(f.IsDisposed)
                YesWithAFailingSaveKeepsTheFormOpen(db, f)
                ' No closes without saving, so the None selection is never stored.
                AnswerMessageBox("Exit", "No")
                f.Close()
                Assert.True(f.IsDisposed)
            End Using
            ' All three schools are still selected, because the stored state is the one that All
            ' and then Save wrote.
            Assert.Equal({1, 2, 3}, StoredProcedures.GetAllSchoolsList().Where(Function(s) s.IsSelected).Select(Function(s) s.SchoolId))
        End Using
    End Sub

    <Fact>
    Public Sub ClassroomsListsTheActiveClassroomsAndSavesOnYes()
        Using db As New HostDatabase()
            ' The school id, and the name that the title shows.
            Using f As New frmClassrooms(1, "Elm Street")
                f.Show()
                Assert.Equal("Select Classrooms For: Elm Street", f.Text)
                Dim names = DirectCast(f.DataGridClassrooms.DataSource, BindingList(Of ClassroomInfoShort)).Select(Function(c) c.ClassroomName)
                Assert.Equal({"Bluebirds", "Red Robins", "Sunflower Room (Pre-K) Afternoon"}, names)
                f.btnAll.PerformClick()
                ' All makes the change that the failing save, and then the Yes below, must carry.
                YesWithAFailingSaveKeepsTheFormOpen(db, f)
                AnswerMessageBox("Exit", "Yes")
                f.Close()
                Assert.True(f.IsDisposed)
            End Using
            ' 101 to 103 are the WorkAreaId values of the three classrooms; the final Yes stored
            ' all of them as selected.
            Assert.Equal({101, 102, 103}, StoredProcedures.GetAllClassroomsList(1).Where(Function(c) c.IsSelected).Select(Function(c) c.WorkAreaId))
        End Using
    End Sub

    ''' <summary>
    ''' Yes to the unsaved changes while the save fails shows the save's error and keeps the form
    ''' open with the edits.
    ''' </summary>
    Private Shared Sub YesWithAFailingSaveKeepsTheFormOpen(db As HostDatabase, f As Form)
        ' With this table renamed, both the school save and the classroom save fail, as the
        ' asserts of the two callers show.
        db.Run("ALTER TABLE G_ExtrasData RENAME TO G_ExtrasDataAway")
        AnswerMessageBox("Exit", "Yes")
        ' A second one-shot answer, for the error box that the save shows after Yes.
        Dim failed = AnswerMessageBox("Save", "OK")
        f.Close()
        Assert.StartsWith("Unexpected Error:", failed())
        Assert.False(f.IsDisposed)
        ' The table is put back so that the caller's next Yes or No works against intact data.
        db.Run("ALTER TABLE G_ExtrasDataAway RENAME TO G_ExtrasData")
    End Sub

    <Fact>
    Public Sub TrackingAsksWhenNothingIsChosenThenSavesTheChoiceAndReadsItBack()
        Using db As New HostDatabase()
            ' frmTracking works from these shared values. The main form's Load normally fills
            ' them, and that Load does not run here.
            AbcShared.SchoolInfo = StoredProcedures.GetSchoolInfo(1)
            AbcShared.AbcKotChildTrackingID = StoredProcedures.GetAbcMouseChildTrackingItemId(1)
            Dim items As String() = Nothing
            Dim asked As Func(Of String) = Nothing
            Dim stayedOpen As Boolean
            ' The dialog is modal inside the button's click, so all of its checks run from this
            ' timer handler.
            WhenShown("Child Tracking",
                Sub(dialog)
                    Dim tracking = DirectCast(dialog, frmTracking)
                    items = tracking.cmbTracking.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray()
                    asked = AnswerMessageBox("Tracking", "No")
                    ' Cancel with nothing chosen asks first; answering No keeps the dialog open.
                    tracking.btnCancel.PerformClick()
                    stayedOpen = tracking.Visible
                    ' Index 1 is the second item. The asserts below show that it is stored as
                    ' tracking item id 2, with a record key other than -1.
                    tracking.cmbTracking.SelectedIndex = 1
                    tracking.btnCancel.PerformClick()
                End Sub)
            Using main As New frmAbcMouse()
                ' This returns only after the handler has closed the dialog with its second
                ' Cancel.
                Raise(main.btnTracking, "OnClick", EventArgs.Empty)
            End Using
            Assert.Equal({"ABC Mouse opt-out", "No internet at home"}, items)
            Assert.StartsWith("You have not chosen a Tracking Item.", asked())
            Assert.True(stayedOpen)
            Assert.Equal(2, AbcShared.AbcKotChildTrackingID.AsLoadedTrackingItemId)
            Assert.NotEqual(-1, AbcShared.AbcKotChildTrackingID.PK)
        End Using
    End Sub

End Class
