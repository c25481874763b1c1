Imports System.Drawing.Imaging

Public Class ScanTests
    Implements IDisposable

    ''' <summary>
    ''' A separate temporary folder for each test class instance, so card files from one test never
    ''' feed another; the scanner code is pointed at it through BRASAVIO_CARD_DIR.
    ''' </summary>
    Private ReadOnly cardDir As String = Path.Combine(Path.GetTempPath(), "brasavio-card-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly f As Main

    Public Sub New()
        ' The catalog and the card folder are set up before the window is created, so the new Main
        ' starts against this test's database and folder.
        UseNewCatalog()
        Directory.CreateDirectory(cardDir)
        Environment.SetEnvironmentVariable("BRASAVIO_CARD_DIR", cardDir)
        f = ShowNewMain()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clearing the process-wide variable keeps later test classes from scanning this folder;
        ' this only works because test parallelization is disabled for the assembly.
        Environment.SetEnvironmentVariable("BRASAVIO_CARD_DIR", Nothing)
        f.Close()
    End Sub

    ''' <summary>
    ''' Writes one field per line into card.txt plus two blank JPEGs of different widths, 86 for the
    ''' card and 30 for the face, so tests can tell which image landed in which box. With no
    ''' arguments card.txt is written empty, which is how an unreadable card is produced.
    ''' </summary>
    Private Sub LayOutCard(ParamArray fields As String())
        File.WriteAllLines(Path.Combine(cardDir, "card.txt"), fields)
        Using card As New Bitmap(86, 54)
            card.Save(Path.Combine(cardDir, "card.jpg"), ImageFormat.Jpeg)
        End Using
        Using face As New Bitmap(30, 40)
            face.Save(Path.Combine(cardDir, "face.jpg"), ImageFormat.Jpeg)
        End Using
    End Sub

    Private Sub LayOutLicence()
        ' The State field is what makes this a licence. The middle name is lower case so the test
        ' can show that only its first letter is kept, with its case unchanged.
        LayOutCard("NameFirst=Ann", "NameMiddle=quinn", "NameLast=Lee", "License=D1234567", "DateOfBirth=01/02/1980",
                   "Address=1 Main St", "City=Springfield", "State=IL", "Zip=62701")
    End Sub

    <Fact>
    Public Sub TheLicenceCheckKeepsTheScannerOff()
        ' With the flag at 0, InitSDK returns False, so no hardware is started during the tests.
        Assert.Equal(0, Device.m_DLBZSDKFlag)
        Assert.False(Device.InitSDK())
    End Sub

    <Fact>
    Public Sub ADriverLicenceFillsTheMemberFields()
        LayOutLicence()
        ' A front scan: the date of birth is copied as written, the visit date box gets today's
        ' date as MM/dd/yyyy, and card.txt is deleted once it has been read.
        Device.DL_BZ_SCAN_ID(f)
        Assert.Equal("Ann", f.txtFname.Text)
        Assert.Equal("q", f.TextBox24.Text)
        Assert.Equal("Lee", f.txtLname.Text)
        Assert.Equal("01/02/1980", f.txtDob.Text)
        Assert.Equal("D1234567", f.TextBox3.Text)
        Assert.Equal("1 Main St", f.TextBox8.Text)
        Assert.Equal("62701", f.TextBox12.Text)
        Assert.Equal(Date.Today.ToString("MM/dd/yyyy"), f.MaskedTextBox3.Text)
        Assert.Equal(30, f.imgClient2.Image.Width)
        Assert.True(f.imgClient2.Visible)
        Assert.Equal(86, f.PictureBox2.Image.Width)
        Assert.False(File.Exists(Path.Combine(cardDir, "card.txt")))
        ' Scanning the back keeps the face shown, and the next scan releases the back's image.
        LayOutLicence()
        ' A second argument of 1 scans the back: the face image from the front stays, and the new
        ' card image replaces the one in PictureBox2.
        Device.DL_BZ_SCAN_ID(f, 1)
        Assert.Equal(30, f.imgClient2.Image.Width)
        Dim back As Image = f.PictureBox2.Image
        LayOutLicence()
        Device.DL_BZ_SCAN_ID(f, 1)
        ' A disposed GDI+ image throws ArgumentException when its properties are read, so this
        ' shows the earlier back image was disposed and not just replaced.
        Assert.Throws(Of ArgumentException)(Function() back.Width)
    End Sub

    <Fact>
    Public Sub ALicenceOfASavedMemberShowsThatMember()
        ' The name and birth date match the licence. The scan then finds this member and shows
        ' them instead of filling fields from the card, so the licence number box stays empty.
        Dim id As Integer = AddMember("A1", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        LayOutLicence()
        Device.DL_BZ_SCAN_ID(f)
        Assert.Equal(id.ToString, f.txtID.Text)
        Assert.Equal("(1 of 1)", f.Label12.Text)
        Assert.Equal("", f.TextBox3.Text)
    End Sub

    <Fact>
    Public Sub ACardWithoutAStateIsReadAsABusinessCard()
        ' Numeric keys with no State field. The middle name "Paul" is cut to "P", as with the
        ' licence.
        LayOutCard("5=John", "6=Paul", "7=Smith", "0=555-0100", "2=john@example.com", "11=Elm Street", "12=Dover", "13=DE", "14=19901")
        Device.DL_BZ_SCAN_ID(f)
        Assert.Equal("John", f.txtFname.Text)
        Assert.Equal("P", f.TextBox24.Text)
        Assert.Equal("Smith", f.txtLname.Text)
        Assert.Equal("555-0100", f.TextBox23.Text)
        Assert.Equal("john@example.com", f.TextBox26.Text)
        Assert.Equal("Elm Street", f.TextBox8.Text)
        Assert.Equal("DE", f.TextBox11.Text)
        ' Slashes and spaces are removed before comparing, so an empty box counts as empty whether
        ' or not it shows date separators.
        Assert.Equal("", f.txtDob.Text.Replace("/", "").Trim)
        ' A card that cannot be read shows the error and fills nothing.
        LayOutCard()
        Device.DL_BZ_SCAN_ID(f)
        Assert.Equal("Scanner Error", f.Label8.Text)
        Assert.Equal("", f.txtFname.Text)
    End Sub

    <Fact>
    Public Sub WithNoCardNothingIsFilledAndTheScannerIsReset()
        ' Seeds a name and turns the timer off, so the test can show that a scan with no card.txt
        ' clears the fields and turns the timer back on.
        f.txtFname.Text = "Old"
        f.DL_BZ_TIMER.Enabled = False
        Device.DL_BZ_SCAN_ID(f)
        Assert.Equal("", f.txtFname.Text)
        Assert.Equal("", f.txtLname.Text)
        Assert.Equal("", f.Label8.Text)
        Assert.True(f.DL_BZ_TIMER.Enabled)
    End Sub

    <Theory>
    <InlineData("United States", 0)>
    <InlineData("Canada", 1)>
    <InlineData("America", 2)>
    <InlineData("Europe", 3)>
    <InlineData("Australia", 4)>
    <InlineData("Asia", 5)>
    <InlineData("Africa", 7)>
    <InlineData("canada", -1)>
    Public Sub RegionNamesMapToTheirIndex(ByVal region As String, ByVal index As Integer)
        ' Index 6 has no name here, so Africa maps to 7. The lookup is case-sensitive: "canada"
        ' gives -1.
        Assert.Equal(index, Device.GetRegionIntValue(region))
    End Sub

    <Fact>
    Public Sub TheErrorMapsKeepOnlyTheirOwnCodes()
        ' Each map returns the code unchanged when it is one of its own and 0 otherwise. The sets
        ' overlap only partly: -23 is kept by IdError but not ScannerError, and -1 is kept by
        ' every map except IdError.
        For Each code As Integer In {-1, -14, -20, -22, -200}
            Assert.Equal(code, CSSN.ScannerError(code))
        Next
        For Each code As Integer In {-15, -19, -23, 0, 1}
            Assert.Equal(0, CSSN.ScannerError(code))
        Next
        For Each code As Integer In {-2, -13, -23}
            ' IdError's result is compared through CInt, since it is not returned as an Integer.
            Assert.Equal(code, CInt(CSSN.IdError(code)))
        Next
        For Each code As Integer In {-1, -24, 0}
            Assert.Equal(0, CInt(CSSN.IdError(code)))
        Next
        For Each code As Integer In {-100, -108, -130, -132}
            Assert.Equal(code, CSSN.ImageError(code))
        Next
        For Each code As Integer In {-109, -129, -133}
            Assert.Equal(0, CSSN.ImageError(code))
        Next
        For Each code As Integer In {-1, -5, -11, -12}
            Assert.Equal(code, CSSN.ActivationError(code))
        Next
        For Each code As Integer In {-6, -10, -13}
            Assert.Equal(0, CSSN.ActivationError(code))
        Next
        For Each code As Integer In {-1, -8, -10}
            Assert.Equal(code, CSSN.BizError(code))
        Next
        For Each code As Integer In {-9, -11, 0}
            Assert.Equal(0, CSSN.BizError(code))
        Next
    End Sub

End Class
