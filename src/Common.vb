Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Configuration
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Partial Module Common
    ''' <summary>
    ''' Fixed-size tables of 5001 slots (indexes 0 to 5000); profileCount and wrkstnCount hold how
    ''' many of the leading slots are filled.
    ''' </summary>
    Public profilearray(5000) As Profile
    Public wrkstnarray(5000) As Workstation
    Public colRemovedTabs As New Collection
    Public paintflag As Integer = 1, onceflag As Integer = 0
    Public aflag As Boolean = False
    Public hidefromProfileflag As Boolean = False
    Public tickFlag As Integer = 0, keyFlag As Integer = 0, choiceFlag As Integer = 0
    Public ClassDef, StatusDef, Act1Def, Act2Def, ExpDef, List1Def, List2Def As String
    Public c1def As String = "", c2def As String = ""
    ''' <summary>
    ''' Fill counts for profilearray and wrkstnarray; entries at or beyond these counts are not part
    ''' of the current set.
    ''' </summary>
    Public profileCount As Integer = 0, wrkstnCount As Integer = 0
    ''' <summary>
    ''' Grid of CSV cells as [row, column], with row 0 the header line. num_rows and num_cols are
    ''' still 0 when this runs, so it starts as a single cell until ReadCSVFile re-dimensions it.
    ''' </summary>
    Public strfilearray(num_rows, num_cols) As String
    ''' <summary>
    ''' One generated INSERT entry per imported CSV row, built by LoadData. Only the first
    ''' sqlinsarraycount entries are valid; a failed load resets the count to 0 but leaves the old
    ''' strings in place.
    ''' </summary>
    Public sqlinsarray(num_rows) As String, sqlinsarraycount As Integer = 0
    ''' <summary>
    ''' Highest row and column indexes of strfilearray, as UBound values rather than counts: a
    ''' header plus two data rows gives num_rows = 2, and three columns give num_cols = 2.
    ''' </summary>
    Public num_rows As Long = 0, num_cols As Long = 0
    Public dall, dadmin, dreports, dimpexp As Boolean
    Public wname As String = ""
    Public tracktabFlag As Boolean = False
    Public smaexpdate As String = ""
    Public istrial As Boolean = False
    ''' <summary>
    ''' UPDATE counterpart of sqlinsarray, filled in step with it by LoadData, so both counts always
    ''' move together.
    ''' </summary>
    Public sqluparray(num_rows) As String, sqluparraycount As Integer = 0
    Public ACheckIn As Boolean = False
    Public ACheckOut As Boolean = False

    ''' <summary>
    ''' True only when sLoc names an existing file; a directory path or any exception gives False.
    ''' </summary>
    Public Function ValidateLocation(sLoc As String) As Boolean
        Try
            If File.Exists(sLoc) Then
                Return True
            End If
            Return False
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tests whether sLoc has the Directory attribute. The masked attribute value is nonzero for a
    ''' folder and 0 otherwise, and that number becomes the Boolean result.
    ''' </summary>
    Public Function ValidateLocation2(sLoc As String) As Boolean
        ' If GetAttr raises an error, the Return is skipped and the function ends with its default
        ' value, False.
        On Error Resume Next
        Return GetAttr(sLoc) And FileAttribute.Directory
    End Function

    ''' <summary>
    ''' XORs each character of text with the character of key at the same position, with the key
    ''' repeating as needed. Running the result through again with the same key gives back the
    ''' original text, so one routine serves both directions.
    ''' </summary>
    Public Function Transform(ByVal text As String, ByVal key As String) As String
        Dim res As String = ""

        For i As Integer = 1 To Len(text)
            ' Builds a 1-based key index that cycles. With a 3-character key, i = 1, 2, 3, 4 gives
            ' move = 1, 2, 0→3, 1.
            Dim move As Integer = i Mod Len(key)
            If move = 0 Then
                move = Len(key)
            End If
            ' Character codes are XORed, so output characters may be control or non-printing
            ' characters.
            res += Chr(Asc(Mid(key, move, 1)) Xor Asc(Mid(text, i, 1)))
        Next i

        Return res
    End Function

    ''' <summary>
    ''' Loads settings from opscfg.txt in the shared documents folder, one "Name=value" pair per
    ''' line. Each value goes through Transform before it is stored, which undoes the Transform that
    ''' SetConfigurationSettings applies when writing.
    ''' </summary>
    Public Sub GetConfigurationSettings()
        If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\opscfg.txt") Then
            Dim sr As StreamReader = File.OpenText(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\opscfg.txt")
            ' Splits on Environment.NewLine to match the WriteLine output of
            ' SetConfigurationSettings. Blank lines, including the empty piece after the final
            ' newline, are skipped below.
            Dim lines() As String = sr.ReadToEnd().Split({Environment.NewLine}, StringSplitOptions.None)
            sr.Close()
            For i As Integer = 0 To UBound(lines)
                If lines(i).Trim.Length > 0 Then
                    Dim vals() As String = lines(i).Trim.Split({"="}, StringSplitOptions.None)
                    ' Only lines that split into exactly two parts are used. A value containing
                    ' "=" produces more parts, so that line is ignored.
                    If vals.Count = 2 Then

                        Try
                            ' A name that is not a defined setting throws, and the empty Catch
                            ' skips that line without stopping the rest.
                            My.Settings(vals(0).Trim) = Transform(vals(1).Trim, "123")
                        Catch
                        End Try
                    End If
                End If
            Next
            ' Persists everything applied above in a single save, after all lines are read.
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Rewrites opscfg.txt from the current settings, one "Name=Transform(value)" line per setting,
    ''' in the format GetConfigurationSettings reads.
    ''' </summary>
    Public Sub SetConfigurationSettings()
        If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\opscfg.txt") Then
            File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\opscfg.txt")
        End If
        Dim sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\opscfg.txt", False)
        ' Settings whose value is blank after trimming are not written, so reading the file back
        ' leaves those settings untouched.
        For Each prop As SettingsPropertyValue In My.Settings.PropertyValues
            If prop.PropertyValue.ToString.Trim.Length > 0 Then
                sw.WriteLine(prop.Name & "=" & Transform(prop.PropertyValue.ToString, "123"))
            End If
        Next
        sw.Close()
    End Sub

    ''' <summary>
    ''' Calls the remote Ping endpoint. Returns True only when the JSON "result" field reads "true".
    ''' Network, HTTP or JSON errors all give False.
    ''' </summary>
    Public Function CheckConnection() As Boolean
        Try
            Using client = New Net.WebClient()
                Dim json = client.DownloadString("http://licensing.example/api/PT/Ping")
                Dim apiObj = JsonConvert.DeserializeObject(json)
                ' Prefixing "" and vbCrLf forces the JSON token into a string, so a missing field
                ' becomes an empty string. Trim then removes the added line break before the
                ' comparison.
                If ("" + vbCrLf + apiObj("result")).Trim = "true" Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks the licensing service for the expiry of activation key `key` on this device, identified
    ''' by getMacAddress. Any failure returns an empty string.
    ''' </summary>
    Public Function GetExpDate(key As String) As String
        Try
            Dim devid As String = getMacAddress()
            Dim actkey As String = key
            Using client = New Net.WebClient()
                Dim json = client.DownloadString("http://licensing.example/api/PT/ExpDate?actkey=" + actkey + "&devid=" + devid)
                Dim apiObj = JsonConvert.DeserializeObject(json)
                ' The result is not trimmed, so a successful reply begins with a carriage return
                ' and line feed, and callers must trim it.
                Return "" + vbCrLf + apiObj("result")
            End Using
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Checks that the given file opens with the ACE OLEDB provider (an Access-format database).
    ''' True only when the connection reaches the Open state; any exception gives False.
    ''' </summary>
    Public Function TestDBAB(filestr As String) As Boolean
        Try
            Dim oleDbconn As New OleDbConnection
            ' The path is wrapped in double quotes inside the connection string, so paths
            ' containing spaces or semicolons are kept as one value.
            oleDbconn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Data Source=""" & filestr & """;" & "Persist Security Info=False;"
            oleDbconn.Open()
            If oleDbconn.State() = ConnectionState.Open Then
                oleDbconn.Close()
                Return True
            End If
            Return False
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Checks a SQL Server connection: s1 is the server, s2 the database, and b chooses Windows
    ''' integrated security (True) or SQL login with s3 as user and s4 as password.
    ''' </summary>
    Public Function TestDBSB(s1 As String, b As Boolean, s2 As String, s3 As String, s4 As String) As Boolean
        Try
            Dim connstr As String = ""
            If b = True Then
                connstr = "Data Source=" & s1 & ";Initial Catalog=" & s2 & ";Integrated Security=SSPI"
            Else
                connstr = "Data Source=" & s1 & ";Initial Catalog=" & s2 & ";User ID=" & s3 & ";Password=" & s4
            End If
            Dim Sqlconn As New SqlConnection(connstr)
            Sqlconn.Open()
            If Sqlconn.State() = ConnectionState.Open Then
                Sqlconn.Close()
                Return True
            End If
            Return False
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Accepts only digits, hyphens and commas, the characters of a link map such as "1-1,2-4".
    ''' Surrounding spaces are trimmed first, and empty text counts as valid.
    ''' </summary>
    Public Function ValidateChars(obj1 As TextBox) As Boolean
        Try
            Dim checkstr As String = obj1.Text.Trim
            If checkstr.Length > 0 Then
                For i As Integer = 0 To checkstr.Length - 1
                    Select Case checkstr(i)
                        Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "-"c, ","c
                            Continue For
                        Case Else
                            Return False
                    End Select
                Next
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads a CSV file into strfilearray and sets num_rows and num_cols. On a ragged row or any
    ''' exception both are reset to 0, which LoadData and PopulateCSVColumns treat as "no data".
    ''' </summary>
    Public Sub ReadCSVFile(strfilename As String)
        Try
            If File.Exists(strfilename) Then
                Dim sr As StreamReader = File.OpenText(strfilename)
                Dim vals() As String
                Dim r() As String
                Dim ii As Long, j As Integer
                ' Splits only on commas followed by an even number of quotes, so commas inside
                ' quotes stay. For example, a,"b,c",d gives three fields.
                Dim regexObj As New Regex(",(?=(?:[^\""]*\""[^\""]*\"")*(?![^\""]*\""))") ' to ignore ',' inside double quotes
                vals = sr.ReadToEnd().Split({Environment.NewLine}, StringSplitOptions.None)
                ' Starts as the highest line index, including blank lines such as the empty piece
                ' after a trailing newline. Each blank line found below lowers it by one.
                num_rows = UBound(vals)
                r = regexObj.Split(vals(0))
                ' The header line sets the required column count, and every non-blank line must
                ' split into the same number of fields.
                num_cols = UBound(r)
                ReDim strfilearray(num_rows, num_cols)
                For i As Integer = 0 To num_rows
                    If vals(i).Trim.Length > 0 Then
                        ' Single quotes become spaces before splitting, so no cell value contains
                        ' a single quote.
                        r = regexObj.Split(vals(i).Replace("'", " "))
                        ii = UBound(r)
                        ' One row with a different field count rejects the whole file, not just
                        ' that row.
                        If ii <> num_cols Then
                            num_cols = 0
                            num_rows = 0
                            sr.Close()
                            Exit Sub
                        End If
                        For j = 0 To ii
                            ' Only fields both starting and ending with a quote are unwrapped, and
                            ' only the outer pair is removed.
                            If Left(r(j).Trim, 1) = """" And Right(r(j).Trim, 1) = """" Then
                                r(j) = Trim(Mid(r(j).Trim, 2, Len(r(j).Trim) - 2))
                            End If
                            ' Each blank line above moves the row up one, so no empty row stays.
                            strfilearray(i - (UBound(vals) - num_rows), j) = r(j).Trim
                        Next
                    Else
                        num_rows -= 1
                    End If
                Next
                sr.Close()
            End If
        Catch
            ' Zeroing both values marks the load as failed. strfilearray may still hold partial
            ' content.
            num_cols = 0
            num_rows = 0
        End Try
    End Sub
    ''' <summary>
    ''' Builds one INSERT and one UPDATE string for each CSV data row, driven by the link map lkstr.
    ''' In lkstr, "a-b" pairs database field a (1-based in obj2) with CSV column b; obj3 holds the
    ''' CSV path. Returns False and zeroes both counts on any missing required value or error.
    ''' </summary>
    Public Function LoadData(lkstr As String, obj2 As ListBox, obj3 As TextBox) As Boolean
        Try
            LoadData = True
            Dim linkarray() As String, selarray() As String
            Dim c1 As Integer, c2 As Integer
            ' strfilearray is globally declared in Common module
            If lkstr.Trim.Length = 0 Then
                sqlinsarraycount = 0
                Return False
            End If

            ' A header and at least one data row are required.
            If num_rows > 0 Then
                Dim fpath As String = obj3.Text.Trim
                ' Keeps the CSV folder including its trailing backslash, so photo file names in
                ' cells are looked up next to the CSV file. A path with no backslash gives an
                ' empty folder.
                fpath = fpath.Substring(0, fpath.LastIndexOf("\") + 1)
                sqlinsarraycount = 0
                sqluparraycount = 0
                ReDim sqlinsarray(num_rows)
                ReDim sqluparray(num_rows)
                ' Output index sqlinsarraycount runs from 0 while ie runs from 1, so
                ' sqlinsarray(k) belongs to CSV row k + 1.
                For ie As Integer = 1 To num_rows
                    ' loop for num_rows excluding column names row
                    Dim uQry1 As String = "", iQry1 As String = "", iQry2 As String = "", mauth As String = "", hp As String = "", add1 As String = "", add2 As String = "", city As String = "", pstate As String = "", uzip As String = "", uclass As String = "", email As String = "", notes As String = ""

                    Dim enrollDate As String = "", p1 As String = "", p2 As String = "", eDate As String = "", aid As String = ""
                    linkarray = lkstr.Split(",")
                    For lia = 0 To UBound(linkarray)
                        selarray = linkarray(lia).Split("-")
                        c1 = Convert.ToInt32(selarray(0).Trim)
                        c2 = Convert.ToInt32(selarray(1).Trim)
                        ' The field name is the text after the first hyphen of the list item, so
                        ' "3 - AUX_ID" gives "AUX_ID".
                        Dim hdstr As String = obj2.Items(c1 - 1).ToString.Split("-")(1).Trim
                        Dim colstr As String = strfilearray(ie, c2 - 1).Trim
                        ' Matching is by substring, so every mapped field whose name contains
                        ' "name" must be non-empty in every row, or the whole load fails.
                        If hdstr.ToLower.Contains("name") = True Then
                            If colstr.Trim.Length = 0 Then
                                sqlinsarraycount = 0
                                Return False
                            End If
                        End If
                        ' AUX_ID is required in every row. It is upper-cased, and it keys the
                        ' UPDATE and is appended to the INSERT entry.
                        If hdstr.ToLower.Contains("aux_id") = True Then
                            If colstr.Trim.Length = 0 Then
                                sqlinsarraycount = 0
                                Return False
                            Else
                                aid = colstr.Trim.ToUpper
                            End If
                        End If

                        ' Photo columns never go into the value lists here. A photo is kept only
                        ' when the named file exists beside the CSV; otherwise it is left out
                        ' silently.
                        If hdstr.ToLower.Contains("photo_1") = True Then
                            If colstr.Trim.Length > 0 Then
                                If File.Exists(fpath + colstr.Trim) Then
                                    p1 = colstr.Trim
                                Else
                                    'if file doesn't exist , don't do anything.
                                End If
                            End If
                        ElseIf hdstr.ToLower.Contains("photo_2") = True Then
                            If colstr.Trim.Length > 0 Then
                                If File.Exists(fpath + colstr.Trim) Then
                                    p2 = colstr.Trim
                                Else
                                    'if file doesn't exist , don't do anything.
                                End If
                            End If
                        Else
                            ' Status values other than active, inactive or restricted (any case),
                            ' including an empty cell, become "Active". A valid value keeps its
                            ' original case.
                            If hdstr.ToLower.Contains("member_auth") = True Then
                                If colstr.Trim.Length = 0 Then
                                    colstr = "Active"
                                Else
                                    If colstr.ToLower <> "active" And colstr.ToLower <> "inactive" And colstr.ToLower <> "restricted" Then
                                        colstr = "Active"
                                    End If
                                End If
                                mauth = colstr.Trim
                            End If
                            ' Enroll date adds its own column and value and skips the general
                            ' branch below, so it is never added twice. An unparseable date throws
                            ' and fails the whole load.
                            If hdstr.ToLower.Contains("enroll_date") = True Then
                                If colstr.Trim.Length = 0 Then
                                    enrollDate = Date.Now.ToString("MM/dd/yyyy")
                                Else
                                    enrollDate = colstr
                                End If
                                Dim eD As String = DateAdd(DateInterval.Year, 1, CDate(enrollDate)).ToString("MM/dd/yyyy")
                                iQry1 += hdstr + ","
                                ' A decoded dtkey of "A" selects Access syntax, with #...# date
                                ' literals. Any other value uses quoted literals for SQL Server.
                                If Transform(My.Settings.dtkey, "123") = "A" Then
                                    iQry2 += "#" + Convert.ToDateTime(enrollDate) + "#,"
                                Else
                                    iQry2 += "'" + Convert.ToDateTime(enrollDate) + "',"
                                End If
                            Else

                                ' Because enrollDate is only set once its column is reached, the
                                ' derived expiry depends on enroll_date appearing earlier in the
                                ' link map than exp_date.
                                If hdstr.ToLower.Contains("exp_date") = True Then
                                    If colstr.Trim.Length = 0 Then
                                        ' A year after the enroll date, or after today when that is not read yet.
                                        eDate = DateAdd(DateInterval.Year, 1, If(enrollDate.Length = 0, Date.Now, CDate(enrollDate))).ToString("MM/dd/yyyy")
                                        colstr = eDate
                                    Else
                                        eDate = colstr
                                    End If
                                End If
                                ' The fields from here to notes feed only the UPDATE text. A
                                ' mapped but empty cell becomes a single space, while an unmapped
                                ' field stays "" and is written as an empty string.
                                If hdstr.ToLower.Contains("home_phone") = True Then
                                    If colstr.Trim.Length > 0 Then
                                        hp = colstr.Trim
                                    Else
                                        hp = " "
                                    End If

                                End If
                                If hdstr.ToLower.Contains("address1") = True Then
                                    If colstr.Trim.Length > 0 Then
                                        add1 = colstr.Trim
                                    Else
                                        add1 = " "
                                    End If

                                End If
                                If hdstr.ToLower.Contains("address2") = True Then
                                    If colstr.Trim.Length > 0 Then
                                        add2 = colstr.Trim
                                    Else
                                        add2 = " "
                                    End If
                                End If
                                If hdstr.ToLower.Contains("city") = True Then
                                    If colstr.Trim.Length > 0 Then
                                        city = colstr.Trim
                                    Else
                                        city = " "
                                    End If
                                End If
                                If hdstr.ToLower.Contains("state") = True Then
                                    If colstr.Trim.Length > 0 Then
                                        pstate = colstr.Trim
                                    Else
                                        pstate = " "
                                    End If
                                End If
                                If hdstr.ToLower.Contains("zip") = True Then
                                    If colstr.Trim.Length > 0 Then
                                        uzip = colstr.Trim
                                    Else
                                        uzip = " "
                                    End If
                                End If
                                If hdstr.ToLower.Contains("class") = True Then
                                    If colstr.Trim.Length > 0 Then
                                        uclass = colstr.Trim
                                    Else
                                        uclass = " "
                                    End If
                                End If
                                If hdstr.ToLower.Contains("email") = True Then
                                    If colstr.Trim.Length > 0 Then
                                        email = colstr.Trim
                                    Else
                                        email = " "
                                    End If
                                End If
                                If hdstr.ToLower.Contains("notes") = True Then
                                    If colstr.Trim.Length > 0 Then
                                        notes = colstr.Trim
                                    Else
                                        notes = " "
                                    End If
                                End If
                                ' Every field not handled above adds its name here, with the value
                                ' chosen by the branch below.
                                iQry1 += hdstr + ","
                                ' Names containing "_date" or "dob" are treated as dates. An empty
                                ' cell becomes NULL, and a non-empty one is parsed and re-emitted
                                ' in the database's literal style.
                                If hdstr.ToLower.Contains("_date") Or hdstr.ToLower.Contains("dob") Then
                                    If colstr.Trim.Length > 0 Then
                                        If Transform(My.Settings.dtkey, "123") = "A" Then
                                            iQry2 += "#" + Convert.ToDateTime(colstr) + "#,"
                                        Else
                                            iQry2 += "'" + Convert.ToDateTime(colstr) + "',"
                                        End If
                                    Else
                                        iQry2 += "NULL,"
                                    End If
                                ElseIf hdstr.ToLower.Contains("aux_id") Then
                                    iQry2 += "'" + colstr.Trim.ToUpper + "',"
                                Else
                                    iQry2 += "'" + colstr + "',"
                                End If
                            End If

                        End If

                    Next
                    ' An empty column list means the link map produced nothing usable for this
                    ' row, and the whole load fails.
                    If iQry1.Trim.Length > 0 And iQry2.Trim.Length > 0 Then
                        'Removing last commas from iQry1 and iQry2 if any exist
                        iQry1 = iQry1.Substring(0, Len(iQry1) - 1)
                        iQry2 = iQry2.Substring(0, Len(iQry2) - 1)
                        ' Photos become parameters @photo1 and @photo2 instead of literals. Only
                        ' photo 1 gets a value in the UPDATE.
                        If p1.Trim.Length > 0 Then uQry1 = "@photo1" : iQry1 += ",PHOTO_1" : iQry2 += ",@photo1"
                        If p2.Trim.Length > 0 Then iQry1 += ",PHOTO_2" : iQry2 += ",@photo2"
                        If Transform(My.Settings.dtkey, "123") = "A" Then
                            ' Entry format is "SQL|AUX_ID", followed by "|photo1" and "|photo2"
                            ' when present, so a consumer splits on "|" to get the statement, the
                            ' key and the photo file names.
                            sqlinsarray(sqlinsarraycount) = "Insert Into TBL_MEMBERS (" + iQry1 + ") Values(" + iQry2 + ")|" + aid
                            If p1.Trim.Length > 0 Then
                                ' Access form without a schema prefix. Every address and contact
                                ' column is overwritten, and PHOTO_1 only when a photo file was
                                ' found.
                                sqluparray(sqluparraycount) = "Update TBL_MEMBERS Set NOTES = '" + notes + "', EMAIL = '" + email + "', CLASS = '" + uclass + "', ZIP = '" + uzip + "', STATE = '" + pstate + "', CITY = '" + city + "', ADDRESS1 = '" + add1 + "', ADDRESS2 = '" + add2 + "', HOME_PHONE = '" + hp + "', MEMBER_AUTH = '" + mauth + "', PHOTO_1 =(" + uQry1 + ") Where AUX_ID ='" + aid + "'"
                            Else
                                sqluparray(sqluparraycount) = "Update TBL_MEMBERS Set NOTES = '" + notes + "', EMAIL = '" + email + "', CLASS = '" + uclass + "', ZIP = '" + uzip + "', STATE = '" + pstate + "', CITY = '" + city + "', ADDRESS1 = '" + add1 + "', ADDRESS2 = '" + add2 + "', HOME_PHONE = '" + hp + "', MEMBER_AUTH = '" + mauth + "' Where AUX_ID ='" + aid + "'"
                            End If
                        Else
                            ' SQL Server form, qualified with the database name decoded from dsvr
                            ' and the dbo schema.
                            sqlinsarray(sqlinsarraycount) = "Insert Into [" + Transform(My.Settings.dsvr, "123") + "].[dbo].[TBL_MEMBERS] (" + iQry1 + ") Values(" + iQry2 + ")|" + aid
                            'Update Query
                            If p1.Trim.Length > 0 Then
                                sqluparray(sqluparraycount) = "Update [" + Transform(My.Settings.dsvr, "123") + "].[dbo].[TBL_MEMBERS] Set NOTES = '" + notes + "', EMAIL = '" + email + "', CLASS = '" + uclass + "', ZIP = '" + uzip + "', STATE = '" + pstate + "', CITY = '" + city + "', ADDRESS1 = '" + add1 + "', ADDRESS2 = '" + add2 + "', HOME_PHONE = '" + hp + "', MEMBER_AUTH = '" + mauth + "', PHOTO_1 =(" + uQry1 + ") Where AUX_ID ='" + aid + "'"
                            Else
                                sqluparray(sqluparraycount) = "Update [" + Transform(My.Settings.dsvr, "123") + "].[dbo].[TBL_MEMBERS] Set NOTES = '" + notes + "', EMAIL = '" + email + "', CLASS = '" + uclass + "', ZIP = '" + uzip + "', STATE = '" + pstate + "', CITY = '" + city + "', ADDRESS1 = '" + add1 + "', ADDRESS2 = '" + add2 + "', HOME_PHONE = '" + hp + "', MEMBER_AUTH = '" + mauth + "' Where AUX_ID ='" + aid + "'"
                            End If

                        End If
                        ' UPDATE entries carry no AUX_ID suffix, only "|photo1" when present, so
                        ' they split differently from INSERT entries.
                        If p1.Trim.Length > 0 Then
                            sqlinsarray(sqlinsarraycount) = sqlinsarray(sqlinsarraycount) + "|" + p1
                            sqluparray(sqluparraycount) = sqluparray(sqluparraycount) + "|" + p1
                        End If
                        If p2.Trim.Length > 0 Then
                            sqlinsarray(sqlinsarraycount) = sqlinsarray(sqlinsarraycount) + "|" + p2
                        End If
                        ' Both counts move together, so each INSERT and its UPDATE share an index.
                        sqlinsarraycount += 1
                        sqluparraycount += 1
                    Else
                        sqlinsarraycount = 0
                        sqluparraycount = 0
                        Return False
                    End If

                Next
            Else
                sqlinsarraycount = 0
                sqluparraycount = 0
                Return False
            End If
        Catch
            ' Any exception, such as a malformed link map or a bad date, discards the whole batch
            ' by zeroing the counts.
            sqlinsarraycount = 0
            sqluparraycount = 0
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds "n - header" items for each CSV column, numbered from 1 to match the right side of link
    ''' map entries. Errors are swallowed, leaving whatever items were already added.
    ''' </summary>
    Public Sub PopulateCSVColumns(obj1 As ListBox)
        Try
            Dim i As Integer = 0
            For i = 0 To num_cols
                obj1.Items.Add((i + 1).ToString + " - " + strfilearray(0, i))
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Counts link map entries whose left number (flag 0) or right number (flag 1) equals ii. In
    ''' "1-1,2-3,4-3", ii = 3 with flag 1 gives 2. Any other flag gives 0, and an entry that is not
    ''' two integers throws.
    ''' </summary>
    Public Function SubStringCount(ByVal StringToCheck As String, ByVal ii As Integer, flag As Integer) As Integer
        Dim val As Integer = 0
        Dim i As Integer
        Dim vals() As String
        vals = StringToCheck.Split(",")
        For i = 0 To UBound(vals)
            Dim pts() As String = vals(i).Split("-")
            Dim leftpt = Convert.ToInt32(pts(0).Trim)
            Dim rightpt = Convert.ToInt32(pts(1).Trim)
            If flag = 0 Then
                If ii = leftpt Then val += 1
            ElseIf flag = 1 Then
                If ii = rightpt Then val += 1
            End If
        Next
        Return val
    End Function


    ''' <summary>
    ''' Checks the link map in obj1 against field list obj2 (left side) and CSV column list obj3
    ''' (right side). Returns "" when valid, otherwise the first problem found as a message.
    ''' </summary>
    Public Function ValidateLinks(obj1 As TextBox, obj2 As ListBox, obj3 As ListBox) As String
        Try
            Dim csvcolsstr As String = ""
            Dim i As Integer = 0
            ValidateLinks = ""

            csvcolsstr = obj1.Text.Trim
            Dim selarray() As String = csvcolsstr.Split(",")
            ' This count includes empty entries, such as one from a trailing comma.
            If selarray.Count > obj2.Items.Count Then
                Return "Number of link map entries cannot exceed " & obj2.Items.Count & "."
            End If


            ' Spaces are removed and the text is wrapped in commas, so "1-1" must appear as a
            ' whole entry; "11-1" or "1-10" do not satisfy it.
            If ("," & csvcolsstr.Replace(" ", "") & ",").IndexOf(",1-1,") = -1 Then
                Return "It is required to map the Aux ID field to the first field(ID) of the CSV columns listbox."
            End If

            For i = 0 To UBound(selarray)
                ' Blank entries are skipped here, but SubStringCount below still parses the whole
                ' string, so a blank entry makes it throw and ends in the generic Catch message.
                If selarray(i).Trim.Length > 0 Then
                    Dim l As String() = selarray(i).Split("-")
                    If l.Count <> 2 Then
                        Return "Link map contains invalid entry."
                    End If
                    Dim leftpt = Convert.ToInt32(l(0).Trim), rightpt = Convert.ToInt32(l(1).Trim)
                    If leftpt < 1 Or leftpt > obj2.Items.Count Then
                        Return "The left hand part of the entries in the link map must be between 1 and " + obj2.Items.Count.ToString & "."
                    End If
                    If rightpt < 1 Or rightpt > obj3.Items.Count Then
                        Return "The right hand part of the entries in the link map must be between 1 and " + obj3.Items.Count.ToString + "."
                    End If
                    ' The entry text itself is the pattern, so "2-3" also matches inside "12-3" or
                    ' "2-33". A count above 1 only changes which message is returned.
                    Dim regexObj As New Regex(selarray(i), RegexOptions.IgnoreCase)
                    ' Both branches apply the same rule: the left number and the right number must
                    ' each appear exactly once in the whole map.
                    If regexObj.Matches(csvcolsstr).Count = 1 Then
                        'Single link - no dups
                        If SubStringCount(csvcolsstr, leftpt, 0) = 1 And SubStringCount(csvcolsstr, rightpt, 1) = 1 Then
                            ValidateLinks = ""
                        Else
                            Return "The same field cannot be mapped multiple times in the link map."
                        End If
                    Else
                        If SubStringCount(csvcolsstr, leftpt, 0) = 1 And SubStringCount(csvcolsstr, rightpt, 1) = 1 Then
                            'OK. Not a dup
                            ValidateLinks = ""
                        Else
                            Return "Link map contains duplicate entry."
                        End If
                    End If
                    ' Field 1 may only pair with CSV column 1, which the ",1-1," check above also
                    ' requires.
                    If leftpt = 1 Then
                        If rightpt = 1 Then
                            ValidateLinks = ""
                        Else
                            Return "The Aux ID field should be mapped to the first field(ID) of the CSV columns listbox."
                        End If
                    End If
                End If

            Next
        Catch
            Return "An error occured while validating the link map.Invalid link map."
        End Try
    End Function
    ''' <summary>
    ''' Appends "field-column" from the two list selections (1-based) to the map in obj1. Returns 0
    ''' when added, 1 when either side is already mapped, 2 when the exact pair exists, 3 when
    ''' either list has no selection, and 4 on error.
    ''' </summary>
    Public Function Link(obj1 As TextBox, obj2 As ListBox, obj3 As ListBox) As Integer
        Try
            Dim csvcolsstr As String = ""
            Link = 0
            csvcolsstr = obj1.Text.Trim
            If obj2.SelectedIndex > -1 And obj3.SelectedIndex > -1 Then
                Dim lstr As String = (obj2.SelectedIndex + 1).ToString + "-" + (obj3.SelectedIndex + 1).ToString
                If csvcolsstr.Length > 0 Then
                    ' The exact-pair test comes first, so re-adding an existing pair returns 2
                    ' rather than 1.
                    If ("," & csvcolsstr & ",").IndexOf("," & lstr & ",") = -1 Then
                        If SubStringCount(csvcolsstr, obj2.SelectedIndex + 1, 0) = 0 And SubStringCount(csvcolsstr, obj3.SelectedIndex + 1, 1) = 0 Then
                            csvcolsstr += "," + lstr
                            obj1.Text = csvcolsstr
                        Else
                            Return 1
                        End If
                    Else
                        Return 2
                    End If
                Else
                    ' An empty map simply becomes the single new entry; no duplicate checks are
                    ' needed.
                    obj1.Text = lstr
                End If
            Else
                Return 3
            End If


        Catch
            Return 4
        End Try
    End Function


End Module
