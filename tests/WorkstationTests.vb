''' <summary>
''' Checks that the program's per-workstation options come from the database rows whose WNAME
''' matches Common.wname. Each test gets a fresh catalog from the constructor, inserts rows with
''' Exec, sets the workstation name, and reads the options back, either through a newly shown Main
''' window or by calling Common's query functions directly. A blank name reads the 'Admin' rows, and
''' a name with no rows reads False or 0.
''' </summary>
Public Class WorkstationTests

    Public Sub New()
        UseNewCatalog()
    End Sub

    <Fact>
    Public Sub CheckDBFindsTheMembersTable()
        Assert.True(Common.CheckDB())
        ' Dropping the table affects only this test's catalog.
        Exec("DROP TABLE TBL_MEMBERS")
        Assert.False(Common.CheckDB())
    End Sub

    <Fact>
    Public Sub TheWorkstationOptionsComeFromItsOwnRows()
        Exec("INSERT INTO TBL_CHECK_IN (WNAME,SOUND,PRINT_B,SWIPE,SCAN) VALUES ('Desk1',1,0,1,0)")
        Exec("INSERT INTO TBL_CHECK_OUT (WNAME,SWIPE,SOUND,B_OPTION) VALUES ('Desk1',1,0,0)")
        ' The 'Desk10' row below has exactly the opposite flags, so each assertion shows which row
        ' was read.
        Exec("INSERT INTO TBL_TRACK_DISPLAY (WNAME,CONTACT,VEHICLE,MISC,OTHER,PRINT_B,OVERRIDE,HELP,AUX_ID,PROFILE) VALUES ('Desk1ZBYCK1',1,0,1,0,1,1,0,1,0)")
        ' A name that only starts with the workstation's does not count.
        Exec("INSERT INTO TBL_TRACK_DISPLAY (WNAME,CONTACT,VEHICLE,MISC,OTHER,PRINT_B,OVERRIDE,HELP,AUX_ID,PROFILE) VALUES ('Desk10',0,1,0,1,0,0,1,0,1)")
        Common.wname = "Desk1"

        Dim f As Main = ShowNewMain()
        ' AdjustTrackDisplay
        Assert.False(f.Button8.Visible)
        Assert.False(f.CheckBox1.Visible)
        Assert.True(f.Button47.Visible)
        Assert.False(f.TextBox40.Visible)
        Assert.False(f.Label125.Visible)
        Assert.True(f.Button1.Enabled)
        ' RetrieveTrackDisplayOptions
        Assert.True(f.CheckBox28.Checked)
        ' These follow the Desk1 row's CONTACT through PROFILE values in order: 1,0,1,0,1,1,0,1,0.
        Assert.Equal({True, False, True, False, True, True, False, True, False},
                     {f.CheckBox19.Checked, f.CheckBox22.Checked, f.CheckBox23.Checked, f.CheckBox24.Checked, f.CheckBox25.Checked,
                      f.CheckBox21.Checked, f.CheckBox20.Checked, f.CheckBox15.Checked, f.CheckBox26.Checked})
        ' RetrieveCheckinDefaults
        Assert.Equal({True, False, True, False}, {f.CheckBox18.Checked, f.CheckBox14.Checked, f.CheckBox16.Checked, f.CheckBox27.Checked})
        ' The window is closed before the direct calls below, which read the same rows again.
        f.Close()

        Assert.Equal(1, Common.QueryTrackDisplayOptions("TBL_TRACK_DISPLAY"))
        Assert.True(Common.QueryCheckinDefaults())
        ' Each result follows one column. AutoAdd follows check-in SCAN (0), AutoCheckin follows
        ' check-in SWIPE (1), AutoCheckout follows check-out SWIPE (1), and the sounds and badge
        ' printing follow their SOUND and PRINT_B values.
        Assert.False(Common.AutoAdd())
        Assert.True(Common.AutoCheckin())
        Assert.True(Common.ACheckIn)
        Assert.True(Common.AutoCheckout())
        Assert.True(Common.ACheckOut)
        Assert.True(Common.PlayCheckinSound())
        Assert.False(Common.PlayCheckoutSound())
        Assert.False(Common.PrintBadgeOnCheckin())
    End Sub

    <Fact>
    Public Sub ABlankWorkstationReadsTheAdminRowsAndNoRowReadsFalse()
        ' Common.wname is still blank after UseNewCatalog, so this 'Admin' row is read: PRINT_B 1
        ' and SCAN 1 give True.
        Exec("INSERT INTO TBL_CHECK_IN (WNAME,SOUND,PRINT_B,SWIPE,SCAN) VALUES ('Admin',0,1,0,1)")
        Assert.True(Common.PrintBadgeOnCheckin())
        Assert.True(Common.AutoAdd())
        ' No rows exist for 'Desk2', so every lookup falls back to False or 0.
        Common.wname = "Desk2"
        Assert.False(Common.QueryCheckinDefaults())
        Assert.False(Common.PrintBadgeOnCheckin())
        Assert.Equal(0, Common.QueryTrackDisplayOptions("TBL_TRACK_DISPLAY"))
    End Sub

End Class
