''' <summary>
''' Lets the user pick one tracking item for a school from a combo box. The constructor stores the
''' school id and a tracking-id holder. Load fills the combo from the stored procedure and
''' preselects the item recorded as loaded. The Closing handler turns the final selection into the
''' DialogResult and, when the pick differs, writes it to CurrentTrackingItemId on the holder, which
''' the caller reads back through TrackingItemId.
''' </summary>
Public Class frmTracking
    Private ReadOnly _SchoolId As Integer
    Private ReadOnly _trackingId As AbcKotTrackingItemId

    Public Sub New(ByVal schoolId As Integer, ByVal trackingId As AbcKotTrackingItemId)

        _SchoolId = schoolId
        _trackingId = trackingId

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Every way out of the dialog but a failed load passes through here, so this is the only place
    ''' DialogResult is set.
    ''' </summary>
    Private Sub frmTracking_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Either test means nothing is selected. This happens after a load with no rows, or after
        ' the earlier item could not be found.
        If cmbTracking.SelectedItem Is Nothing OrElse cmbTracking.SelectedIndex = -1 Then
            If MessageBox.Show(Me, "You have not chosen a Tracking Item. Do you want to exit anyway?", "Tracking", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                ' Answering No cancels the close, so the dialog stays open for a choice.
                e.Cancel = True
                Exit Sub
            Else
                Me.DialogResult = DialogResult.Cancel
            End If
        Else
            ' The cast holds because Load adds only BasicItem entries to the combo.
            Dim newTrackingId As Integer = DirectCast(cmbTracking.SelectedItem, BasicItem).ItemID
            ' Picking the same item as the one loaded returns Cancel, so the caller sees no
            ' change.
            If newTrackingId = _trackingId.AsLoadedTrackingItemId Then
                'no change - just close
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Else
                _trackingId.CurrentTrackingItemId = newTrackingId
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub

    Private Sub frmTracking_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim text As String = "Choose a Tracking Category and Item that you can use to exclude children from the data transmission. You must apply the tracking item to each individual child that you want to exclude. If a child is excluded there will be no information in the transmission for that child. If all the children in a given account are excluded there will be no Account\Relationship information in the transmission."
            lblInfo.Text = text

            Dim occurrence As Integer = -1
            ' A Nothing table leaves the combo empty, and Closing will then ask whether to exit.
            Dim dt As DataTable = StoredProcedures.GetTrackingItemsForSchool(_SchoolId)
            If dt IsNot Nothing Then
                For j As Integer = 0 To dt.Rows.Count - 1
                    ' A row with a null TrackingItemId makes CInt throw, and the Catch block below
                    ' handles it.
                    Dim li As New BasicItem(dt.Rows(j)("Description").ToString(), CInt(dt.Rows(j)("TrackingItemId")))
                    cmbTracking.Items.Add(li)
                    ' occurrence stays -1 when the earlier item is missing. j is also the combo
                    ' index.
                    If li.ItemID = _trackingId.AsLoadedTrackingItemId Then
                        occurrence = j
                    End If
                Next
                If cmbTracking.Items.Count Then
                    ' For example, if the loaded id is 7 and that item is row 2, the combo selects
                    ' index 2. A loaded id of -1 means no earlier choice, so SelectedIndex is set
                    ' to -1 and the combo stays blank.
                    If _trackingId.AsLoadedTrackingItemId <> -1 And occurrence = -1 Then
                        ' The combo is left unselected here, so closing will prompt the user.
                        MessageBox.Show(Me, "Unable to find previously chosen Tracking Item. Maybe it's no longer Exposed, Active or has been Deleted?", "Tracking", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        cmbTracking.SelectedIndex = occurrence
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "Error retrieving Child Tracking Items. Unable to use Tracking to filter children from the transmission file!", "Tracking", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' There is nothing to choose, so the close skips the closing check and ends with Cancel.
            RemoveHandler Me.Closing, AddressOf frmTracking_Closing
            Me.Close()
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Public ReadOnly Property TrackingItemId As AbcKotTrackingItemId
        Get
            Return _trackingId
        End Get
    End Property

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' This goes through frmTracking_Closing, which decides the result from the current
        ' selection.
        Me.Close()
    End Sub

End Class
