''' <summary>
''' Shows Common.wname in Label2 when loaded, opens Main and brings it to the front on Button1, and
''' ends the whole application when this form closes.
''' </summary>
Public Class Start

    Private Sub Start_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Application.Exit()
    End Sub

    Private Sub Start_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        StartLoad()
    End Sub

    Public Sub StartLoad()
        Label2.Text = Common.wname
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Main.Show()
        Main.Activate()
    End Sub

End Class
