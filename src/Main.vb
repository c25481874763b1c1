Imports System.IO

''' <summary>
''' Main form for member tracking: a search fills profilearray with the matching members,
''' ShowProfile puts one of them on the form, and the check-in and check-out buttons record visits
''' for the member whose ID is shown.
''' </summary>
Public Class Main

    ''' <summary>
    ''' Order matters here: the data folder is created before the scan and face image paths are
    ''' built inside it, and the scanner objects exist before InitSDK runs.
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AdjustTrackDisplay(Me)
        RetrieveTrackDisplayOptions("TBL_TRACK_DISPLAY", Me)
        RetrieveCheckinDefaults(Me)

        ' The scanner SDK: its licence check decides whether the scanner is used.
        CScan = New NetScanW.SLibEx
        CScanEx = New NetScanWex.SLibEx
        ImageEx = New NetScanW.CImage
        IdData = New NetScanW.IdData
        IdDataEx = New NetScanWex.IdData
        CBizScan = New NetBizCOM.CBiz
        m_DirPath = Path.Combine(Application.StartupPath, "data")
        ' CreateDirectory does nothing when the folder already exists, so every start can call it.
        Directory.CreateDirectory(m_DirPath)
        m_ScanPath = Path.Combine(m_DirPath, "scan.jpg")
        m_FacePath = Path.Combine(m_DirPath, "face.jpg")
        mLicense = GetSDKLicense()
        ' DL_BZ_TIMER reads this flag, and a value of zero keeps the timer from ever reading the
        ' scanner.
        m_DLBZSDKFlag = InitSDK()
    End Sub

    Private Sub DL_BZ_TIMER_Tick(sender As Object, e As EventArgs) Handles DL_BZ_TIMER.Tick
        ' AndAlso skips CardWaiting when the flag is zero, so the scanner object is not queried
        ' unless InitSDK gave a non-zero result.
        If m_DLBZSDKFlag <> 0 AndAlso CScan.CardWaiting = 1 Then DL_BZ_SCAN_ID(Me)
    End Sub

    ''' <summary>
    ''' Finds the members that match the form and shows the first of them. With no match the
    ''' fields stay as they are, for a new member.
    ''' </summary>
    Public Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Dim dt As DataTable = Nothing
        ' The search criteria are tried in a fixed order: the ID box, then TextBox40, then last or
        ' first name with date of birth. Only the first non-empty one is used, and an all-digit ID
        ' gets the direct ID lookup.
        If txtID.Text.Trim.Length > 0 Then
            If IsNumericID(txtID.Text.Trim) Then
                dt = SearchTrackById(txtID.Text.Trim)
            Else
                dt = SearchTrack(txtID.Text.Trim, "", "", "")
            End If
        ElseIf TextBox40.Text.Trim.Length > 0 Then
            dt = SearchTrack(TextBox40.Text.Trim, "", "", "")
        ElseIf txtLname.Text.Trim.Length > 0 Or txtFname.Text.Trim.Length > 0 Then
            dt = SearchTrack("", txtLname.Text.Trim, txtFname.Text.Trim, txtDob.Text.Trim)
        End If
        ' The count is reset before the Nothing check, so a click with every box empty leaves
        ' profileCount at zero and Button17 does nothing.
        profileCount = 0
        If dt Is Nothing Then Exit Sub
        For Each row As DataRow In dt.Rows
            Dim p As New Profile
            p.MemberId = row("MEMBER_ID").ToString
            p.AuxId = row("AUX_ID").ToString
            p.DateOfBirth = DateText(row("DOB"))
            p.EnrollDate = DateText(row("ENROLL_DATE"))
            p.LNAME = row("LNAME").ToString
            p.MInitial = row("MI").ToString
            p.Gender = row("GENDER").ToString
            p.FNAME = row("FNAME").ToString
            p.MEMBERAUTH = row("MEMBER_AUTH").ToString
            p.Address1 = row("ADDRESS1").ToString
            p.Address2 = row("ADDRESS2").ToString
            p.City = row("CITY").ToString
            p.State = row("STATE").ToString
            p.Zip = row("ZIP").ToString
            p.HPhone = row("HOME_PHONE").ToString
            p.APhone = row("ALT_PHONE").ToString
            p.WPhone = row("WORK_PHONE").ToString
            p.WPhoneExt = row("WORK_EXT").ToString
            p.Emergency = row("EMER_CONTACT").ToString
            p.Classification = row("CLASS").ToString
            p.Email = row("EMAIL").ToString
            p.Company = row("COMPANY_NAME").ToString
            p.Notes = row("NOTES").ToString
            p.ExpDate = DateText(row("EXP_DATE"))
            p.License = row("DRIVERS_LICENSE").ToString
            p.SSN = row("SOCIAL_SECURITY").ToString
            p.CarMake = row("CAR_MAKE").ToString
            p.CarModel = row("CAR_MODEL").ToString
            p.CarYear = row("CAR_YEAR").ToString
            p.CarColor = row("CAR_COLOR").ToString
            p.CarPlate = row("CAR_LICENSE").ToString
            p.Custom1 = row("CUSTOM_1").ToString
            p.Custom2 = row("CUSTOM_2").ToString
            p.Box1 = row("BOX_1").ToString
            p.Box2 = row("BOX_2").ToString
            p.List1 = row("LIST_1").ToString
            p.List2 = row("LIST_2").ToString
            p.Country = row("COUNTRY").ToString
            ' Null photo columns are skipped, which leaves Image1 or Image2 as Nothing so that
            ' PhotoImage reports no picture.
            If Not IsDBNull(row("PHOTO_1")) Then p.Image1 = row("PHOTO_1")
            If Not IsDBNull(row("PHOTO_2")) Then p.Image2 = row("PHOTO_2")
            ' Rows are stored in their query order starting at index 0, so afterwards profileCount
            ' equals the number of rows read.
            profilearray(profileCount) = p
            profileCount += 1
        Next
        ShowProfile(0)
    End Sub

    ''' <summary>
    ''' A null DB value becomes an empty string. Any other value is formatted as a two-digit month,
    ''' two-digit day and four-digit year separated by slashes.
    ''' </summary>
    Private Function DateText(ByVal value As Object) As String
        If IsDBNull(value) Then Return ""
        Return Convert.ToDateTime(value).ToString("MM/dd/yyyy")
    End Function

    ''' <summary>
    ''' A null or empty array gives Nothing, and callers test for that to decide which picture or
    ''' label to show.
    ''' </summary>
    Private Function PhotoImage(ByVal data As Byte()) As Image
        If data Is Nothing OrElse data.Length = 0 Then Return Nothing
        Return Image.FromStream(New MemoryStream(data))
    End Function

    ''' <summary>
    ''' i is zero-based and indexes the profilearray filled by the last search.
    ''' </summary>
    Private Sub ShowProfile(ByVal i As Integer)
        Dim p As Profile = profilearray(i)
        txtID.Text = p.MemberId
        TextBox40.Text = p.AuxId
        txtDob.Text = p.DateOfBirth
        MaskedTextBox3.Text = p.EnrollDate
        txtLname.Text = p.LNAME
        TextBox24.Text = p.MInitial
        ComboBox7.Text = p.Gender
        txtFname.Text = p.FNAME
        ComboBox10.Text = p.MEMBERAUTH
        TextBox8.Text = p.Address1
        TextBox9.Text = p.Address2
        TextBox10.Text = p.City
        TextBox11.Text = p.State
        TextBox12.Text = p.Zip
        TextBox23.Text = p.HPhone
        TextBox25.Text = p.APhone
        TextBox27.Text = p.WPhone
        TextBox29.Text = p.WPhoneExt
        TextBox28.Text = p.Emergency
        ComboBox8.Text = p.Classification
        TextBox26.Text = p.Email
        TextBox7.Text = p.Company
        RichTextBox1.Text = p.Notes
        MaskedTextBox2.Text = p.ExpDate
        TextBox3.Text = p.License
        TextBox4.Text = p.SSN
        TextBox19.Text = p.CarMake
        TextBox18.Text = p.CarModel
        TextBox17.Text = p.CarYear
        TextBox16.Text = p.CarColor
        TextBox20.Text = p.CarPlate
        ComboBox3.Text = p.Custom1
        ComboBox4.Text = p.Custom2
        TextBox5.Text = p.Box1
        TextBox6.Text = p.Box2
        ComboBox5.Text = p.List1
        ComboBox6.Text = p.List2
        ComboBox29.Text = p.Country
        imgClient2.Image = PhotoImage(p.Image1)
        ' The two picture boxes are always in opposite states: imgClient appears in place of the
        ' member photo when there is none.
        imgClient2.Visible = imgClient2.Image IsNot Nothing
        imgClient.Visible = Not imgClient2.Visible
        PictureBox2.Image = PhotoImage(p.Image2)
        Label92.Visible = PictureBox2.Image Is Nothing
        ' The upper-cased status is compared. A status other than the three listed leaves the
        ' previous colour and the previous RedBox state in place.
        Label5.Text = p.MEMBERAUTH.ToUpper
        ' The colours that DetermineExpDate gives each status, without saving.
        Select Case Label5.Text
            Case "ACTIVE"
                Label5.ForeColor = Color.RoyalBlue
                RedBox.Visible = False
            Case "RESTRICTED"
                Label5.ForeColor = Color.Firebrick
                RedBox.BackColor = Color.Firebrick
                RedBox.Visible = True
            Case "INACTIVE"
                Label5.ForeColor = Color.Pink
                RedBox.BackColor = Color.Pink
                RedBox.Visible = True
        End Select
        ' The counter is shown one-based, for example i = 0 with 3 matches gives "(1 of 3)".
        ' Button17 reads its position back from this text.
        Label12.Text = "(" & (i + 1).ToString & " of " & profileCount.ToString & ")"
        ' The check-in info is loaded for the displayed ID before the check-in/out status is
        ' worked out. The expiry check then runs with mode 2, as when the expiry field is left.
        PopulateCheckinInfo(txtID.Text.Trim, Me)
        DetermineCheckinoutStatus(Me)
        DetermineExpDate(Me, 2)
    End Sub

    ''' <summary>
    ''' Shows the next match of the last search, and the first again after the last one.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        ' With zero or one match there is nothing to cycle through.
        If profileCount < 2 Then Exit Sub
        ' The number before " of" is the current index plus one, so taking it Mod profileCount
        ' gives the next zero-based index. For example, "(1 of 3)" goes to index 1, and "(3 of 3)"
        ' gives 3 Mod 3 = 0, the first match.
        ShowProfile(CInt(Label12.Text.Trim.Split(" ")(0).TrimStart("(").Trim) Mod profileCount)
    End Sub

    Public Sub ClearTrack()
        ' Only the form's direct child controls are visited, so input boxes inside a nested
        ' container keep their text.
        For Each c As Control In Controls
            If TypeOf c Is TextBox Or TypeOf c Is MaskedTextBox Or TypeOf c Is ComboBox Or TypeOf c Is RichTextBox Then c.Text = ""
        Next
        imgClient2.Image = Nothing
        imgClient2.Visible = False
        imgClient.Visible = True
        PictureBox2.Image = Nothing
        Label92.Visible = True
        Label5.Text = ""
        Label12.Text = ""
        RedBox.Visible = False
        ' A zero count disables Button17 until the next search.
        profileCount = 0
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If UpdateTrack(Me) Then
            sbStatusLabel1.Text = "Saved."
        Else
            sbStatusLabel1.Text = "Not saved."
        End If
    End Sub

    ''' <summary>
    ''' The Text property is set from the committed item first, so DetermineExpDate sees the newly
    ''' chosen status when it runs with mode 1.
    ''' </summary>
    Private Sub ComboBox10_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox10.SelectionChangeCommitted
        ComboBox10.Text = ComboBox10.SelectedItem.ToString
        DetermineExpDate(Me, 1)
    End Sub

    Private Sub MaskedTextBox2_Leave(sender As Object, e As EventArgs) Handles MaskedTextBox2.Leave
        DetermineExpDate(Me, 2)
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ' A visit is saved only when OkayToCheckin allows it. The status text is cleared only when
        ' the save succeeds, but the check-in info and status are refreshed either way.
        If OkayToCheckin(Me) Then
            If SaveVisit(Me, True) Then sbStatusLabel1.Text = ""
            PopulateCheckinInfo(txtID.Text.Trim, Me)
            DetermineCheckinoutStatus(Me)
            If PlayCheckinSound() Then Beep()
        Else
            sbStatusLabel1.Text = "This member cannot check in."
        End If
    End Sub

    Private Sub Button56_Click(sender As Object, e As EventArgs) Handles Button56.Click
        ' Check-out passes False to SaveVisit, has no OkayToCheckin gate and ignores the save
        ' result before refreshing the display.
        SaveVisit(Me, False)
        PopulateCheckinInfo(txtID.Text.Trim, Me)
        DetermineCheckinoutStatus(Me)
        If PlayCheckoutSound() Then Beep()
    End Sub

End Class
