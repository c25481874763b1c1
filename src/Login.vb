''' <summary>
''' Runs the workstation login form. On load it fills ComboBox12 with the trimmed WNAME values from
''' Common.QueryWorkstation. When shown, it preselects the name saved in My.Settings.wname, passed
''' through Common.Transform with "123". Button25_Click, also reached by pressing Enter in TextBox1,
''' looks for a row whose name and password equal the inputs. On a match it copies that row's four
''' flags and name into shared Common fields, keeps or clears the saved name according to
''' CheckBox18, hides this form and shows Start; otherwise Label8 appears until TextBox1 is edited.
''' </summary>
Public Class Login

    Private Sub Login_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing this form ends the whole application, so after a good login the form is only
        ' hidden, never closed.
        Application.Exit()
    End Sub

    Private Sub Login_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CheckBox18.Checked = False
        ComboBox12.Items.Clear()
        TextBox1.Text = ""
        Label8.Visible = False

        Dim dwork As DataTable = Common.QueryWorkstation()
        If dwork IsNot Nothing Then
            For Each row As DataRow In dwork.Rows
                ComboBox12.Items.Add(row("WNAME").ToString.Trim)
            Next
        End If
        ' Nothing is selected yet; Login_Shown selects an entry if a saved name matches one.
        ComboBox12.SelectedIndex = -1

    End Sub

    Private Sub Login_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Try
            If Not String.IsNullOrEmpty(My.Settings.wname) Then
                ' The saved value is put through the same Transform call with "123" that
                ' Button25_Click uses when saving, before it is compared with the list entries.
                Dim strFrom As String = Common.Transform(My.Settings.wname, "123")
                If ComboBox12.Items.Count > 0 Then
                    Dim found As Integer = 0
                    For i = 0 To ComboBox12.Items.Count - 1
                        If ComboBox12.Items.Item(i).ToString = strFrom Then
                            ComboBox12.SelectedIndex = i
                            CheckBox18.Checked = True
                            found = 1
                            TextBox1.Focus()
                            Exit For
                        End If
                    Next
                    If found = 0 Then ComboBox12.Focus()
                End If
            Else
                ComboBox12.Focus()
            End If
        Catch
        End Try
        

    End Sub

    Private Sub Button25_Click(sender As Object, e As EventArgs) Handles Button25.Click

        Dim dwork As DataTable = Common.QueryWorkstation()

        If dwork IsNot Nothing Then
            Dim ok As Integer = 0
            For Each row As DataRow In dwork.Rows
                ' Rows are checked in table order, and the first row matching both name and
                ' password supplies the flags.
                If row("WNAME").ToString = ComboBox12.Text And row("WPASS").ToString = TextBox1.Text Then
                    Common.dall = Convert.ToBoolean(row("DALL"))
                    Common.dadmin = Convert.ToBoolean(row("DADMIN"))
                    Common.dreports = Convert.ToBoolean(row("DREPORTS"))
                    Common.dimpexp = Convert.ToBoolean(row("DIMPEXP"))
                    Common.wname = row("WNAME").ToString
                    ok = 1
                    Exit For
                End If
            Next

            ' Settings are saved before the form is hidden, so the next start sees the remembered
            ' name, or an empty one.
            If ok = 1 Then
                If CheckBox18.Checked Then
                    My.Settings.wname = Common.Transform(ComboBox12.Text, "123")
                Else
                    My.Settings.wname = ""
                End If
                My.Settings.Save()
                Me.Visible = False
                If Not My.Forms.m_Start Is Nothing Then My.Forms.Start.StartLoad()
                My.Forms.Start.Show()
            Else
                Label8.Visible = True
            End If
        End If
        
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        Label8.Visible = False
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            ' Enter submits the login, and the key is marked handled so the text box does not also
            ' process it.
            Button25_Click(Nothing, Nothing)
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

End Class
