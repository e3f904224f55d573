' Lets the user tick which schools may send data and saves those choices. The grid is bound to one
' list of schools, and a second copy is loaded from the same stored procedure as the saved
' baseline. Comparing the two decides whether the Save button is enabled and whether closing asks
' for confirmation. Saving writes the bound list and then reloads both lists, so the baseline
' again matches what was stored.
Option Strict On

Imports System.ComponentModel
Imports AbcMouse.DataTypes

Public Class frmSchools
    Private _schoolsList As BindingList(Of SchoolInfoShort)
    Private _selectedSchools As List(Of SchoolInfoShort)
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Event handlers - Form Level"
    Private Sub frmSchools_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetFormData()
        Dim info = "Select the Schools within your system that are approved and participating in ABC Mouse programs. Only those Schools selected on this screen will be allowed to transmit data to ABC Mouse."
        lblInfo.Text = info
    End Sub

    Private Sub frmSchools_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' CheckIsDirty returns False until both lists are loaded, so closing before the data loads
        ' never prompts.
        If CheckIsDirty Then
            Dim msg As String = "There are unsaved Changes." & Environment.NewLine & Environment.NewLine &
                                    "Select (Yes) to Save and Exit" & Environment.NewLine &
                                    "Select (No) to Exit without saving." & Environment.NewLine &
                                    "Select (Cancel) to stay on this form."
            Dim result = MessageBox.Show(Me, msg, "Exit", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                SaveAll()
                ' A save that failed leaves the edits dirty, and the form stays open with them.
                e.Cancel = CheckIsDirty()
            ElseIf result = DialogResult.No Then
                e.Cancel = False
            Else
                ' Cancel, or closing the message box, keeps the form open with the edits
                ' untouched.
                e.Cancel = True
            End If
        End If
    End Sub
#End Region

#Region "Event handlers - UI Level"
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveAll()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnAll_Click(sender As Object, e As EventArgs) Handles btnAll.Click
        CheckUnCheckAll(True)
    End Sub

    Private Sub btnNone_Click(sender As Object, e As EventArgs) Handles btnNone.Click
        CheckUnCheckAll(False)
    End Sub
#End Region

#Region "Helper Functions"
    Private Sub SetFormData()
        ' The bound list and the baseline come from two separate calls, so ticking a box in the
        ' grid does not change the baseline it is compared against.
        _schoolsList = GetSchoolList()
        GetSelectedSchools()
        DataGridSchools.DataSource = _schoolsList
        ' Right after a load or save, nothing differs from the baseline, so Save starts out
        ' disabled.
        btnSave.Enabled = False
    End Sub

    Private Sub GetSelectedSchools()
        _selectedSchools = StoredProcedures.GetAllSchoolsList()
    End Sub

    Private Function GetSchoolList() As BindingList(Of SchoolInfoShort)
        Return New BindingList(Of SchoolInfoShort)(StoredProcedures.GetAllSchoolsList())
    End Function

    Private Sub SaveAll()
        Try
            StoredProcedures.SaveSchoolRecords(_schoolsList)
            ' A successful save reloads both lists, which makes CheckIsDirty return False again.
            SetFormData()
        Catch ex As Exception
            MessageBox.Show(Me,
                            "Unexpected Error:" & Environment.NewLine & ex.Message,
                            "Save",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Schools are matched by SchoolId, and a school with no match in the baseline is skipped. For
    ''' example, if school 5 is stored as unselected and the user ticks it, this returns True.
    ''' Unticking it again returns False.
    ''' </summary>
    Private Function CheckIsDirty() As Boolean
        If _schoolsList Is Nothing OrElse _selectedSchools Is Nothing Then Return False
        For Each si As SchoolInfoShort In _schoolsList
            Dim selSchool = _selectedSchools.Find(Function(x) x.SchoolId = si.SchoolId)
            If Not selSchool Is Nothing Then

                If selSchool.IsSelected <> si.IsSelected Then Return True
            End If
        Next
        Return False
    End Function

#End Region

    Private Sub DataGridSchools_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridSchools.CellContentClick
        ' A checkbox click stays a pending edit until the cell loses focus. Ending the edit here
        ' commits it, so CellValueChanged runs and updates Save as soon as the box is clicked.
        If DataGridSchools.CurrentCell.GetType.ToString = "System.Windows.Forms.DataGridViewCheckBoxCell" AndAlso
            DataGridSchools.CurrentCell.IsInEditMode AndAlso
            DataGridSchools.IsCurrentCellDirty Then
            DataGridSchools.EndEdit()
        End If

    End Sub

    Private Sub DataGridSchools_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridSchools.CellValueChanged
        btnSave.Enabled = CheckIsDirty()
    End Sub

    Private Sub CheckUnCheckAll(isChecked As Boolean)
        ' These values are set on the bound items rather than through the grid's cells.
        For Each si In _schoolsList
            si.IsSelected = isChecked
        Next
        ' Refresh repaints the grid so the new values show, and Save is then recomputed here
        ' directly.
        DataGridSchools.Refresh()
        btnSave.Enabled = CheckIsDirty()
    End Sub
End Class
