Imports System.Reflection

''' <summary>
''' Answers the program's modal dialogs and message boxes from a timer on the test's own thread,
''' which ticks while the dialog's modal loop runs.
''' </summary>
Friend Module Dialogs

    ''' <summary>
    ''' Runs action on the next visible form with that title, once.
    ''' </summary>
    Friend Sub WhenShown(title As String, action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim found = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Text = title)
                If found Is Nothing Then Return
                timer.Dispose()
                action(found)
            End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Answers the next message box with that caption by its button, and returns its text.
    ''' </summary>
    Friend Function AnswerMessageBox(caption As String, button As String) As Func(Of String)
        Dim text As String = Nothing
        WhenShown(caption,
            Sub(box)
                text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box))
                box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
            End Sub)
        Return Function() text
    End Function

    ''' <summary>
    ''' Raises a control's event through its protected On... method, as a click or key press on it
    ''' would, also on a form that is not shown.
    ''' </summary>
    Friend Sub Raise(target As Control, onEvent As String, e As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' Posts a window message to a window's queue, as another program sends it.
    ''' </summary>
    Friend Sub PostMessage(window As Control, message As Integer)
        Dim xplatUI = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim msgType = GetType(Form).Assembly.GetType("System.Windows.Forms.Msg")
        xplatUI.GetMethod("PostMessage", BindingFlags.Static Or BindingFlags.NonPublic, Nothing, {GetType(IntPtr), msgType, GetType(IntPtr), GetType(IntPtr)}, Nothing).
            Invoke(Nothing, {window.Handle, [Enum].ToObject(msgType, message), IntPtr.Zero, IntPtr.Zero})
    End Sub

    ''' <summary>
    ''' Runs the test thread's message loop until the condition holds, for at most 30 seconds.
    ''' </summary>
    Friend Function PumpUntil(condition As Func(Of Boolean)) As Boolean
        Dim deadline = Date.Now.AddSeconds(30)
        While Not condition()
            If Date.Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

End Module
