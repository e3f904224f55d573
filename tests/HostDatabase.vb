Imports System.IO
Imports System.Reflection

''' <summary>
''' The host database stand-in on a free port of this machine, on a fresh copy of the sample data;
''' the program's DatabaseHelper points at it.
''' </summary>
Friend NotInheritable Class HostDatabase
    Implements IDisposable

    Private ReadOnly _file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".db")
    Private ReadOnly _server As Process
    Public ReadOnly ConnectionString As String

    Public Sub New()
        Dim port = FreePort()
        _server = StartStandIn("ZalnevelDb", port, _file)
        ConnectionString = "Data Source=127.0.0.1," & port & ";Initial Catalog=Zalnevel;User ID=sa;Password=x"
        DatabaseHelper.DatabaseConnection = ConnectionString
    End Sub

    ''' <summary>
    ''' Runs SQL text with parameters through the program's own data layer.
    ''' </summary>
    Public Function Run(sql As String, ParamArray parameters As Object()) As DataTable
        Using db As New SqlDataAccessLayer()
            db.CreateConnection(ConnectionString)
            db.Query = sql
            For i = 0 To parameters.Length - 1 Step 2
                db.AddParameter(CStr(parameters(i)), parameters(i + 1))
            Next
            Return db.ExecuteDataTable()
        End Using
    End Function

    ''' <summary>
    ''' Approves every school and selects every classroom of school 1, so the start warns of nothing.
    ''' </summary>
    Public Sub SelectSchoolsAndClassrooms()
        Dim schools = StoredProcedures.GetAllSchoolsList()
        schools.ForEach(Sub(s) s.IsSelected = True)
        StoredProcedures.SaveSchoolRecords(New ComponentModel.BindingList(Of DataTypes.SchoolInfoShort)(schools))
        Dim classrooms = StoredProcedures.GetAllClassroomsList(1)
        classrooms.ForEach(Sub(c) c.IsSelected = True)
        StoredProcedures.SaveClassroomRecords(1, New ComponentModel.BindingList(Of ClassroomInfoShort)(classrooms))
    End Sub

    ''' <summary>
    ''' The main form as its Load leaves it for the sample user 1 and school 1. (Load itself closes the
    ''' form here: the test process's command line is not the host's.)
    ''' </summary>
    Public Function LoadMainForm() As frmAbcMouse
        AbcShared.ZalnevelUser = StoredProcedures.GetUserInfo(1)
        AbcShared.SchoolInfo = StoredProcedures.GetSchoolInfo(1)
        AbcShared.AbcKotEmailAddress = StoredProcedures.GetAbcMouseEmailAddressForZalnevelUser(1, AbcShared.ZalnevelUser)
        AbcShared.AbcKotChildTrackingID = StoredProcedures.GetAbcMouseChildTrackingItemId(1)
        Dim main As New frmAbcMouse()
        GetType(frmAbcMouse).GetField("_schoolId", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(main, 1)
        Dim window = main.Handle ' the upload's worker reports back through the form's window
        Return main
    End Function

    ''' <summary>
    ''' Enters the sample account and chooses Transmit, then Yes; the upload runs on its worker.
    ''' </summary>
    Public Shared Sub StartTransmit(main As frmAbcMouse, password As String)
        main.txtUserName.Text = ImportServer.Email
        main.txtPassword.Text = password
        AnswerMessageBox("Transmit", "Yes")
        Raise(main.btnTransmit, "OnClick", EventArgs.Empty)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Kill()
        _server.WaitForExit()
        File.Delete(_file)
    End Sub

End Class
