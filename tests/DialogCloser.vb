''' <summary>
''' Closes the message boxes that the code under test shows while it is in use.
''' </summary>
Public Class DialogCloser
    Implements IDisposable

    Private WithEvents timer As New Timer With {.Interval = 200, .Enabled = True}

    Private Sub Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each form As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If form.Modal Then
                form.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
