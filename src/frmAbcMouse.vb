' Runs a single window that takes a database connection string, a user id and a school id from the
' command line, loads the user, school, saved email address and tracking setting, and lets the
' user upload child data for the selected classrooms to a remote service. Load checks the
' arguments and the database version and closes the form on any required failure; Shown styles the
' controls and warns when nothing is selected. Transmit checks the selections and credentials,
' sets _isTransmittingData and hands a NameValueCollection to PrepareAndUploadData on a
' thread-pool thread. That worker builds the payload, uploads it through WebCalls, logs the
' outcome, and hands user-interface work back to the form's thread through Invoke. Separately,
' WndProc answers two custom window messages by showing or closing a modal lock splash over forms
' it has repositioned.
Imports AbcMouse.DataTypes
Imports Zalnevel
Imports System.IO
Imports System.Text
Imports System.Threading

Public Class frmAbcMouse

    ''' <summary>
    ''' Filled in Load from command-line arguments 2 and 3; _schoolId also scopes the classroom list
    ''' and the approved-school check in btnTransmit_Click.
    ''' </summary>
    Private _userId As Integer
    Private _schoolId As Integer
    ''' <summary>
    ''' Set to True in btnTransmit_Click before the worker is queued, and cleared only by
    ''' PerformUploadComplete or LockDownForm; while True, further Transmit clicks and
    ''' user-initiated closes are ignored.
    ''' </summary>
    Private _isTransmittingData As Boolean
    ''' <summary>
    ''' Replaced by the worker thread on each upload and kept afterwards, so btnNotepad_Click can
    ''' write out the last payload.
    ''' </summary>
    Private _dataToTransmit As StringBuilder
    ''' <summary>
    ''' Written by the worker and read on the form's thread by ShowMsgBoxErr, which reports it only
    ''' for a successful upload.
    ''' </summary>
    Private _countOfChildRecordsTransmitted As Integer
    ''' <summary>
    ''' Assembly version read in Load; it is sent with the tracking record in PrepareAndUploadData.
    ''' </summary>
    Private _extraVersion As String = String.Empty
    ''' <summary>
    ''' Cache refreshed by IsAnySchoolSelected; GetSelectedSchoolIds reloads it only when it is
    ''' Nothing or empty.
    ''' </summary>
    Private _selectedSchools As List(Of SchoolInfoShort)
    Private _selectedClassrooms As List(Of ClassroomInfoShort)
    ''' <summary>
    ''' Used with Me.Invoke from the worker; the two-element status array supplies the msg and
    ''' isSuccess parameters in that order.
    ''' </summary>
    Private ReadOnly ShowDelegateMsgBoxErrDel As DelegateMsgBoxErr = AddressOf ShowMsgBoxErr

