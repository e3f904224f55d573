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
    ''' Clicks a button of a form that is not shown, as a click on it would.
    ''' </summary>
    Friend Sub Click(button As Button)
        GetType(Button).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(button, {EventArgs.Empty})
    End Sub

End Module
