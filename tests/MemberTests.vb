''' <summary>
''' Tests the member screen and the Common routines it calls, each on a fresh catalog with a newly
''' shown Main form that is closed on dispose. The tests type into the form's boxes and press its
''' buttons, then read the database back with Query: Button16 searches, Button17 steps through the
''' matches, Button1 saves, Button9 checks in and Button56 checks out. Helpers fill in a new member,
''' or search by member id after clearing the form, and AddMember adds members and returns their
''' ids.
''' </summary>
Public Class MemberTests
    Implements IDisposable

    Private ReadOnly f As Main

    Public Sub New()
        UseNewCatalog()
        f = ShowNewMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f.Close()
    End Sub

    ''' <summary>
    ''' Gives fixed month-first text, as the form's date boxes show it.
    ''' </summary>
    Private Shared Function Day(ByVal d As Date) As String
        Return d.ToString("MM/dd/yyyy")
    End Function

    Private Sub TypeNewMember(ByVal id As String)
        f.txtID.Text = id
        f.txtFname.Text = "Ann"
        f.txtLname.Text = "Lee"
        f.txtDob.Text = "01/02/1980"
        ' MaskedTextBox3 gets today, and MaskedTextBox2, the expiry, gets a date a year ahead.
        f.MaskedTextBox3.Text = Day(Date.Today)
        f.MaskedTextBox2.Text = Day(Date.Today.AddYears(1))
        f.ComboBox10.Text = "Active"
    End Sub

    Private Sub Find(ByVal id As Integer)
        ' Clearing the form first keeps the last member's names and dates out of the search.
        f.ClearTrack()
        f.txtID.Text = id.ToString
        f.Button16.PerformClick()
    End Sub

    <Fact>
    Public Sub SavingANewIdAddsAMemberWithItAsAuxId()
        TypeNewMember("1001")
        f.Button1.PerformClick()
        Assert.Equal("Saved.", f.sbStatusLabel1.Text)
        Assert.Equal("(1 of 1)", f.Label12.Text)
        ' The new id typed into txtID becomes the aux id, and txtID then shows the generated
        ' MEMBER_ID.
        Assert.Equal("1001", f.TextBox40.Text)
        Dim row As DataRow = Query("SELECT * FROM TBL_MEMBERS").Rows(0)
        Assert.Equal(row("MEMBER_ID").ToString, f.txtID.Text)
        Assert.Equal("1001", row("AUX_ID"))
        Assert.Equal(New Date(1980, 1, 2), row("DOB"))
        ' The status label shows the authorisation in capitals.
        Assert.Equal("ACTIVE", f.Label5.Text)
    End Sub

    <Fact>
    Public Sub SavingAShownMemberUpdatesIt()
        Dim id As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        Find(id)
        f.TextBox10.Text = "Paris"
        f.Button1.PerformClick()
        Assert.Equal("Saved.", f.sbStatusLabel1.Text)
        Dim rows As DataTable = Query("SELECT * FROM TBL_MEMBERS")
        ' Saving a member found by a search updates that row instead of adding another.
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal("Paris", rows.Rows(0)("CITY"))
    End Sub

    <Fact>
    Public Sub ANameSearchShowsItsMatchesInTurn()
        Dim first As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        Dim second As Integer = AddMember("A2", "Lee", "Ann", New Date(1990, 5, 6), "Active", Date.Today.AddYears(1))
        ' Only the second member has a visit, which lets the history box tell the two members
        ' apart.
        Exec("INSERT INTO TBL_VISIT_HISTORY (MEMBER_ID,VISIT_IN,VISIT_OUT,VISIT_NOTE) VALUES (@p0,@p1,@p1,'')", second, Date.Today.AddDays(-3))
        f.txtLname.Text = "Lee"
        f.txtFname.Text = "Ann"
        f.Button16.PerformClick()
        Assert.Equal("(1 of 2)", f.Label12.Text)
        Assert.Equal(2, Common.profileCount)
        Assert.Equal(first.ToString, f.txtID.Text)
        Assert.Equal("A1", f.TextBox40.Text)
        Assert.Equal("01/02/1980", f.txtDob.Text)
        ' The first match has no visits, so its history box is empty.
        Assert.Equal("", f.RichTextBox2.Text)

        f.Button17.PerformClick()
        Assert.Equal("(2 of 2)", f.Label12.Text)
        Assert.Equal(second.ToString, f.txtID.Text)
        Assert.Equal("05/06/1990", f.txtDob.Text)
        Assert.StartsWith("[", f.RichTextBox2.Text)
        f.TextBox10.Text = "Paris"
        ' Saving acts on the match shown on screen, not on the first match.
        f.Button1.PerformClick()
        Assert.Equal("Paris", Query("SELECT CITY FROM TBL_MEMBERS WHERE MEMBER_ID=@p0", second).Rows(0)(0))

        ' Stepping past the last match wraps round to the first and clears the shared visit id.
        f.Button17.PerformClick()
        Assert.Equal("(1 of 2)", f.Label12.Text)
        Assert.Equal(first.ToString, f.txtID.Text)
        Assert.Equal("", f.RichTextBox2.Text)
        Assert.Equal("", Common.visitid)
    End Sub

    <Fact>
    Public Sub TheSearchGoesByMemberIdAuxIdOrNamesAndDob()
        AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        Dim second As Integer = AddMember("B7", "Lee", "Ann", New Date(1990, 5, 6), "Active", Date.Today.AddYears(1))
        Find(second)
        Assert.Equal("B7", f.TextBox40.Text)
        f.ClearTrack()
        ' The aux id lookup ignores case, so b7 finds B7.
        f.txtID.Text = "b7"
        f.Button16.PerformClick()
        Assert.Equal(second.ToString, f.txtID.Text)
        f.ClearTrack()
        f.TextBox40.Text = "A1"
        f.Button16.PerformClick()
        Assert.Equal("Lee", f.txtLname.Text)
        f.ClearTrack()
        f.txtLname.Text = "Lee"
        f.txtFname.Text = "Ann"
        ' Both members share their names, so the birth date narrows the two matches to one.
        f.txtDob.Text = "05/06/1990"
        f.Button16.PerformClick()
        Assert.Equal("(1 of 1)", f.Label12.Text)
        Assert.Equal(second.ToString, f.txtID.Text)
        ' No match leaves the typed fields for a new member.
        f.ClearTrack()
        f.txtID.Text = "999"
        f.txtLname.Text = "Typed"
        f.Button16.PerformClick()
        Assert.Equal(0, Common.profileCount)
        Assert.Equal("Typed", f.txtLname.Text)
    End Sub

    <Fact>
    Public Sub SavingAnIdThatIsAnotherMembersAuxIdAddsNothing()
        ' The typed id equals another member's aux id, so the new member is refused.
        AddMember("1001", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        TypeNewMember("1001")
        f.txtFname.Text = "Bob"
        f.Button1.PerformClick()
        Assert.Equal("Not saved.", f.sbStatusLabel1.Text)
        Assert.Equal(1, Query("SELECT * FROM TBL_MEMBERS").Rows.Count)
    End Sub

    <Fact>
    Public Sub APhotoOverTheSizeLimitIsNotSaved()
        Dim id As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        Find(id)
        ' Random noise compresses poorly, so this 1600 by 1600 image goes over the photo size
        ' limit.
        Dim noise As New Bitmap(1600, 1600)
        Dim rnd As New Random(1)
        For x As Integer = 0 To 1599
            For y As Integer = 0 To 1599
                noise.SetPixel(x, y, Color.FromArgb(rnd.Next(256), rnd.Next(256), rnd.Next(256)))
            Next
        Next
        f.imgClient2.Image = noise
        f.imgClient2.Visible = True
        f.TextBox10.Text = "Paris"
        Dim saved As Boolean
        ' The refusal shows a message box, and DialogCloser closes it so that the call can return.
        Using New DialogCloser
            saved = Common.UpdateTrack(f)
        End Using
        Assert.False(saved)
        ' The whole update is refused, so the city typed along with the photo is not stored
        ' either.
        Assert.True(IsDBNull(Query("SELECT * FROM TBL_MEMBERS").Rows(0)("CITY")))
        ' A small photo is saved and shown again.
        f.imgClient2.Image = New Bitmap(40, 50)
        Assert.True(Common.UpdateTrack(f))
        Find(id)
        Assert.True(f.imgClient2.Visible)
        Assert.Equal(40, f.imgClient2.Image.Width)
    End Sub

    <Fact>
    Public Sub InactiveAndExpiredMembersTurnInactive()
        Dim id As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        Find(id)
        f.ComboBox10.Text = "Inactive"
        ' Setting Inactive moves the expiry to yesterday on screen and writes both the status and
        ' the expiry to the row at once, without pressing Button1.
        Common.DetermineExpDate(f, 1)
        Assert.Equal("INACTIVE", f.Label5.Text)
        Assert.Equal(Day(Date.Today.AddDays(-1)), f.MaskedTextBox2.Text)
        Dim row As DataRow = Query("SELECT * FROM TBL_MEMBERS").Rows(0)
        Assert.Equal("Inactive", row("MEMBER_AUTH"))
        Assert.Equal(Date.Today.AddDays(-1), row("EXP_DATE"))

        ' An expiry of today already counts as expired, so simply finding the member marks it
        ' Inactive.
        Dim expired As Integer = AddMember("A2", "Kim", "Bo", New Date(1980, 1, 2), "Active", Date.Today)
        Find(expired)
        Assert.Equal("INACTIVE", f.Label5.Text)
        Assert.Equal("Inactive", Query("SELECT MEMBER_AUTH FROM TBL_MEMBERS WHERE MEMBER_ID=@p0", expired).Rows(0)(0))
    End Sub

    <Theory>
    <InlineData(1, 12, "MONTHS")>
    <InlineData(2, 0, "STORED")>
    <InlineData(4, 10, "DAYS")>
    <InlineData(9, 0, "TODAY")>
    Public Sub ActiveTakesTheWorkstationsDefaultExpiry(ByVal option1 As Integer, ByVal unit As Integer, ByVal expected As String)
        ' The default row for the Admin workstation chooses the rule: B_OPTION 1 adds CUNIT
        ' months, 2 takes EXPDATE, 4 adds CUNIT days, and 9 gives today. With option 4 and a unit
        ' of 10, the expiry is today plus 10 days.
        Exec("INSERT INTO TBL_DEFAULTS (WNAME,B_OPTION,CUNIT,EXPDATE) VALUES ('Admin',@p0,@p1,@p2)", option1, unit, New Date(2031, 3, 4))
        ' The member starts Inactive with yesterday's expiry, so switching to Active needs a new
        ' date.
        Dim id As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Inactive", Date.Today.AddDays(-1))
        Find(id)
        f.ComboBox10.Text = "Active"
        Common.DetermineExpDate(f, 1)
        Assert.Equal("ACTIVE", f.Label5.Text)
        Dim want As Date = Date.Today
        Select Case expected
            Case "MONTHS" : want = Date.Today.AddMonths(12)
            Case "STORED" : want = New Date(2031, 3, 4)
            Case "DAYS" : want = Date.Today.AddDays(10)
        End Select
        Assert.Equal(Day(want), f.MaskedTextBox2.Text)
    End Sub

    <Fact>
    Public Sub CheckInAndOutWriteTheVisit()
        Dim id As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        Find(id)
        ' The area picked in ComboBox3 goes into the visit line after a comma.
        f.ComboBox3.Text = "Gym"
        f.Button9.PerformClick()
        Dim visit As DataRow = Query("SELECT * FROM TBL_VISIT_HISTORY").Rows(0)
        Assert.Equal(id, CInt(visit("MEMBER_ID")))
        Assert.True(IsDBNull(visit("VISIT_OUT")))
        Assert.StartsWith("[", f.RichTextBox2.Text)
        Assert.Contains(",Gym", f.RichTextBox2.Text)
        Assert.True(f.Button56.Visible)
        Assert.False(f.Button9.Visible)

        f.Button56.PerformClick()
        Assert.False(IsDBNull(Query("SELECT * FROM TBL_VISIT_HISTORY").Rows(0)("VISIT_OUT")))
        Assert.True(f.Button9.Visible)
        Assert.False(f.Button56.Visible)
    End Sub

    <Fact>
    Public Sub ARestrictedMemberChecksInOnlyWithTheOverride()
        Dim active As Integer = AddMember("A0", "Kim", "Bo", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        Dim id As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Restricted", Date.Today.AddYears(1))
        ' An Active member is shown first, so the Restricted colours are seen replacing another
        ' member's colours.
        Find(active)
        Find(id)
        Assert.Equal("RESTRICTED", f.Label5.Text)
        Assert.Equal(Color.Firebrick, f.Label5.ForeColor)
        Assert.True(f.RedBox.Visible)
        f.Button9.PerformClick()
        Assert.Equal("This member cannot check in.", f.sbStatusLabel1.Text)
        Assert.Equal(0, Query("SELECT * FROM TBL_VISIT_HISTORY").Rows.Count)
        ' The override checkbox lets the check-in through and records the override as the visit
        ' note.
        f.CheckBox1.Checked = True
        f.Button9.PerformClick()
        Assert.Equal("Overriden to checkin user.", Query("SELECT * FROM TBL_VISIT_HISTORY").Rows(0)("VISIT_NOTE"))
        Assert.NotEqual("This member cannot check in.", f.sbStatusLabel1.Text)
        ' Shown after the Restricted member, an Active one has its own colours.
        Find(active)
        Assert.Equal(Color.RoyalBlue, f.Label5.ForeColor)
        Assert.False(f.RedBox.Visible)
    End Sub

    <Fact>
    Public Sub ACutOffClosesAVisitBegunAfterItOnTheNextDayInADayFirstCulture()
        ' B_OPTION 2 closes open visits at the CHKTIME2 time of day for the Admin workstation.
        Exec("UPDATE TBL_CHECK_OUT SET B_OPTION=2,CHKTIME2='18:00' WHERE WNAME='Admin'")
        Dim id As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        ' The visit began at 20:00 on the 20th, after that day's 18:00, so the first cut-off after
        ' it is 18:00 on the 21st.
        Exec("INSERT INTO TBL_VISIT_HISTORY (MEMBER_ID,VISIT_IN,VISIT_NOTE) VALUES (@p0,@p1,'')", id, New Date(2026, 1, 20, 20, 0, 0))
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Under en-GB, dates read day first, and the closing time must still land on the 21st
        ' rather than on a swapped day and month.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            ' The search applies the check-out rule to the member's open visit.
            Find(id)
        Finally
            ' The culture is put back even if the search throws, so later tests run under the
            ' earlier culture.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal(New Date(2026, 1, 21, 18, 0, 0), Query("SELECT VISIT_OUT FROM TBL_VISIT_HISTORY").Rows(0)(0))
        Assert.True(f.Button9.Visible)
    End Sub

    ''' <summary>
    ''' An open visit that began hoursAgo, under each check-out rule: closed at the deadline
    ''' (closedAfter minutes after check-in), or left open with the check-out button shown.
    ''' </summary>
    <Theory>
    <InlineData(1, 30, "Minutes", "", 2, 30)>
    <InlineData(1, 3, "Hours", "", 2, -1)>
    <InlineData(1, 90, "Seconds", "", 2, 1.5)>
    <InlineData(2, 0, "", "18:00:00", 30, -2)>
    <InlineData(3, 0, "", "", 2, -1)>
    <InlineData(0, 0, "", "", 2, -1)>
    Public Sub TheCheckOutRuleClosesAnOpenVisit(ByVal option1 As Integer, ByVal quantity As Integer, ByVal unit As String, ByVal cutoff As String, ByVal hoursAgo As Integer, ByVal closedAfter As Double)
        ' Examples: with option 1 and 30 Minutes, a visit two hours old closes 30 minutes after
        ' check-in. With 3 Hours, the time has not run out after two hours, so the visit stays
        ' open. With 90 Seconds, the visit closes 1.5 minutes in. Options 3 and 0 leave the visit
        ' open in these cases.
        Exec("UPDATE TBL_CHECK_OUT SET B_OPTION=@p0,CQUAN=@p1,CUNIT=@p2,CHKTIME2=@p3 WHERE WNAME='Admin'", option1, quantity, unit, cutoff)
        Dim id As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        Dim visitIn As Date = Date.Now.AddHours(-hoursAgo)
        ' Dropping the fraction of a second lets the stored time compare equal to the computed
        ' deadline.
        visitIn = visitIn.AddTicks(-(visitIn.Ticks Mod TimeSpan.TicksPerSecond))
        Exec("INSERT INTO TBL_VISIT_HISTORY (MEMBER_ID,VISIT_IN,VISIT_NOTE) VALUES (@p0,@p1,'')", id, visitIn)
        Find(id)
        Dim visitOut As Object = Query("SELECT VISIT_OUT FROM TBL_VISIT_HISTORY").Rows(0)(0)
        If closedAfter >= 0 Then
            Assert.Equal(visitIn.AddMinutes(closedAfter), visitOut)
            ' The history then holds two bracketed entries.
            Assert.Equal(2, f.RichTextBox2.Text.Split("["c).Length - 1)
            Assert.True(f.Button9.Visible)
        ElseIf closedAfter = -2 Then
            ' The first cut-off after the check-in.
            Dim first As Date = visitIn.Date + TimeSpan.Parse(cutoff)
            ' When that day's cut-off time falls before the check-in, the deadline is the next
            ' day's, so a visit 30 hours old closes at whichever 18:00 first follows it.
            Assert.Equal(If(first < visitIn, first.AddDays(1), first), visitOut)
        Else
            ' A rule whose time has not run out leaves VISIT_OUT null and the check-out button
            ' showing.
            Assert.True(IsDBNull(visitOut))
            Assert.True(f.Button56.Visible)
            Assert.False(f.Button9.Visible)
        End If
    End Sub

End Class
