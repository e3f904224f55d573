''' <summary>
''' Stands in for the host program's (Zalnevel's) class library, which can't be had here: what an
''' Extra uses while the host holds it locked.
''' </summary>
Public NotInheritable Class LockScreenHelper

    ''' <summary>
    ''' Moves the open forms to the top-left corner for the lock and puts them back afterwards.
    ''' </summary>
    Public Class FormIterate
        Private ReadOnly _positions As New Dictionary(Of Form, Point)

        ''' <summary>
        ''' formName is the name of the Extra's main form; every open form is moved, that one too.
        ''' </summary>
        Public Sub New(formName As String)
        End Sub

        ''' <summary>
        ''' Remembers where each open form is, moves it to the top-left corner and returns a size
        ''' that covers the largest.
        ''' </summary>
        Public Function RepositionOpenForms() As Size
            Dim largest As Size = Size.Empty
            _positions.Clear()
            For Each f As Form In Application.OpenForms
                _positions(f) = f.Location
                f.Location = Point.Empty
                largest = New Size(Math.Max(largest.Width, f.Width), Math.Max(largest.Height, f.Height))
            Next
            Return largest
        End Function

        Public Sub RestoreOpenFormPositions()
            For Each entry In _positions
                If Not entry.Key.IsDisposed Then entry.Key.Location = entry.Value
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Covers the moved forms and tells the user that the host has locked the Extra. The Extra
    ''' shows it with ShowDialog and closes it on unlock.
    ''' </summary>
    Public Class LockSplash
        Inherits Form

        Public Sub New(owner As Form, size As Size)
            Me.Text = "Zalnevel"
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = owner.Location
            Me.Size = size
            Me.Controls.Add(New Label With {
                .Dock = DockStyle.Fill,
                .TextAlign = ContentAlignment.MiddleCenter,
                .Text = "Zalnevel has locked this Extra." & Environment.NewLine & "It is released when Zalnevel unlocks it."
            })
        End Sub
    End Class

End Class
