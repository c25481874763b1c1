' Reads per-workstation option flags from an options table and from TBL_CHECK_IN, in either a
' Microsoft Access file through the ACE OLE DB provider or a SQL Server database. The results are
' either pushed onto check boxes of a Main form or returned. Every routine repeats the same chain:
' transform My.Settings.dtkey with "123", take the Access branch on "A" or the SQL branch on "S",
' build a connection from further transformed settings, open it, and query by the module-level
' wname, or by "Admin" when wname is blank. Rows are read in a loop where each matching row
' overwrites the result, so the last matching row decides. Each routine catches its own errors and
' then gives its default (0 or False); the form loader instead leaves the check boxes as far as
' they got. AutoCheckin also copies its answer into ACheckIn.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Module Common

#Region "ACCESS QUERIES"
    ''' <summary>
    ''' Fills ten check boxes on obj from the row of table tbl whose WNAME belongs to this
    ''' workstation. Nothing is returned and nothing is cleared first. With no settings or no
    ''' matching row, each box keeps the state it had; a throw part-way leaves the earlier boxes
    ''' updated and the later ones not. tbl is pasted into the SQL text as a table name rather than
    ''' passed as a parameter, so callers must give the exact table name.
    ''' </summary>
    Public Sub RetrieveTrackDisplayOptions(tbl As String, obj As Main)
        Try
            ' An empty or missing dtkey means no database is configured, so the routine does
            ' nothing.
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim tdatabase As String = Transform(My.Settings.dtkey, "123")
                ' The transformed dtkey picks the back end: "A" after trimming means an Access
                ' file and "S" a SQL Server database; any other value falls through with no query.
                If tdatabase.Trim() = "A" Then
                    'MS ACCESS
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        'DATA FILE PATH
                        tdatabase = Transform(My.Settings.dpkey, "123")
                    Else
                        ' tdatabase still holds "A" at this point, so it is emptied here; the
                        ' length check below then skips the connection instead of treating "A" as
                        ' the file path.
                        tdatabase = ""
                    End If

                    If tdatabase.Trim.Length > 0 Then
                        ' The connection is created without a string and given one on the next
                        ' line; Using closes it on every exit from this block.
                        Using conn As New OleDbConnection
                        ' The file path is wrapped in double quotes inside the connection string,
                        ' so a path with spaces or semicolons stays one Data Source value.
                        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" + tdatabase + """;Persist Security Info=False;"
                        conn.Open()
                        If conn.State = ConnectionState.Open Then
                            ' A blank wname falls back to the literal name "Admin", so a machine
                            ' with no name set reads the Admin row.
                            Dim wuname As String = "Admin"
                            If wname.Trim.Length > 0 Then
                                wuname = wname
                            End If

                            ' ALIKE is the Access form of LIKE that takes ANSI wildcards, so the %
                            ' added to the parameter below matches any tail. The query returns
                            ' every WNAME that starts with the workstation name, and the loop
                            ' narrows that down.
                            Dim selqry As String = "SELECT * FROM " + tbl + " WHERE WNAME ALIKE ?"
                            Dim cmd As New OleDbCommand(selqry, conn)
                            ' OLE DB binds ? placeholders by position, so "@wname" is only a label
                            ' here.
                            cmd.Parameters.AddWithValue("@wname", wuname + "%")
                            Dim data As OleDbDataReader = cmd.ExecuteReader()
                            If data.HasRows Then
                                While data.Read()
                                    ' WNAME may carry a suffix after the separator "ZBYCK".
                                    ' Splitting puts the workstation name in element 0 and, when
                                    ' present, a flag in element 1. For WNAME "DESK1ZBYCK1" the
                                    ' parts are "DESK1" and "1".
                                    Dim read_wname As String() = Convert.ToString(data("WNAME")).Split(New String() {"ZBYCK"}, StringSplitOptions.None)
                                    ' The LIKE prefix match is loose, so this exact comparison
                                    ' drops rows for longer names. With wuname "DESK1", a row
                                    ' "DESK10ZBYCK1" is fetched, but its first part "DESK10" does
                                    ' not match and the row is skipped.
                                    If read_wname(0).Trim = wuname.Trim Then
                                        ' CheckBox28 comes from the WNAME suffix, not from a
                                        ' column. It is checked only when there are exactly two
                                        ' parts and the second converts to the integer 1. A name
                                        ' with no separator, or with more than one, unchecks it. A
                                        ' non-numeric suffix throws in Convert.ToInt32 and ends
                                        ' the routine through the Catch before the other boxes are
                                        ' set.
                                        If read_wname.Count = 2 Then
                                            If Convert.ToInt32(read_wname(1)) = 1 Then
                                                obj.CheckBox28.Checked = True
                                            Else
                                                obj.CheckBox28.Checked = False
                                            End If
                                        Else
                                            obj.CheckBox28.Checked = False
                                        End If
                                        ' Each remaining box maps one flag column.
                                        ' Convert.ToBoolean throws on DBNull, so a NULL stops the
                                        ' routine at that column and leaves the boxes after it
                                        ' unchanged. When several rows match, each is applied in
                                        ' turn, so the last one read wins.
                                        obj.CheckBox19.Checked = Convert.ToBoolean(data("CONTACT"))
                                        obj.CheckBox22.Checked = Convert.ToBoolean(data("VEHICLE"))
                                        obj.CheckBox23.Checked = Convert.ToBoolean(data("MISC"))
                                        obj.CheckBox24.Checked = Convert.ToBoolean(data("OTHER"))
                                        ' The Access table names this column PRINT; the SQL Server
                                        ' branch reads PRINT_B for the same box.
                                        obj.CheckBox25.Checked = Convert.ToBoolean(data("PRINT"))
                                        obj.CheckBox21.Checked = Convert.ToBoolean(data("OVERRIDE"))
                                        obj.CheckBox20.Checked = Convert.ToBoolean(data("HELP"))
                                        obj.CheckBox15.Checked = Convert.ToBoolean(data("AUX_ID"))
                                        obj.CheckBox26.Checked = Convert.ToBoolean(data("PROFILE"))
                                    End If
                                End While
                            End If
                            ' A throw above skips these lines; Using then closes the connection,
                            ' and the reader with it, on the way to the Catch.
                            data.Close()
                            conn.Close()
                        End If
                        End Using
                    End If
                ElseIf tdatabase.Trim() = "S" Then
                    'MS SQL
                    tdatabase = Transform(My.Settings.dpkey, "123")
                    ' In this branch the transformed dpkey is the server that goes into Data
                    ' Source. dsvr below becomes the Initial Catalog and also the database part of
                    ' the table name in the query.
                    If tdatabase.Trim.Length > 0 Then
                        Dim c_string As String
                        Dim conn As SqlConnection

                        Dim t_serv As String = ""
                        ' An empty dsvr leaves t_serv empty, and that empty value is used both as
                        ' the catalog and in the bracketed table prefix.
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            t_serv = Transform(My.Settings.dsvr, "123")
                        Else
                            t_serv = ""
                        End If
                        Dim t_uid As String = ""
                        Dim t_pwd As String = ""
                        ' daun chooses the authentication. Its transformed value must equal "yes"
                        ' exactly, case and spaces included, to select Windows integrated
                        ' security; anything else, or an empty daun, builds a User ID and Password
                        ' pair from dun and dpwd.
                        If My.Settings.daun.Trim.Length > 0 Then
                            Dim t_aun As String = Transform(My.Settings.daun, "123")
                            If t_aun = "yes" Then
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";Integrated Security=SSPI"
                            Else
                                ' A missing dun or dpwd leaves t_uid or t_pwd empty, so the string
                                ' still carries the keys with empty values, as in "User
                                ' ID=;Password=".
                                If My.Settings.dun.Trim.Length > 0 Then
                                    t_uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    t_pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                            End If
                        Else
                            ' This builds the same user-and-password string as the non-"yes" case
                            ' above; the two paths differ only in whether daun was set.
                            If My.Settings.dun.Trim.Length > 0 Then
                                t_uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                t_pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                        End If

                        If c_string.Trim.Length > 0 Then
                            conn = New SqlConnection(c_string)
                            ' Using disposes the connection on every exit, including a throw from
                            ' Open, which then goes to the outer Catch.
                            Using conn
                            conn.Open()
                            If conn.State = ConnectionState.Open Then
                                Dim wuname As String = "Admin"
                                If wname.Trim.Length > 0 Then
                                    wuname = wname
                                End If

                                ' The table is named in three bracketed parts: catalog from dsvr,
                                ' schema dbo, and tbl. The query therefore reaches the dsvr
                                ' database whatever default database the login has.
                                Dim selqry As String = "SELECT * FROM [" + t_serv + "].[dbo].[" + tbl + "] WHERE WNAME LIKE @wname"
                                Dim cmd As New SqlCommand(selqry, conn)
                                ' SqlCommand binds @wname by name. The trailing % makes LIKE a
                                ' prefix match, which the loop filters again by the exact name
                                ' check, as in the Access branch.
                                cmd.Parameters.AddWithValue("@wname", wuname + "%")
                                Dim data As SqlDataReader = cmd.ExecuteReader()
                                If data.HasRows Then
                                    While data.Read()
                                        ' This is the same split on "ZBYCK" as the Access branch:
                                        ' element 0 must equal the workstation name, and element
                                        ' 1, when it is the only suffix, drives CheckBox28.
                                        Dim read_wname As String() = Convert.ToString(data("WNAME")).Split(New String() {"ZBYCK"}, StringSplitOptions.None)
                                        If read_wname(0).Trim = wuname.Trim Then
                                            If read_wname.Count = 2 Then
                                                If Convert.ToInt32(read_wname(1)) = 1 Then
                                                    obj.CheckBox28.Checked = True
                                                Else
                                                    obj.CheckBox28.Checked = False
                                                End If
                                            Else
                                                obj.CheckBox28.Checked = False
                                            End If
                                            obj.CheckBox19.Checked = Convert.ToBoolean(data("CONTACT"))
                                            obj.CheckBox22.Checked = Convert.ToBoolean(data("VEHICLE"))
                                            obj.CheckBox23.Checked = Convert.ToBoolean(data("MISC"))
                                            obj.CheckBox24.Checked = Convert.ToBoolean(data("OTHER"))
                                            ' Here the print flag column is PRINT_B rather than
                                            ' the Access column PRINT.
                                            obj.CheckBox25.Checked = Convert.ToBoolean(data("PRINT_B"))
                                            obj.CheckBox21.Checked = Convert.ToBoolean(data("OVERRIDE"))
                                            obj.CheckBox20.Checked = Convert.ToBoolean(data("HELP"))
                                            obj.CheckBox15.Checked = Convert.ToBoolean(data("AUX_ID"))
                                            obj.CheckBox26.Checked = Convert.ToBoolean(data("PROFILE"))
                                        End If
                                    End While
                                End If
                                data.Close()
                                conn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the ID of the row in tbl that belongs to this workstation, using the same prefix
    ''' query and "ZBYCK" name check as RetrieveTrackDisplayOptions. The result stays 0 when nothing
    ''' is configured or no row matches. When several rows match, the ID of the last one read is
    ''' returned. The part after the separator is ignored here, so rows with or without a flag
    ''' suffix both count.
    ''' </summary>
    Public Function QueryTrackDisplayOptions(tbl As String) As Integer
        Try
            ' Assigning the function name sets the return value up front, so every path that ends
            ' without a match returns 0.
            QueryTrackDisplayOptions = 0
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim tdatabase As String = Transform(My.Settings.dtkey, "123")
                If tdatabase.Trim() = "A" Then
                    'MS ACCESS
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        'DATA FILE PATH
                        tdatabase = Transform(My.Settings.dpkey, "123")
                    Else
                        tdatabase = ""
                    End If

                    If tdatabase.Trim.Length > 0 Then
                        Using conn As New OleDbConnection
                        ' This is the same ACE connection as the form loader; the path comes from
                        ' the transformed dpkey.
                        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" + tdatabase + """;Persist Security Info=False;"
                        conn.Open()
                        If conn.State = ConnectionState.Open Then
                            Dim wuname As String = "Admin"
                            If wname.Trim.Length > 0 Then
                                wuname = wname
                            End If

                            Dim selqry As String = "SELECT * FROM " + tbl + " WHERE WNAME ALIKE ?"
                            Dim cmd As New OleDbCommand(selqry, conn)
                            cmd.Parameters.AddWithValue("@wname", wuname + "%")
                            Dim data As OleDbDataReader = cmd.ExecuteReader()
                            ' With no rows the loop is skipped and the result stays 0.
                            If data.HasRows Then
                                While data.Read()
                                    Dim read_wname As String() = Convert.ToString(data("WNAME")).Split(New String() {"ZBYCK"}, StringSplitOptions.None)
                                    If read_wname(0).Trim = wuname.Trim Then
                                        ' Convert.ToInt32 throws on a NULL ID, and the Catch then
                                        ' returns 0 even if an earlier row had already matched.
                                        QueryTrackDisplayOptions = Convert.ToInt32(data("ID"))
                                    End If
                                End While
                            End If
                            data.Close()
                            conn.Close()
                        End If
                        End Using
                    End If
                ElseIf tdatabase.Trim() = "S" Then
                    'MS SQL
                    tdatabase = Transform(My.Settings.dpkey, "123")
                    If tdatabase.Trim.Length > 0 Then
                        Dim c_string As String
                        Dim conn As SqlConnection

                        Dim t_serv As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            t_serv = Transform(My.Settings.dsvr, "123")
                        Else
                            t_serv = ""
                        End If
                        Dim t_uid As String = ""
                        Dim t_pwd As String = ""
                        ' The authentication choice matches the form loader: "yes" selects
                        ' integrated security, anything else a user and password.
                        If My.Settings.daun.Trim.Length > 0 Then
                            Dim t_aun As String = Transform(My.Settings.daun, "123")
                            If t_aun = "yes" Then
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then
                                    t_uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    t_pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then
                                t_uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                t_pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                        End If

                        If c_string.Trim.Length > 0 Then
                            conn = New SqlConnection(c_string)
                            Using conn
                            conn.Open()
                            If conn.State = ConnectionState.Open Then
                                Dim wuname As String = "Admin"
                                If wname.Trim.Length > 0 Then
                                    wuname = wname
                                End If

                                ' This uses the same three-part table name as the form loader;
                                ' only the ID column is read from the result.
                                Dim selqry As String = "SELECT * FROM [" + t_serv + "].[dbo].[" + tbl + "] WHERE WNAME LIKE @wname"
                                Dim cmd As New SqlCommand(selqry, conn)
                                cmd.Parameters.AddWithValue("@wname", wuname + "%")
                                Dim data As SqlDataReader = cmd.ExecuteReader()
                                If data.HasRows Then
                                    While data.Read()
                                        Dim read_wname As String() = Convert.ToString(data("WNAME")).Split(New String() {"ZBYCK"}, StringSplitOptions.None)
                                        If read_wname(0).Trim = wuname.Trim Then
                                            ' A later matching row replaces an earlier ID, so
                                            ' duplicates for one workstation return the last row
                                            ' sent. The query has no ORDER BY, so the server
                                            ' decides that order.
                                            QueryTrackDisplayOptions = Convert.ToInt32(data("ID"))
                                        End If
                                    End While
                                End If
                                data.Close()
                                conn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure, including a throw after a match was already found, resets the result to
            ' 0.
            QueryTrackDisplayOptions = 0
        End Try
    End Function

    ''' <summary>
    ''' Reports whether badges print at check-in for this workstation, read from TBL_CHECK_IN. WNAME
    ''' must equal the workstation name exactly, with no wildcard and no "ZBYCK" split, so a row
    ''' stored with a suffix is not found. The answer is False when nothing is configured, no row
    ''' matches, the flag is NULL, or any step throws. With several rows, the last one read decides.
    ''' </summary>
    Public Function PrintBadgeOnCheckin() As Boolean
        Try
            PrintBadgeOnCheckin = False
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim tdatabase As String = Transform(My.Settings.dtkey, "123")
                If tdatabase.Trim() = "A" Then
                    'MS ACCESS
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        'DATA FILE PATH
                        tdatabase = Transform(My.Settings.dpkey, "123")
                    Else
                        tdatabase = ""
                    End If
                    If tdatabase.Trim.Length > 0 Then
                        Using conn As New OleDbConnection
                        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" + tdatabase + """;Persist Security Info=False;"
                        conn.Open()
                        If conn.State = ConnectionState.Open Then
                            Dim wuname As String = "Admin"
                            If wname.Trim.Length > 0 Then
                                wuname = wname
                            End If

                            ' The table name is fixed here, and = makes the match exact, so the
                            ' wildcard used by the two routines above does not apply.
                            Dim selqry As String = "SELECT * FROM TBL_CHECK_IN WHERE WNAME=?"
                            Dim cmd As New OleDbCommand(selqry, conn)
                            cmd.Parameters.AddWithValue("@wname", wuname)
                            Dim data As OleDbDataReader = cmd.ExecuteReader()
                            ' When no row matches, the loop is skipped and the False set at the
                            ' top is returned.
                            If data.HasRows Then
                                While data.Read()
                                    ' This reads the Access column PRINT; the SQL branch reads
                                    ' PRINT_B. Each row overwrites the result, so a True from an
                                    ' earlier row can be undone by a later False.
                                    If Convert.ToBoolean(data("PRINT")) Then
                                        PrintBadgeOnCheckin = True
                                    Else
                                        PrintBadgeOnCheckin = False
                                    End If
                                End While
                            End If
                            data.Close()
                            conn.Close()
                        End If
                        End Using
                    End If
                ElseIf tdatabase.Trim() = "S" Then
                    'MS SQL
                    tdatabase = Transform(My.Settings.dpkey, "123")
                    If tdatabase.Trim.Length > 0 Then
                        Dim c_string As String
                        Dim conn As SqlConnection

                        Dim t_serv As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            t_serv = Transform(My.Settings.dsvr, "123")
                        Else
                            t_serv = ""
                        End If
                        Dim t_uid As String = ""
                        Dim t_pwd As String = ""
                        ' This is the same daun test as above, deciding between integrated
                        ' security and a user-and-password login.
                        If My.Settings.daun.Trim.Length > 0 Then
                            Dim t_aun As String = Transform(My.Settings.daun, "123")
                            If t_aun = "yes" Then
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then
                                    t_uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    t_pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then
                                t_uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                t_pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                        End If

                        If c_string.Trim.Length > 0 Then
                            conn = New SqlConnection(c_string)
                            Using conn
                            conn.Open()
                            If conn.State = ConnectionState.Open Then
                                Dim wuname As String = "Admin"
                                If wname.Trim.Length > 0 Then
                                    wuname = wname
                                End If

                                ' The query is an exact match through @wname against the fixed
                                ' TBL_CHECK_IN in the dsvr database.
                                Dim selqry As String = "SELECT * FROM [" + t_serv + "].[dbo].[TBL_CHECK_IN] WHERE WNAME=@wname"
                                Dim cmd As New SqlCommand(selqry, conn)
                                cmd.Parameters.AddWithValue("@wname", wuname)
                                Dim data As SqlDataReader = cmd.ExecuteReader()
                                If data.HasRows Then
                                    While data.Read()
                                        ' PRINT_B is the SQL Server column for the same flag.
                                        If Convert.ToBoolean(data("PRINT_B")) Then
                                            PrintBadgeOnCheckin = True
                                        Else
                                            PrintBadgeOnCheckin = False
                                        End If
                                    End While
                                End If
                                data.Close()
                                conn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' A throw after a True row has been read still returns False, because this assignment
            ' replaces it.
            PrintBadgeOnCheckin = False
        End Try
    End Function

    ''' <summary>
    ''' Reads the SCAN flag of this workstation's TBL_CHECK_IN row in either back end. It uses the
    ''' same exact WNAME match, connection steps and last-row-wins rule as PrintBadgeOnCheckin. Both
    ''' back ends use the column name SCAN. False is returned when nothing is configured, no row
    ''' matches, or any step throws.
    ''' </summary>
    Public Function AutoAdd() As Boolean
        Try
            AutoAdd = False
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim tdatabase As String = Transform(My.Settings.dtkey, "123")
                If tdatabase.Trim() = "A" Then
                    'MS ACCESS
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        'DATA FILE PATH
                        tdatabase = Transform(My.Settings.dpkey, "123")
                    Else
                        tdatabase = ""
                    End If
                    If tdatabase.Trim.Length > 0 Then
                        Using conn As New OleDbConnection
                        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" + tdatabase + """;Persist Security Info=False;"
                        conn.Open()
                        If conn.State = ConnectionState.Open Then
                            Dim wuname As String = "Admin"
                            If wname.Trim.Length > 0 Then
                                wuname = wname
                            End If

                            Dim selqry As String = "SELECT * FROM TBL_CHECK_IN WHERE WNAME=?"
                            Dim cmd As New OleDbCommand(selqry, conn)
                            cmd.Parameters.AddWithValue("@wname", wuname)
                            Dim data As OleDbDataReader = cmd.ExecuteReader()
                            If data.HasRows Then
                                While data.Read()
                                    ' A NULL SCAN value throws in Convert.ToBoolean, which the
                                    ' Catch turns into False.
                                    If Convert.ToBoolean(data("SCAN")) Then
                                        AutoAdd = True
                                    Else
                                        AutoAdd = False
                                    End If
                                End While
                            End If
                            data.Close()
                            conn.Close()
                        End If
                        End Using
                    End If
                ElseIf tdatabase.Trim() = "S" Then
                    'MS SQL
                    tdatabase = Transform(My.Settings.dpkey, "123")
                    If tdatabase.Trim.Length > 0 Then
                        Dim c_string As String
                        Dim conn As SqlConnection

                        Dim t_serv As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            t_serv = Transform(My.Settings.dsvr, "123")
                        Else
                            t_serv = ""
                        End If
                        Dim t_uid As String = ""
                        Dim t_pwd As String = ""
                        ' Same authentication choice as the other routines: a transformed daun of
                        ' exactly "yes" selects integrated security.
                        If My.Settings.daun.Trim.Length > 0 Then
                            Dim t_aun As String = Transform(My.Settings.daun, "123")
                            If t_aun = "yes" Then
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then
                                    t_uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    t_pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then
                                t_uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                t_pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                        End If

                        If c_string.Trim.Length > 0 Then
                            conn = New SqlConnection(c_string)
                            Using conn
                            conn.Open()
                            If conn.State = ConnectionState.Open Then
                                Dim wuname As String = "Admin"
                                If wname.Trim.Length > 0 Then
                                    wuname = wname
                                End If

                                ' This is the same exact-match query as PrintBadgeOnCheckin; only
                                ' the column read differs.
                                Dim selqry As String = "SELECT * FROM [" + t_serv + "].[dbo].[TBL_CHECK_IN] WHERE WNAME=@wname"
                                Dim cmd As New SqlCommand(selqry, conn)
                                cmd.Parameters.AddWithValue("@wname", wuname)
                                Dim data As SqlDataReader = cmd.ExecuteReader()
                                If data.HasRows Then
                                    While data.Read()
                                        If Convert.ToBoolean(data("SCAN")) Then
                                            AutoAdd = True
                                        Else
                                            AutoAdd = False
                                        End If
                                    End While
                                End If
                                data.Close()
                                conn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AutoAdd = False
        End Try
    End Function

    ''' <summary>
    ''' Reads the SWIPE flag of this workstation's TBL_CHECK_IN row, with the same exact-match query
    ''' and the same False fallbacks as AutoAdd. It also stores the result in the variable ACheckIn.
    ''' ACheckIn is written on every call, so a failed lookup sets it to False.
    ''' </summary>
    Public Function AutoCheckin() As Boolean
        Try
            AutoCheckin = False
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim tdatabase As String = Transform(My.Settings.dtkey, "123")
                If tdatabase.Trim() = "A" Then
                    'MS ACCESS
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        'DATA FILE PATH
                        tdatabase = Transform(My.Settings.dpkey, "123")
                    Else
                        tdatabase = ""
                    End If
                    If tdatabase.Trim.Length > 0 Then
                        Using conn As New OleDbConnection
                        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" + tdatabase + """;Persist Security Info=False;"
                        conn.Open()
                        If conn.State = ConnectionState.Open Then
                            Dim wuname As String = "Admin"
                            If wname.Trim.Length > 0 Then
                                wuname = wname
                            End If

                            Dim selqry As String = "SELECT * FROM TBL_CHECK_IN WHERE WNAME=?"
                            Dim cmd As New OleDbCommand(selqry, conn)
                            cmd.Parameters.AddWithValue("@wname", wuname)
                            Dim data As OleDbDataReader = cmd.ExecuteReader()
                            If data.HasRows Then
                                While data.Read()
                                    ' SWIPE has the same name in both back ends; with several
                                    ' matching rows the last one read decides.
                                    If Convert.ToBoolean(data("SWIPE")) Then
                                        AutoCheckin = True
                                    Else
                                        AutoCheckin = False
                                    End If
                                End While
                            End If
                            data.Close()
                            conn.Close()
                        End If
                        End Using
                    End If
                ElseIf tdatabase.Trim() = "S" Then
                    'MS SQL
                    tdatabase = Transform(My.Settings.dpkey, "123")
                    If tdatabase.Trim.Length > 0 Then
                        Dim c_string As String
                        Dim conn As SqlConnection

                        Dim t_serv As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            t_serv = Transform(My.Settings.dsvr, "123")
                        Else
                            t_serv = ""
                        End If
                        Dim t_uid As String = ""
                        Dim t_pwd As String = ""
                        ' The daun test works as in the routines above, so both AutoAdd and
                        ' AutoCheckin log in the same way.
                        If My.Settings.daun.Trim.Length > 0 Then
                            Dim t_aun As String = Transform(My.Settings.daun, "123")
                            If t_aun = "yes" Then
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then
                                    t_uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    t_pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then
                                t_uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                t_pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            c_string = "Data Source=" + tdatabase + ";Initial Catalog=" + t_serv + ";User ID=" + t_uid + ";Password=" + t_pwd
                        End If

                        If c_string.Trim.Length > 0 Then
                            conn = New SqlConnection(c_string)
                            Using conn
                            conn.Open()
                            If conn.State = ConnectionState.Open Then
                                Dim wuname As String = "Admin"
                                If wname.Trim.Length > 0 Then
                                    wuname = wname
                                End If

                                ' The lookup is an exact match on WNAME in the dsvr database, the
                                ' same as AutoAdd; only the SWIPE column is used.
                                Dim selqry As String = "SELECT * FROM [" + t_serv + "].[dbo].[TBL_CHECK_IN] WHERE WNAME=@wname"
                                Dim cmd As New SqlCommand(selqry, conn)
                                cmd.Parameters.AddWithValue("@wname", wuname)
                                Dim data As SqlDataReader = cmd.ExecuteReader()
                                If data.HasRows Then
                                    While data.Read()
                                        If Convert.ToBoolean(data("SWIPE")) Then
                                            AutoCheckin = True
                                        Else
                                            AutoCheckin = False
                                        End If
                                    End While
                                End If
                                data.Close()
                                conn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The Catch sets False, and the line after End Try then copies that value into
            ' ACheckIn.
            AutoCheckin = False
        End Try
        ' This runs after the Try block on every path, so ACheckIn always matches the value
        ' returned, whether it came from a row, the False default, or the Catch.
        ACheckIn = AutoCheckin
    End Function
#End Region

End Module