#Region "Lock Form"

    Private isLocked As Boolean ' Don't make any calls if it's already locked.
    ''' <summary>
    ''' Size of the largest open form, returned by RepositionOpenForms and passed to the lock
    ''' splash.
    ''' </summary>
    Private maxSize As New Drawing.Size
    ''' <summary>
    ''' Holds a value only between LockExtra and the unlock message.
    ''' </summary>
    Private lockScreen As LockScreenHelper.LockSplash = Nothing
    Private _formLoop As LockScreenHelper.FormIterate ' Only collect form information once
#End Region


    ''' <summary>
    ''' Environment.GetCommandLineArgs puts the program path at index 0, so exactly four entries
    ''' means three real arguments: connection string, user id and school id. A wrong count or a
    ''' non-integer id closes the form with no message.
    ''' </summary>
    Private Sub frmAbcMouse_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim args() As String = Environment.GetCommandLineArgs
        If (args Is Nothing OrElse args.Length <> 4) Then
            Me.Close()
            Exit Sub
        End If

        ' Set the database connection string
        DatabaseHelper.DatabaseConnection = args(1)

        ' Get the user Id
        Dim userIdInt As Integer = 0
        If (Not Integer.TryParse(args(2), userIdInt)) Then
            Me.Close()
            Exit Sub
        Else
            _userId = userIdInt
        End If

        ' Get the school Id
        Dim schoolIdInt As Integer = 0
        If (Not Integer.TryParse(args(3), schoolIdInt)) Then
            Me.Close()
            Exit Sub
        Else
            _schoolId = schoolIdInt
        End If


        ' Check the version of the database. Abort if query fails.
        Dim ver As Version = DatabaseHelper.GetDatabaseVersion()
        If (ver.Major = 0) Then
            MessageBox.Show("Unable to connect to database.", "ABC Mouse Extra", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        ' Show the database version.
        Me.lblDbVersionInfo.Text = "Database Version: " & ver.ToString()


        Dim app As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = My.Application.Info
        ' Show the version of this program.
        _extraVersion = app.Version.ToString()

        Me.lblProgramVersion.Text = "Program Version: " & _extraVersion

        ' Go ahead and check the version of this extra against the version of the database for compatibility
        ' Abort if version doesn't match.
        If (ver < New Version(AbcShared.MinVersion)) Then
            ' Reached when the database version sorts below AbcShared.MinVersion; Version compares
            ' each component as a number, so 2.10 counts as newer than 2.9.
            MessageBox.Show("You must Update Zalnevel before you can use the ABC Mouse Extra!" & vbNewLine & vbNewLine & "Your installment of Zalnevel does not meet the ""ABC Mouse Extra"" minimum version requirement: " & AbcShared.MinVersion & "." & vbNewLine & vbNewLine & "Please use the ""Utilities \ Check for Online Update"" menu item in Zalnevel to update to the latest version.", "ABC Mouse Extra", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        'User Information
        Try
            ' A failure here closes the form, because the email lookup and the tracking record
            ' both use AbcShared.ZalnevelUser.
            AbcShared.ZalnevelUser = StoredProcedures.GetUserInfo(_userId)
            lblUserInfo.Text = AbcShared.ZalnevelUser.DisplayName
        Catch ex As Exception
            MessageBox.Show("Unable to lookup current Zalnevel User Info.", "ABC Mouse Extra", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End Try

        'School Info
        Try
            ' AbcShared.SchoolInfo feeds every later step: the email and tracking lookups, the
            ' warning texts and the transmission, so a failed lookup ends the program.
            AbcShared.SchoolInfo = StoredProcedures.GetSchoolInfo(_schoolId)
            lblZalnevelSchool.Text = AbcShared.SchoolInfo.DisplayName
            lblTransmitForSchool.Text = "For: " & AbcShared.SchoolInfo.SchoolName
        Catch ex As Exception
            MessageBox.Show("Unable to lookup School Info or Installation Key Number.", "ABC Mouse Extra", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End Try

        'Email Address - for this school - for this user
        Try
            ' A failure here is ignored and the user name box stays blank for manual entry. Only a
            ' non-empty saved address fills the box, and Shown uses that to decide which box gets
            ' focus.
            AbcShared.AbcKotEmailAddress = StoredProcedures.GetAbcMouseEmailAddressForZalnevelUser(AbcShared.SchoolInfo.SchoolId, AbcShared.ZalnevelUser)
            If AbcShared.AbcKotEmailAddress.AsLoadedEmailAddress <> String.Empty Then
                Me.txtUserName.Text = AbcShared.AbcKotEmailAddress.AsLoadedEmailAddress
            End If
        Catch ex As Exception
        End Try

        '******************************************************************************
        'Get the Tracking Item to apply to children drop-outs for this school
        Try
            ' Unlike the earlier lookups, a failure here only shows an error and the form stays
            ' open.
            AbcShared.AbcKotChildTrackingID = StoredProcedures.GetAbcMouseChildTrackingItemId(AbcShared.SchoolInfo.SchoolId)
        Catch ex As Exception
            MessageBox.Show("Unable to lookup Child Tracking ID for Tracking based child opt-out. Tracking will not be applied", "ABC Mouse Extra", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        '******************************************************************************

    End Sub

    ''' <summary>
    ''' Runs after the form is first displayed, so the selection warnings raised at the end appear
    ''' over the visible window.
    ''' </summary>
    Private Sub frmAbcMouse_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim bbColor As Color = Color.FromKnownColor(KnownColor.Control) ' SystemColors.Control 
        Dim lightBlue As Color = Color.FromArgb(37, 121, 225)
        Dim darkBlue As Color = Color.FromArgb(5, 51, 108)

        Me.BackColor = bbColor

        Me.lblBack1.BackColor = darkBlue
        Me.lblBack2.BackColor = lightBlue
        Me.lblBack3.BackColor = darkBlue
        Me.lblZalnevelSchool.BackColor = bbColor
        Me.lblUserName.BackColor = lightBlue
        Me.lblPassword.BackColor = lightBlue
        Me.lblProgBar.BackColor = lightBlue
        lblTransmitForSchool.BackColor = lightBlue

        Me.lblUserName.ForeColor = Color.White
        Me.lblPassword.ForeColor = Color.White
        Me.lblProgBar.ForeColor = Color.White
        Me.lblTransmitForSchool.ForeColor = Color.White
        Me.linkKotMainEntryPoint.BackColor = lightBlue
        Me.linkKotLoginHelp.BackColor = lightBlue
        Me.linkKotMainEntryPoint.LinkColor = Color.White
        Me.linkKotLoginHelp.LinkColor = Color.White
        Me.linkKotMainEntryPoint.ActiveLinkColor = bbColor
        Me.linkKotLoginHelp.ActiveLinkColor = bbColor
        Me.linkKotMainEntryPoint.VisitedLinkColor = Color.White
        Me.linkKotLoginHelp.VisitedLinkColor = Color.White

        _isTransmittingData = False
        Me.ProgBar1.Visible = False
        Me.ProgBar1.Enabled = False
        Me.ProgBar1.MarqueeAnimationSpeed = 40 ' Do set as none 0 indicates marquee enabled

        Me.lblProgBar.Text = "Uploading Data - Please be Patient..."
        Me.lblProgBar.Visible = False

        Me.btnNotepad.Visible = False

        ' When Load filled in a saved address, the cursor starts in the password box.
        If Me.txtUserName.Text <> String.Empty Then
            Me.txtPassword.Focus()
        Else
            Me.txtUserName.Focus()
        End If

        Me.btnTransmit.Enabled = True

        'Selected Schools check
        Me.CheckForSelectedSchools()

        'Selected Classrooms check
        Me.CheckForSelectedClassrooms()

    End Sub

    ''' <summary>
    ''' Ctrl+Alt+N toggles the Notepad button, which is otherwise hidden. F1 opens help only when
    ''' Ctrl and Alt are not both held.
    ''' </summary>
    Private Sub frmAbcMouse_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If (e.Control AndAlso e.Alt) Then
            If (e.KeyCode = Keys.N) Then
                If (Me.btnNotepad.Visible) Then
                    Me.btnNotepad.Visible = False
                Else
                    Me.btnNotepad.Visible = True
                End If
            End If
        Else
            If (e.KeyCode = Keys.F1) Then
                ShowHelp(Me.Name)
            End If
        End If
    End Sub

    Private Sub frmAbcMouse_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.HelpButtonClicked
        ShowHelp(Me.Name)
    End Sub

    ''' <summary>
    ''' Only a close started by the user is cancelled during an upload; closes for any other reason,
    ''' such as system shutdown, still go through.
    ''' </summary>
    Private Sub frmAbcMouse_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If (e.CloseReason = CloseReason.UserClosing AndAlso _isTransmittingData = True) Then
            e.Cancel = True
        End If
    End Sub

#Region "Buttons"

    ''' <summary>
    ''' Steps run in order: re-entry guard, school list, classroom list, approved-school check,
    ''' credentials, confirmation, and then the background upload. Every failed check returns before
    ''' any state changes.
    ''' </summary>
    Private Sub btnTransmit_Click(sender As Object, e As EventArgs) Handles btnTransmit.Click
        If _isTransmittingData = True Then
            Exit Sub
        End If

        ' GetSelectedSchoolIds and GetSelectedClassroomIds show their own warnings, so an empty
        ' result just ends the click.
        Dim selectedSchools As String = GetSelectedSchoolIds()
        If String.IsNullOrEmpty(selectedSchools) Then
            Exit Sub
        End If

        ' Get the selected classrooms here.
        Dim selectedClassrooms As String = GetSelectedClassroomIds()
        If String.IsNullOrEmpty(selectedClassrooms) Then
            Exit Sub
        End If

        ' Compares whole list entries as strings: with "3,12", school 12 matches, while school 1
        ' does not match "12".
        If Not selectedSchools.Split(","c).Contains(_schoolId.ToString) Then
            'Current school not in selected schools list.

            MessageBox.Show("The Current School """ & AbcShared.SchoolInfo.DisplayName & """ is not in the approved list of schools for transmitting ABC Mouse data." & Environment.NewLine & Environment.NewLine &
                "You must add this school to the Approved list by using the Schools button before transmitting data for this school.", "Transmit", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Exit Sub
        End If

        'trim the email address
        Me.txtUserName.Text = Me.txtUserName.Text.Trim

        ' The trim above is written back into the box, so both this check and the address saved
        ' and sent later use the trimmed text; an entry of only spaces counts as empty.
        If String.IsNullOrEmpty(Me.txtUserName.Text) Then
            'Empty Email address
            MessageBox.Show("Invalid or missing Email address.", "Transmit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtUserName.Focus()
            Exit Sub
        Else
            'trim the password
            txtPassword.Text = txtPassword.Text.Trim

            ' The password is also trimmed and written back, so leading and trailing spaces are
            ' removed before it is sent.
            If String.IsNullOrEmpty(Me.txtPassword.Text) Then
                'Empty Password
                MessageBox.Show("Invalid or missing Password", "Transmit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.txtPassword.Focus()
                Exit Sub
            Else
                'Password ok
            End If
        End If

        Dim res As DialogResult = MessageBox.Show("This will transmit child information:" & vbNewLine &
                                                  "   Name" & vbNewLine &
                                                  "   Gender" & vbNewLine & vbNewLine &
                                                  "Relationship Information:" & vbNewLine &
                                                  "   Email Address" & vbNewLine & vbNewLine &
                                                  "Select Yes to Transmit?", "Transmit", MessageBoxButtons.YesNo, MessageBoxIcon.Question)


        ' Enters the busy state: the flag is set and every input is disabled before the work is
        ' queued, so nothing can change the credentials or start a second upload until
        ' PerformUploadComplete or LockDownForm runs.
        If res <> DialogResult.No Then
            _isTransmittingData = True
            Me.txtUserName.Enabled = False
            Me.txtPassword.Enabled = False
            Me.btnTransmit.Enabled = False
            Me.btnCancel.Enabled = False
            Me.btnNotepad.Enabled = False
            Me.ProgBar1.Visible = True
            Me.ProgBar1.Enabled = True
            Me.lblProgBar.Visible = True

            ' The values are copied out here because the worker thread must not read the text
            ' boxes. The keys "email", "pass" and "classroomIds" are the ones PrepareAndUploadData
            ' reads; the 2 is only the starting capacity.
            Dim state As New Specialized.NameValueCollection(2) From { {"email", Me.txtUserName.Text}, {"pass", Me.txtPassword.Text}, {"classroomIds", selectedClassrooms} }

            'Start a background thread to do uploading
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf PrepareAndUploadData), state)
        End If
    End Sub

    ''' <summary>
    ''' Writes the last payload, or a placeholder line, to a text file in the startup folder,
    ''' replacing any earlier file, then opens it with the program the shell associates with that
    ''' file type. The button is disabled during an upload, while the worker replaces
    ''' _dataToTransmit.
    ''' </summary>
    Private Sub btnNotepad_Click(sender As Object, e As EventArgs) Handles btnNotepad.Click
        Try
            'Create the file from the transmission data.
            Dim strPath As String = System.Windows.Forms.Application.StartupPath & "\AbcMouseTransmissionData.txt"
            If _dataToTransmit IsNot Nothing AndAlso _dataToTransmit.Length > 0 Then
                'We still have the data to view
                File.WriteAllText(strPath, _dataToTransmit.ToString)
            Else
                'Create an empty file
                File.WriteAllText(strPath, "There is no Transmission Data to view.")
            End If

            'Launch file in Notepad
            Process.Start(strPath)

        Catch ex As Exception
            MessageBox.Show("Unable to create file and launch Notepad.", "Notepad", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing during an upload, because FormClosing cancels closes the user starts then.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Process.Start with a web address asks the shell to open the default browser; a launch
    ''' failure shows a warning instead of an exception.
    ''' </summary>
    Private Sub linkKotMainEntryPoint_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkKotMainEntryPoint.LinkClicked
        Try
            Process.Start("http://www.abcmouse.com/")
        Catch ex As Exception
            MessageBox.Show("An unexpected error was encountered while launching your browser to http://www.abcmouse.com/.", "Help", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub linkKotLoginHelp_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkKotLoginHelp.LinkClicked
        Try
            Process.Start("http://www.abcmouse.com/forgotpwd")
        Catch ex As Exception
            MessageBox.Show("An unexpected error was encountered while launching your browser to http://www.abcmouse.com/forgotpwd.", "Help", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread in four stages: save the email address, post the tracking
    ''' record, build the payload, then upload and log. Every user-interface change goes through
    ''' Invoke.
    ''' </summary>
    Private Sub PrepareAndUploadData(state As Object)
        ' Declares indices 0 and 1: the message and the success flag that ShowMsgBoxErr receives.
        Dim theStatus(1) As Object

        Dim theState As Specialized.NameValueCollection = DirectCast(state, Specialized.NameValueCollection)

        'Save Email for this School - for the User
        Try
            'Save or update Email
            AbcShared.AbcKotEmailAddress.CurrentEmailAddress = theState.Item("email")

            ' A PK of -1 marks an address that was never saved. Otherwise a save happens only when
            ' the typed address differs from the one loaded in Load. A save failure is ignored and
            ' the upload goes on.
            If AbcShared.AbcKotEmailAddress.PK = -1 OrElse AbcShared.AbcKotEmailAddress.AsLoadedEmailAddress <> AbcShared.AbcKotEmailAddress.CurrentEmailAddress Then
                'New or update
                StoredProcedures.SaveAbcMouseEmailAddressForZalnevelUser(AbcShared.SchoolInfo.SchoolId, AbcShared.AbcKotEmailAddress, AbcShared.ZalnevelUser)
            End If
        Catch ex As Exception
        End Try

        Try
            ' A False result means access is denied: the form is locked down, the denial message
            ' is shown, and the worker ends before any data is built. An exception from this call
            ' is ignored and the upload goes on.
            If ExtraTracking.PostExtraTrackingRecord(AbcShared.SchoolInfo.BamID, AbcShared.EXTRA_ID, AbcShared.SchoolInfo.SchoolId, AbcShared.ZalnevelUser.DisplayName, "", "", _extraVersion) = False Then
                ' Lock down the form
                LockDownForm()
                theStatus(0) = ExtraTracking.AccessDeniedMessage
                theStatus(1) = False

                ' Invoke waits until the message box is dismissed on the form's thread, so the
                ' worker ends only after that.
                Me.Invoke(ShowDelegateMsgBoxErrDel, theStatus)
                Exit Sub

            End If
        Catch ex As Exception
        End Try

        'Pass this School's BAMID and SchoolID
        'Get the data that will be transmitted
        Try
            ' Reset first, so a failed build cannot leave the previous upload's count behind.
            _countOfChildRecordsTransmitted = 0

            Dim abcTransmitData As New AbcTransmissionData(AbcShared.SchoolInfo.SchoolId, AbcShared.SchoolInfo.BamID)
            _dataToTransmit = abcTransmitData.CreateAbcData(theState.Item("classroomIds"))
            _countOfChildRecordsTransmitted = abcTransmitData.EnrolledChildCount

            ' An empty payload and zero enrolled children are both treated as errors; the throw
            ' sends this text to the catch below, which adds it to the shown message.
            If _dataToTransmit.Length = 0 OrElse _countOfChildRecordsTransmitted = 0 Then
                Throw New ApplicationException("No records found for ABC Mouse transmission for this School that meet the required criteria.")
            End If

        Catch ex As Exception
            ' The controls are restored before the error box appears, so the form is usable again
            ' once it is dismissed.
            PerformUploadComplete()
            theStatus(0) = "An error occurred retrieving data from the Zalnevel database." & vbNewLine & vbNewLine & ex.Message
            theStatus(1) = False

            Me.Invoke(ShowDelegateMsgBoxErrDel, theStatus)
            Exit Sub
        End Try


        ' The result is read back from the WebCalls instance's TransmissionErrString and
        ' TransmissionStatus, not from a return value, and becomes the message and flag for
        ' ShowMsgBoxErr.
        Dim wc As New WebCalls()
        wc.LogInAndTransmitData(theState.Item("email"), theState.Item("pass"), _dataToTransmit)

        theStatus(0) = wc.TransmissionErrString
        theStatus(1) = wc.TransmissionStatus

        'Write transmission event to the Zalnevel Event Log
        Try
            ' The log text depends on TransmissionStatus; a failure to write the log is ignored,
            ' so the result is still shown.
            Dim theText As String = "ABC Mouse: Successfully uploaded data file"
            If wc.TransmissionStatus = False Then
                theText = "ABC Mouse: Unable to uploaded data file"
            End If

            StoredProcedures.WriteEventLog(AbcShared.SchoolInfo.SchoolId, theText)
        Catch ex As Exception
        End Try


        ' The busy state is cleared before the result box appears, so by the time the user sees
        ' the outcome, closing and transmitting are allowed again.
        PerformUploadComplete()

        Me.Invoke(ShowDelegateMsgBoxErrDel, theStatus)

    End Sub
    ''' <summary>
    ''' When called from the worker, it calls itself again through Invoke, so control changes always
    ''' happen on the form's thread. It undoes everything btnTransmit_Click disabled.
    ''' </summary>
    Private Sub PerformUploadComplete()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf PerformUploadComplete))
        Else
            _isTransmittingData = False
            Me.ProgBar1.Visible = False
            Me.ProgBar1.Enabled = False
            Me.lblProgBar.Visible = False
            Me.txtUserName.Enabled = True
            Me.txtPassword.Enabled = True
            Me.btnTransmit.Enabled = True
            Me.btnCancel.Enabled = True
            Me.btnNotepad.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same Invoke pattern as PerformUploadComplete but leaves every input disabled except
    ''' Cancel, so after a denial the user can only close the form. The flag is cleared so that
    ''' close is not cancelled.
    ''' </summary>
    Private Sub LockDownForm()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf LockDownForm))
        Else

            _isTransmittingData = False
            Me.ProgBar1.Visible = False
            Me.ProgBar1.Enabled = False
            Me.lblProgBar.Visible = False

            Me.txtUserName.Enabled = False
            Me.txtPassword.Enabled = False
            Me.btnTransmit.Enabled = False
            Me.btnCancel.Enabled = True
            Me.btnNotepad.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' The parameter order matches the status array passed to Invoke: message first, then success.
    ''' </summary>
    Private Delegate Sub DelegateMsgBoxErr(msg As String, isSuccess As Boolean)
    ''' <summary>
    ''' On success the count is added to the message: with 25 records it ends "Total count of Child
    ''' Records transmitted: 25." Passing Me as owner keeps the box above this form.
    ''' </summary>
    Private Sub ShowMsgBoxErr(msg As String, isSuccess As Boolean)

        Dim theIcon As MessageBoxIcon = MessageBoxIcon.Information

        If isSuccess = False Then
            theIcon = MessageBoxIcon.Error
        Else
            'Success
            'Add count of data transmitted to message
            msg = msg & vbNewLine & vbNewLine & "Total count of Child Records transmitted: " & _countOfChildRecordsTransmitted & "."
        End If

        MessageBox.Show(Me, msg, "Transmit", MessageBoxButtons.OK, theIcon)
    End Sub

    ''' <summary>
    ''' Shared so other forms can call it; the form name is put into the query slot of the template
    ''' before the shell opens it.
    ''' </summary>
    Friend Shared Sub ShowHelp(ByVal formName As String)
        Dim helpUrlTemplate As String = "https://help.example/desktop/en/search?query={0}"

        Try
            Process.Start(String.Format(helpUrlTemplate, formName))
        Catch ex As Exception
            MessageBox.Show("An unexpected error was encountered while launching the help link.", "Help", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' On OK the chosen item is saved and then read back from the database, so
    ''' AbcShared.AbcKotChildTrackingID holds the stored value. The cursor is reset in the catch and
    ''' again after the If, so it returns to normal on every path.
    ''' </summary>
    Private Sub btnTracking_Click(sender As Object, e As EventArgs) Handles btnTracking.Click
        Using f As New frmTracking(AbcShared.SchoolInfo.SchoolId, AbcShared.AbcKotChildTrackingID)
            f.ShowDialog(Me)
            If f.DialogResult = DialogResult.OK Then
                ' Get and useful option updates on return from the form
                ' Image checkboxes are not updated until form returns. bypass that buggy behavior.
                Dim theTrackingItemId As AbcKotTrackingItemId = f.TrackingItemId

                'Save Tracking Items per school
                Me.Cursor = Cursors.WaitCursor

                Try
                    StoredProcedures.SaveAbcMouseChildTrackingItemId(AbcShared.SchoolInfo.SchoolId, theTrackingItemId)
                    AbcShared.AbcKotChildTrackingID = StoredProcedures.GetAbcMouseChildTrackingItemId(AbcShared.SchoolInfo.SchoolId)
                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    MessageBox.Show(Me, "Error saving Tracking Item.", "Tracking", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If
            Me.Cursor = Cursors.Default
        End Using
    End Sub

    ''' <summary>
    ''' IsAnySchoolSelected is called only to reload _selectedSchools after the dialog may have
    ''' changed it; its result is ignored here.
    ''' </summary>
    Private Sub btnSchools_Click(sender As Object, e As EventArgs) Handles btnSchools.Click
        Using f As New frmSchools
            f.ShowDialog(Me)
        End Using

        ' Selected schools check after using the schools button
        Me.IsAnySchoolSelected()
    End Sub

    ''' <summary>
    ''' Reloads _selectedClassrooms for the same reason; the Boolean result is ignored.
    ''' </summary>
    Private Sub btnClassrooms_Click(sender As Object, e As EventArgs) Handles btnClassrooms.Click
        Using f As New frmClassrooms(AbcShared.SchoolInfo.SchoolId, AbcShared.SchoolInfo.SchoolName)
            f.ShowDialog(Me)
        End Using

        ' Selected classrooms check after using the classrooms button
        Me.IsAnyClassroomSelected()
    End Sub

#Region "Schools Required Selection"

    ''' <summary>
    ''' Checks if this extra has selected schools.
    ''' Displays a warning if it doesn't.
    ''' </summary>
    Private Sub CheckForSelectedSchools()
        ' The Try here covers the database load; other callers of IsAnySchoolSelected have no
        ' handler of their own.
        Try
            If Not Me.IsAnySchoolSelected() Then
                MessageBox.Show(Me.GetSelectedSchoolsWarningMessage(), "Schools", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to load selected schools.", "ABC Mouse Extra", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks if this extra has selected schools.
    ''' </summary>
    ''' <returns>Boolean true if the extra has one or more selected schools; false otherwise.</returns>
    Private Function IsAnySchoolSelected() As Boolean
        ' Every call reloads and replaces the cache, even when it then returns False.
        _selectedSchools = StoredProcedures.GetAllSchoolsList()

        ' Returns True at the first selected school; a Nothing or empty list, or one with no
        ' selection, gives False.
        If Not _selectedSchools Is Nothing AndAlso _selectedSchools.Count > 0 Then
            For Each school As SchoolInfoShort In _selectedSchools
                If school.IsSelected Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Formats the selected school Ids, comma seperated.
    ''' </summary>
    ''' <returns>Comma-seperated school IDs.</returns>
    Private Function GetSelectedSchoolIds() As String
        ' The database is queried again only when the cache is Nothing or empty; otherwise the
        ' list from the last Shown or Schools-dialog refresh is used.
        If _selectedSchools Is Nothing OrElse _selectedSchools.Count = 0 Then
            If Not Me.IsAnySchoolSelected() Then
                MessageBox.Show(Me.GetSelectedSchoolsWarningMessage(), "Transmit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If
        End If

        Dim selectedSchoolIds = ""
        For Each school As SchoolInfoShort In _selectedSchools
            If school.IsSelected Then
                ' For selected ids 4 and 9 this builds "4,9,", which the trim below turns into
                ' "4,9".
                selectedSchoolIds = selectedSchoolIds & school.SchoolId & ","
            End If
        Next

        selectedSchoolIds = selectedSchoolIds.TrimEnd(","c).Trim()

        ' Empty when schools were loaded but none is marked selected.
        If String.IsNullOrEmpty(selectedSchoolIds) Then
            MessageBox.Show(Me.GetSelectedSchoolsWarningMessage(), "Transmit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return ""
        Else
            Return selectedSchoolIds.TrimEnd(","c)
        End If
    End Function

    ''' <summary>
    ''' Gets the warning message text when no schools are selected for this extra.
    ''' </summary>
    ''' <returns>Warning message text.</returns>
    Private Function GetSelectedSchoolsWarningMessage() As String
        Return "There are no selected Schools." & Environment.NewLine & Environment.NewLine &
               "You will need to select Schools by using the Schools Button before you can use the Transmission function."
    End Function

#End Region

#Region "Classrooms Required Selection"

    ''' <summary>
    ''' Checks if this extra has selected classrooms.
    ''' Displays a warning if it doesn't.
    ''' </summary>
    Private Sub CheckForSelectedClassrooms()
        Try
            If Not Me.IsAnyClassroomSelected() Then
                MessageBox.Show(Me.GetSelectedClassroomsWarningMessage(), "Classrooms", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to load selected classrooms.", "ABC Mouse Extra", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks if this extra has selected classrooms.
    ''' </summary>
    ''' <returns>Boolean true if the extra has one or more selected classrooms; false otherwise.</returns>
    Private Function IsAnyClassroomSelected() As Boolean
        ' Scoped to the command-line school, while the school list covers every school.
        _selectedClassrooms = StoredProcedures.GetAllClassroomsList(_schoolId)

        If Not _selectedClassrooms Is Nothing AndAlso _selectedClassrooms.Count > 0 Then
            For Each classroom As ClassroomInfoShort In _selectedClassrooms
                If classroom.IsSelected Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Formats the selected classroom Ids, comma seperated.
    ''' </summary>
    ''' <returns>Comma-seperated classroom IDs.</returns>
    Private Function GetSelectedClassroomIds() As String
        ' Uses the same caching rule as GetSelectedSchoolIds.
        If _selectedClassrooms Is Nothing OrElse _selectedClassrooms.Count = 0 Then
            If Not Me.IsAnyClassroomSelected() Then
                MessageBox.Show(Me.GetSelectedClassroomsWarningMessage(), "Classrooms", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return ""
            End If
        End If

        Dim selectedClassroomIds = ""
        For Each classroom As ClassroomInfoShort In _selectedClassrooms
            If classroom.IsSelected Then
                ' Joins WorkAreaId values; this string is what CreateAbcData receives as the
                ' classroom list.
                selectedClassroomIds = selectedClassroomIds & classroom.WorkAreaId & ","
            End If
        Next

        selectedClassroomIds = selectedClassroomIds.TrimEnd(","c).Trim()

        If String.IsNullOrEmpty(selectedClassroomIds) Then
            MessageBox.Show(Me.GetSelectedClassroomsWarningMessage(), "Transmit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return ""
        Else
            Return selectedClassroomIds.TrimEnd(","c)
        End If
    End Function

    ''' <summary>
    ''' Gets the warning message text when no classrooms are selected for this extra.
    ''' </summary>
    ''' <returns>Warning message text.</returns>
    Private Function GetSelectedClassroomsWarningMessage() As String
        ' Reads AbcShared.SchoolInfo, so it relies on Load having set it.
        Return "There are no selected Classrooms for: " & AbcShared.SchoolInfo.SchoolName & "." & Environment.NewLine & Environment.NewLine &
               "You will need to select Classrooms by using the Classrooms Button before you can use the Transmission function."
    End Function

#End Region

#Region "Lock Form Code"

    ''' <summary>
    ''' Only the two custom messages are handled here and not passed to the base procedure; all
    ''' other messages go to MyBase.WndProc. LockExtra shows the splash with ShowDialog, whose
    ''' nested message loop still delivers messages here, so the unlock message is received while
    ''' the splash is open.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_LOCK_EXTRA As Integer = 33360 ' 0x8250
        Const WM_UNLOCK_EXTRA As Integer = 34640 ' 0x8750

        If m.Msg = WM_LOCK_EXTRA Then

            ' The FormIterate built on the first lock is reused by every later lock and unlock.
            If _formLoop Is Nothing Then
                ' Only collect the open forms once during execution
                _formLoop = New LockScreenHelper.FormIterate(Me.Name)
            End If

            ' Iterate through all the open forms and save their position.
            ' Reposition all forms to the top left corner, save the dimensions of the largest open form to maxSize().
            maxSize = _formLoop.RepositionOpenForms

            'This needs to happen in a different thread or we end up being locked in a deadlock
            Me.Invoke(New MethodInvoker(AddressOf LockExtra))
        ElseIf (m.Msg = WM_UNLOCK_EXTRA) Then
            ' The splash exists only after a lock, so an unlock with no lock active skips straight
            ' to restoring positions, and there are none to restore before the first lock.
            If lockScreen IsNot Nothing Then
                ' Closing the splash ends the ShowDialog call in LockExtra; clearing the field and
                ' isLocked lets a later lock show a new splash.
                DirectCast(lockScreen, Form).Close()
                lockScreen.Dispose()
                lockScreen = Nothing
                isLocked = False

            End If

            ' Iterate through all the open forms and restore their position.
            If _formLoop IsNot Nothing Then _formLoop.RestoreOpenFormPositions()

        Else
            MyBase.WndProc(m)
        End If
    End Sub

    Private Sub LockExtra()
        ' A second lock message while locked shows no second splash, though WndProc has already
        ' repositioned the forms and updated maxSize again.
        If isLocked Then Exit Sub
        isLocked = True

        ' The splash is sized from the most recent maxSize; ShowDialog does not return until the
        ' unlock branch closes it.
        lockScreen = New LockScreenHelper.LockSplash(Me, maxSize)
        DirectCast(lockScreen, Form).ShowDialog(Me) ' Shows the form to the user.
    End Sub

#End Region

End Class
