''' <summary>
''' Drives the Login form against a fresh catalog that holds one extra workstation, Desk1 with
''' password pw1. A correct password fills the shared workstation name and rights in Common, hides
''' Login and shows Start. A wrong password shows the invalid label and keeps Login open.
''' </summary>
Public Class LoginTests

    Public Sub New()
        UseNewCatalog()
        Exec("INSERT INTO TBL_WORKSTATION (WNAME,WPASS,DALL,DADMIN,DREPORTS,DIMPEXP) VALUES ('Desk1','pw1',1,0,1,0)")
    End Sub

    Private Function ShowLogin() As Login
        Dim login As New Login
        login.Show()
        ' DoEvents lets the form finish loading its workstation list before a name is picked.
        Application.DoEvents()
        login.ComboBox12.Text = "Desk1"
        Return login
    End Function

    <Fact>
    Public Sub SignInWithTheRightPasswordOpensStart()
        Dim login As Login = ShowLogin()
        Assert.Equal({"Admin", "Desk1"}, login.ComboBox12.Items.Cast(Of String).ToArray())
        login.TextBox1.Text = "pw1"
        login.Button25.PerformClick()
        Application.DoEvents()
        Assert.Equal("Desk1", Common.wname)
        Assert.True(Common.dall)
        Assert.False(Common.dadmin)
        Assert.False(login.Visible)
        Dim start As Start = Global.BrasaVio.My.MyProject.Forms.Start
        Assert.True(start.Visible)
        Assert.Equal("Desk1", start.Label2.Text)
        start.Hide()
        login.Dispose()
    End Sub

    <Fact>
    Public Sub SignInWithAWrongPasswordSaysInvalid()
        Dim login As Login = ShowLogin()
        login.TextBox1.Text = "wrong"
        login.Button25.PerformClick()
        Assert.True(login.Label8.Visible)
        ' A failed sign-in leaves the shared workstation name empty.
        Assert.Equal("", Common.wname)
        Assert.True(login.Visible)
        login.Dispose()
    End Sub

End Class
