Imports System.Drawing.Imaging

Public Class ImportExportTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder under the temp
    ''' path.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "brasavio-csv-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly oldDir As String = Environment.CurrentDirectory

    Public Sub New()
        UseNewCatalog()
        Directory.CreateDirectory(dir)
        ' The code takes the folder of its files from a path up to its last backslash; a plain
        ' file name puts them in the current folder.
        Environment.CurrentDirectory = dir
    End Sub

    ''' <summary>
    ''' Puts back the working folder that the constructor changed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = oldDir
    End Sub

    ''' <summary>
    ''' Always writes members.csv in the test folder, so a text box that holds only that name finds
    ''' it through the current folder; returns the full path.
    ''' </summary>
    Private Function ReadCsv(ParamArray lines As String()) As String
        Dim file As String = Path.Combine(dir, "members.csv")
        IO.File.WriteAllLines(file, lines)
        Common.ReadCSVFile(file)
        Return file
    End Function

    Private Shared Function List(ParamArray items As String()) As ListBox
        Dim lb As New ListBox
        lb.Items.AddRange(items)
        Return lb
    End Function

    <Fact>
    Public Sub ReadCSVFileSplitsRowsOutsideQuotes()
        ' Row 0 holds the header and rows 1 to num_rows hold the data. Columns count from 0, so
        ' num_cols is the last index: with three columns it is 2. The apostrophe in O'Neil becomes
        ' a space, and the quoted comma stays inside the value.
        ReadCsv("ID,LAST,FIRST", "A1,O'Neil,""Ann, Jr""", "", "A2,Kim,Bo")
        Assert.Equal(2L, Common.num_rows)
        Assert.Equal(2L, Common.num_cols)
        Assert.Equal("O Neil", Common.strfilearray(1, 1))
        Assert.Equal("Ann, Jr", Common.strfilearray(1, 2))
        ' A blank line between rows is closed up.
        Assert.Equal("Bo", Common.strfilearray(2, 2))
        Dim columns As New ListBox
        Common.PopulateCSVColumns(columns)
        Assert.Equal({"1 - ID", "2 - LAST", "3 - FIRST"}, columns.Items.Cast(Of String).ToArray())
        ' A missing file changes nothing.
        Common.ReadCSVFile(Path.Combine(dir, "none.csv"))
        Assert.Equal(2L, Common.num_rows)
        ' A row with another count of columns rejects the file.
        ReadCsv("ID,LAST,FIRST", "A1,Lee")
        ' Rejecting the file also resets both counts to zero.
        Assert.Equal(0L, Common.num_rows)
        Assert.Equal(0L, Common.num_cols)
    End Sub

    <Fact>
    Public Sub LoadDataBuildsTheInsertAndUpdateStatements()
        ' A real JPEG named p1.jpg sits beside the CSV, so the first row has a photo to load,
        ' while the second row's none.jpg is missing.
        Using photo As New Bitmap(10, 10)
            photo.Save(Path.Combine(dir, "p1.jpg"), ImageFormat.Jpeg)
        End Using
        Dim fields As ListBox = List("1 - AUX_ID", "2 - LNAME", "3 - FNAME", "4 - MEMBER_AUTH", "5 - PHOTO_1")
        Dim file As New TextBox With {.Text = "members.csv"}
        ' The lowercase a1 comes out as A1, and the empty AUTH cell comes out as Active.
        ReadCsv("ID,LAST,FIRST,AUTH,PHOTO", "a1,Lee,Ann,,p1.jpg", "A2,Kim,Bo,Restricted,none.jpg")
        Dim table As String = "[" & Catalog & "].[dbo].[TBL_MEMBERS]"
        ' A second import in the same run builds its statements from the start again.
        For run As Integer = 1 To 2
            ' Each map entry pairs a member field number with a CSV column number, both counted
            ' from 1.
            Assert.True(Common.LoadData("1-1,2-2,3-3,4-4,5-5", fields, file))
            Assert.Equal(2, Common.sqlinsarraycount)
            ' After the pipe, an insert carries the aux id and, when the photo file exists, the
            ' photo file name. The photo goes in as @photo1, and a missing file drops PHOTO_1 from
            ' the statement.
            Assert.Equal("Insert Into " & table & " (AUX_ID,LNAME,FNAME,MEMBER_AUTH,PHOTO_1) Values('A1','Lee','Ann','Active',@photo1)|A1|p1.jpg", Common.sqlinsarray(0))
            Assert.Equal("Insert Into " & table & " (AUX_ID,LNAME,FNAME,MEMBER_AUTH) Values('A2','Kim','Bo','Restricted')|A2", Common.sqlinsarray(1))
            ' The update leaves the names alone, sets that fixed list of text columns to empty
            ' text, and carries the photo file name after a pipe.
            Assert.Equal("Update " & table & " Set NOTES = '', EMAIL = '', CLASS = '', ZIP = '', STATE = '', CITY = '', ADDRESS1 = '', ADDRESS2 = '', HOME_PHONE = '', MEMBER_AUTH = 'Active', PHOTO_1 =(@photo1) Where AUX_ID ='A1'|p1.jpg", Common.sqluparray(0))
            Assert.Equal("Update " & table & " Set NOTES = '', EMAIL = '', CLASS = '', ZIP = '', STATE = '', CITY = '', ADDRESS1 = '', ADDRESS2 = '', HOME_PHONE = '', MEMBER_AUTH = 'Restricted' Where AUX_ID ='A2'", Common.sqluparray(1))
        Next
        ' An empty expiry is a year from today when no enroll date comes before it, and an empty
        ' birth date is NULL.
        ReadCsv("ID,LAST,EXP,DOB", "A4,Lee,,")
        Assert.True(Common.LoadData("1-1,2-2,3-3,4-4", List("1 - AUX_ID", "2 - LNAME", "3 - EXP_DATE", "4 - DOB"), file))
        Dim insert As String = Common.sqlinsarray(0).Split("|"c)(0)
        ' The default expiry is written through CStr, so it follows the current culture's short
        ' date format.
        Assert.Equal("Insert Into " & table & " (AUX_ID,LNAME,EXP_DATE,DOB) Values('A4','Lee','" & CStr(Date.Today.AddYears(1)) & "',NULL)", insert)
        ' Running the built insert shows that the database accepts the statement.
        Exec(insert)
        ' A row without a name, and an empty link map, load nothing.
        ReadCsv("ID,LAST,FIRST,AUTH,PHOTO", "A3,,Cy,,")
        ' The empty last name rejects the load and leaves no insert statements.
        Assert.False(Common.LoadData("1-1,2-2,3-3,4-4,5-5", fields, file))
        Assert.Equal(0, Common.sqlinsarraycount)
        Assert.False(Common.LoadData("", fields, file))
    End Sub

    <Fact>
    Public Sub LinkAddsOnePairOfFields()
        Dim map As New TextBox
        Dim fields As ListBox = List("1 - AUX_ID", "2 - LNAME", "3 - FNAME")
        Dim columns As ListBox = List("1 - ID", "2 - LAST", "3 - FIRST")
        ' Link returns a code: 3 when nothing is selected, 0 after it adds the pair, 2 for a pair
        ' already in the map, 1 when the field is already linked to another column, and 4 when
        ' there is no map box.
        Assert.Equal(3, Common.Link(map, fields, columns))
        fields.SelectedIndex = 0 : columns.SelectedIndex = 0
        Assert.Equal(0, Common.Link(map, fields, columns))
        Assert.Equal("1-1", map.Text)
        fields.SelectedIndex = 1 : columns.SelectedIndex = 2
        Assert.Equal(0, Common.Link(map, fields, columns))
        Assert.Equal("1-1,2-3", map.Text)
        Assert.Equal(2, Common.Link(map, fields, columns))
        columns.SelectedIndex = 1
        Assert.Equal(1, Common.Link(map, fields, columns))
        Assert.Equal("1-1,2-3", map.Text)
        Assert.Equal(4, Common.Link(Nothing, fields, columns))
        ' SubStringCount counts the map entries whose part at the given index (0 for left, 1 for
        ' right) equals the value: in 1-1,2-3,3-3, two right parts and one left part are 3.
        Assert.Equal(2, Common.SubStringCount("1-1,2-3,3-3", 3, 1))
        Assert.Equal(1, Common.SubStringCount("1-1,2-3,3-3", 3, 0))
    End Sub

    ''' <summary>
    ''' An empty message means the map passes. The Aux ID rule needs an entry that is exactly 1-1,
    ''' so 11-1 does not satisfy it. A part that is not a number yields the general error text
    ''' followed by Invalid link map.
    ''' </summary>
    <Theory>
    <InlineData("1-1,2-3", "")>
    <InlineData("1-1,2-2,3-3,1-3", "Number of link map entries cannot exceed 3.")>
    <InlineData("2-2", "It is required to map the Aux ID field to the first field(ID) of the CSV columns listbox.")>
    <InlineData("1-1,2-2-2", "Link map contains invalid entry.")>
    <InlineData("1-1,9-2", "The left hand part of the entries in the link map must be between 1 and 3.")>
    <InlineData("1-1,2-9", "The right hand part of the entries in the link map must be between 1 and 3.")>
    <InlineData("1-1,2-2,2-3", "The same field cannot be mapped multiple times in the link map.")>
    <InlineData("1-1,2-2,2-2", "Link map contains duplicate entry.")>
    <InlineData("1-2,11-1", "It is required to map the Aux ID field to the first field(ID) of the CSV columns listbox.")>
    <InlineData("1-1,x-2", "An error occured while validating the link map.Invalid link map.")>
    Public Sub ValidateLinksNamesWhatIsWrongWithTheMap(ByVal map As String, ByVal message As String)
        Dim fields As ListBox = List("1 - AUX_ID", "2 - LNAME", "3 - FNAME")
        Dim columns As ListBox = List("1 - ID", "2 - LAST", "3 - FIRST")
        Assert.Equal(message, Common.ValidateLinks(New TextBox With {.Text = map}, fields, columns))
    End Sub

    <Fact>
    Public Sub ValidateCharsTakesDigitsDashesAndCommas()
        ' Spaces around the text are allowed and an empty box passes, but any letter fails.
        Assert.True(Common.ValidateChars(New TextBox With {.Text = " 1-2,30 "}))
        Assert.True(Common.ValidateChars(New TextBox))
        Assert.False(Common.ValidateChars(New TextBox With {.Text = "1-a"}))
    End Sub

    <Fact>
    Public Sub TheFieldListsNameTheMemberColumns()
        Dim export As New ListBox
        Common.PopulateExportFields(export)
        Dim items As String() = export.Items.Cast(Of String).ToArray()
        ' The export list numbers fields with two digits and the import list with one; the import
        ' list leaves out the member id, fingerprint, custom, emergency and misc fields.
        Assert.Equal({"01 - AUX_ID", "02 - MEMBER_ID", "03 - LNAME"}, items.Take(3).ToArray())
        Assert.Contains("05 - MI", items)
        Assert.DoesNotContain(items, Function(s) s.EndsWith(" - MISC"))
        Assert.Contains(items, Function(s) s.EndsWith(" - FINGER_PRINT"))

        Dim import As New ListBox
        Common.PopulateMemberFields(import)
        items = import.Items.Cast(Of String).ToArray()
        Assert.Equal({"1 - AUX_ID", "2 - LNAME", "3 - FNAME"}, items.Take(3).ToArray())
        For Each left As String In {"MEMBER_ID", "FINGER_PRINT", "CUSTOM_1", "CUSTOM_2", "EMER_PHONE", "EMER_EXT", "MISC"}
            Assert.DoesNotContain(items, Function(s) s.EndsWith(" - " & left))
        Next
        Assert.Equal(items.Length, import.Items.Count)
    End Sub

    <Fact>
    Public Sub ExportDataWritesTheCsvAndThePhotos()
        Dim jpeg As New MemoryStream
        Using photo As New Bitmap(12, 8)
            photo.Save(jpeg, ImageFormat.Jpeg)
        End Using
        ' The photo bytes go in as parameter @p0; the second member has no photo and has a double
        ' quote in its aux id.
        Exec("INSERT INTO TBL_MEMBERS (AUX_ID,LNAME,PHOTO_1) VALUES ('a1','Lee',@p0)", jpeg.ToArray())
        Exec("INSERT INTO TBL_MEMBERS (AUX_ID,LNAME) VALUES ('B""2','Kim')")
        Dim fields As ListBox = List("01 - MEMBER_ID", "02 - AUX_ID", "03 - PHOTO_1")
        Assert.Equal(2, Common.ExportData(fields, New TextBox With {.Text = "out.csv"}))
        ' Every exported value is quoted, with inner quotes doubled, and the stored a1 comes out
        ' as A1. The photo column holds the name of the file written as member id plus .jpg in the
        ' current folder, or is empty when there is no photo.
        Assert.Equal({"""MEMBER_ID"",""AUX_ID"",""PHOTO_1""", """1"",""A1"",""1.jpg""", """2"",""B""""2"","""""},
                     File.ReadAllLines(Path.Combine(dir, "out.csv")))
        Using saved As Image = Image.FromFile(Path.Combine(dir, "1.jpg"))
            Assert.Equal(12, saved.Width)
        End Using
        ' An empty field list exports no rows.
        Assert.Equal(0, Common.ExportData(New ListBox, New TextBox With {.Text = "none.csv"}))
    End Sub

    <Fact>
    Public Sub ExportToCsvWritesAListView()
        Dim lv As New ListView
        lv.Columns.Add("Name")
        lv.Columns.Add("City")
        lv.Items.Add(New ListViewItem({"Ann", "Paris"}))
        lv.Items.Add(New ListViewItem({"Bo", "Rome"}))
        lv.Items.Add(New ListViewItem({"Lee, Cy", "Old ""Town"""}))
        Dim file As String = Path.Combine(dir, "list.csv")
        Assert.True(CsvExport.ExportToCsv(file, lv))
        ' A value is quoted only when it holds a comma or a quote, and the file ends with an empty
        ' line.
        Assert.Equal({"Name,City", "Ann,Paris", "Bo,Rome", """Lee, Cy"",""Old """"Town""""""", ""}, IO.File.ReadAllLines(file))
        ' A list view with no columns and no rows returns False.
        Assert.False(CsvExport.ExportToCsv(Path.Combine(dir, "empty.csv"), New ListView))
    End Sub

End Class
