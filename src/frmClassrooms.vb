' Lets the user tick which classrooms of one school are included in a transmission, and saves the
' ticks. The grid's bound list and a baseline list are each loaded by their own call to
' StoredProcedures.GetAllClassroomsList. Edits change only the bound list. CheckIsDirty compares
' IsSelected between the two lists by WorkAreaId, and that result drives the Save button and the
' unsaved-changes prompt on closing. A successful save reloads both lists, which resets the
' baseline.
Imports System.ComponentModel

Public Class frmClassrooms
  Private _schoolId As Integer
  Private _schoolName As String

  Private _classroomsList As BindingList(Of ClassroomInfoShort)
  ''' <summary>
  ''' Baseline of the stored selection, loaded by a separate call and not bound to the grid, so it
  ''' holds the IsSelected values from the last load.
  ''' </summary>
  Private _selectedClassrooms As List(Of ClassroomInfoShort)

  Public Sub New(ByVal schoolId As Integer, ByVal schoolName As String)
    ' Zero passes; only negative ids and null or empty names are rejected, and this happens before
    ' any form state is set.
    If schoolId < 0 Then
      Throw New ArgumentOutOfRangeException("schoolId")
    End If
    If String.IsNullOrEmpty(schoolName) Then
      Throw New ArgumentNullException("schoolName")
    End If

    _schoolId = schoolId
    _schoolName = schoolName

    ' This call is required by the designer.
    InitializeComponent()
  End Sub

#Region " Form Event Handlers "

  Private Sub frmClassrooms_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
    SetFormData()

    Me.Text = "Select Classrooms For: " + _schoolName

    Dim lblInfoText As String = "Select the Classrooms in " + _schoolName + " that you want to include in the ABC Mouse Transmission. " +
        "Only those Children that have these Primary Classrooms assigned will be included in the ABC Mouse Transmission."
    lblInfo.Text = lblInfoText

  End Sub

  Private Sub frmClassrooms_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    If CheckIsDirty() = True Then
      Dim messageText As String = "There are unsaved Changes." + Environment.NewLine + Environment.NewLine +
          "Select (Yes) to Save and Exit" + Environment.NewLine +
          "Select (No) to Exit without saving." + Environment.NewLine +
          "Select (Cancel) to stay on this form."
      Dim userChoice As DialogResult = MessageBox.Show(Me, messageText, "Exit",
                                                       MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
      If userChoice = Windows.Forms.DialogResult.Yes Then
        SaveAll()
        ' A save that failed leaves the edits dirty, and the form stays open with them.
        e.Cancel = CheckIsDirty()
      ElseIf userChoice = Windows.Forms.DialogResult.No Then
        e.Cancel = False
      Else
        e.Cancel = True
      End If
    End If
  End Sub

  Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
    SaveAll()
  End Sub

  Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  Private Sub btnAll_Click(sender As System.Object, e As System.EventArgs) Handles btnAll.Click
    CheckUnCheckAll(True)
  End Sub

  Private Sub btnNone_Click(sender As System.Object, e As System.EventArgs) Handles btnNone.Click
    CheckUnCheckAll(False)
  End Sub

#End Region

#Region " Form control methods "

  ''' <summary>
  ''' Both lists are fetched from the store before binding. Save starts disabled because a fresh
  ''' load has no differences from its baseline.
  ''' </summary>
  Private Sub SetFormData()
    _classroomsList = GetClassroomList()
    GetSelectedClassrooms()

    Me.DataGridClassrooms.DataSource = _classroomsList
    btnSave.Enabled = False
  End Sub

  Private Sub GetSelectedClassrooms()
    _selectedClassrooms = StoredProcedures.GetAllClassroomsList(_schoolId)
  End Sub

  Private Function GetClassroomList() As BindingList(Of ClassroomInfoShort)
    Dim cInfoList As List(Of ClassroomInfoShort)
    cInfoList = StoredProcedures.GetAllClassroomsList(_schoolId)
    Return New BindingList(Of ClassroomInfoShort)(cInfoList)
  End Function

  Private Sub SaveAll()
    Try
      StoredProcedures.SaveClassroomRecords(_schoolId, _classroomsList)
      ' Reloading after a successful save makes the baseline match the saved values, so
      ' CheckIsDirty returns False. If the save throws, the reload is skipped and the edits stay
      ' dirty.
      SetFormData()
    Catch ex As Exception
      MessageBox.Show(Me, "Unexpected Error:" + Environment.NewLine + ex.Message, "Save",
                      MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub

  Private Function CheckIsDirty() As Boolean
    ' Before the first load, nothing counts as changed.
    If _classroomsList Is Nothing OrElse _selectedClassrooms Is Nothing Then
      Return False
    Else
      For Each classroom In _classroomsList
        Dim selectedRecord As ClassroomInfoShort
        ' Rows with no baseline match are skipped, so they can never make the form dirty. For
        ' example, a baseline IsSelected of True and a grid value of False for the same WorkAreaId
        ' returns True at once.
        selectedRecord = _selectedClassrooms.Find(Function(x) x.WorkAreaId = classroom.WorkAreaId)
        If selectedRecord IsNot Nothing Then
          If selectedRecord.IsSelected <> classroom.IsSelected Then
            Return True
          End If
        End If
      Next
      Return False
    End If
  End Function

#End Region

#Region " Datagrid Event Handlers "

  Private Sub DataGridClassrooms_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridClassrooms.CellContentClick
    If DataGridClassrooms.CurrentCell.GetType().ToString() = "System.Windows.Forms.DataGridViewCheckBoxCell" Then
      ' A checkbox click otherwise stays an uncommitted edit until the cell loses focus. Ending
      ' the edit commits it now, so CellValueChanged re-checks the Save button right away.
      If DataGridClassrooms.CurrentCell.IsInEditMode = True AndAlso DataGridClassrooms.IsCurrentCellDirty = True Then
        DataGridClassrooms.EndEdit()
      End If
    End If
  End Sub

  Private Sub DataGridClassrooms_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridClassrooms.CellValueChanged
    btnSave.Enabled = CheckIsDirty()
  End Sub

  Private Sub CheckUnCheckAll(ByVal isChecked As Boolean)
    For Each c In _classroomsList
      c.IsSelected = isChecked
    Next
    ' Values are set on the bound objects rather than through the grid cells, so the grid is
    ' repainted and dirtiness is recomputed here.
    DataGridClassrooms.Refresh()
    btnSave.Enabled = CheckIsDirty()
  End Sub

#End Region

End Class
