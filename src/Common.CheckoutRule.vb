' Decides whether the workstation's check-out rule has closed the current visit, writes the
' VISIT_OUT time when it has, and then shows one of two buttons on the form it is given.
' DetermineCheckinoutStatus builds a connection from encoded settings, either a file opened
' through the ACE OLE DB provider or a SqlClient connection, and runs the same steps on each. It
' reads the visit row by visitid, reads the TBL_CHECK_OUT rows for the workstation name, and
' applies each row's B_OPTION. CutoffOf is the helper that both cut-off branches use to turn a
' check-in time and a time-of-day string into the moment the visit closes. The visitid and wname
' values are read from outside the method rather than passed in, and after each write
' PopulateCheckinInfo is called with the form's txtID text.
Partial Module Common
    ''' <summary>
    ''' Looks up the current visit and, if it is still open, applies the workstation's check-out
    ''' rule. That may write VISIT_OUT, and it then sets Button9 and Button56 visibility on obj.
    ''' With an empty dtkey, or one that decodes to neither "A" nor "S", nothing happens.
    ''' </summary>
    Public Sub DetermineCheckinoutStatus(ByVal obj As Main)
        ' The bare Catch at the end ends the method quietly on any exception, such as a failed
        ' Open, a CQUAN or B_OPTION that will not convert, or a date string that will not parse.
        ' Button settings made before the failure stay as they were.
        Try
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                ' The decoded value is trimmed before each comparison, so padding around it in the
                ' stored setting does not change which branch runs.
                Dim db_platform As String = Transform(My.Settings.dtkey, "123")
                If db_platform.Trim = "A" Then
                    Dim dbpath As String = ""
                    ' An empty dpkey leaves dbpath empty, and the length check below then skips
                    ' all database work, so the buttons keep their current visibility.
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        dbpath = Transform(My.Settings.dpkey, "123")
                    Else
                        dbpath = ""
                    End If
                    If dbpath.Trim.Length > 0 Then
                        Dim conn As OleDb.OleDbConnection
                        Dim constr As String
                        conn = New System.Data.OleDb.OleDbConnection
                        Using conn
                        ' The path is wrapped in double quotes inside the connection string, so a
                        ' semicolon or space in it is not read as the start of another keyword.
                        constr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbpath & """;Persist Security Info=False;"
                        conn.ConnectionString = constr
                        conn.Open()
                        ' Open throws when it fails and control goes straight to the Catch, so
                        ' this State test only guards against a connection that returns from Open
                        ' without being open.
                        If conn.State = ConnectionState.Open Then
                            Dim cin As String = ""
                            Dim cout As String = ""
                            ' OLE DB binds ? placeholders by position and ignores the parameter
                            ' names, so the order of the AddWithValue calls is what matters here.
                            Dim chkSql As String = "SELECT * FROM TBL_VISIT_HISTORY Where VISIT_ID=?"
                            Dim chkCmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(chkSql, conn)
                            chkCmd.Parameters.AddWithValue("@visitid", visitid)
                            Dim chkReader As OleDb.OleDbDataReader = chkCmd.ExecuteReader()
                            ' If several rows share the VISIT_ID, the loop keeps the values of the
                            ' last row read. No rows leaves cin empty, which is handled like a
                            ' visit with no check-in.
                            If chkReader.HasRows = True Then
                                Do While chkReader.Read()
                                    ' A NULL column comes back as DBNull, whose ToString is an
                                    ' empty string, so a NULL VISIT_OUT counts as an open visit.
                                    cin = chkReader("VISIT_IN").ToString.Trim
                                    cout = chkReader("VISIT_OUT").ToString.Trim
                                Loop
                            End If
                            ' The reader has to be closed before chkCmd is reused on the same
                            ' connection, because a command cannot run again while its reader is
                            ' still open.
                            chkReader.Close()
                            ' Three cases follow: no check-in time, which shows Button9; a visit
                            ' that already has VISIT_OUT, which also shows Button9; and an open
                            ' visit, which is judged against the rule rows.
                            If cin.Trim.Length > 0 Then
                                If cout.Trim.Length = 0 Then
                                    ' A blank wname falls back to the literal "Admin", so the rule
                                    ' rows stored under that name apply to such a workstation.
                                    Dim wn As String = "Admin"
                                    If wname.Trim.Length > 0 Then
                                        wn = wname
                                    End If
                                    chkSql = "SELECT * FROM TBL_CHECK_OUT WHERE WNAME=?"
                                    chkCmd.CommandText = chkSql
                                    ' The parameters must be cleared because the command is
                                    ' reused. Otherwise the old visit id would stay first in the
                                    ' list and be bound positionally to the WNAME placeholder.
                                    chkCmd.Parameters.Clear()
                                    chkCmd.Parameters.AddWithValue("@wname", wn)
                                    chkReader = chkCmd.ExecuteReader()
                                    ' With no rule row for the workstation, nothing is written and
                                    ' the button visibility is not changed.
                                    If chkReader.HasRows = True Then
                                        ' Each rule row is applied in turn, so when several rows
                                        ' match, the visibility set by the last one is what
                                        ' remains. cin and cout are not read again between rows.
                                        Do While chkReader.Read()
                                            ' The column text is converted to Integer implicitly.
                                            ' A NULL B_OPTION gives an empty string, which cannot
                                            ' convert, and the method ends through the Catch.
                                            Dim boption As Integer = chkReader("B_OPTION").ToString
                                            ' Option 1 closes the visit a fixed span after
                                            ' check-in, with CQUAN as the count and CUNIT as the
                                            ' unit.
                                            If boption = 1 Then
                                                Dim cquan As String = chkReader("CQUAN").ToString.Trim
                                                Dim cunit As String = chkReader("CUNIT").ToString.Trim
                                                ' The unit is matched exactly and is case-sensitive.
                                                ' A CUNIT other than Minutes, Hours or Seconds
                                                ' leaves the buttons unchanged for this row.
                                                If cunit.Trim = "Minutes" Then
                                                    ' Example: cin 09:00 and CQUAN "30" give a due time
                                                    ' of 09:30, so any check after 09:30:00 closes the
                                                    ' visit. The round trip of Date.Now through ToString
                                                    ' drops fractions of a second, and a CQUAN that is
                                                    ' not a whole number throws.
                                                    If Convert.ToDateTime(Date.Now.ToString) > Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddMinutes(CType(cquan, Integer)) Then
                                                        Dim newconn As OleDb.OleDbConnection
                                                        Dim newconstr As String
                                                        newconn = New System.Data.OleDb.OleDbConnection
                                                        Using newconn
                                                        newconstr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbpath & """;Persist Security Info=False;"
                                                        newconn.ConnectionString = newconstr
                                                        newconn.Open()
                                                        If newconn.State = ConnectionState.Open Then
                                                            ' The value written is the due time worked out from
                                                            ' cin, not the current time. A visit noticed late
                                                            ' still records 09:30 in the example above.
                                                            Dim updsql As String = "Update TBL_VISIT_HISTORY Set VISIT_OUT=? WHERE VISIT_ID=?"
                                                            Dim Cmd = New OleDb.OleDbCommand(updsql, newconn)
                                                            Cmd.Parameters.AddWithValue("@visitout", Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddMinutes(CType(cquan, Integer)))
                                                            Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                            Cmd.ExecuteNonQuery()
                                                            newconn.Close()
                                                        End If
                                                        End Using
                                                        ' The refresh runs after newconn is disposed and
                                                        ' while conn and chkReader are still open, so the
                                                        ' form shows the VISIT_OUT just written.
                                                        PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                        ' Button9 is shown and Button56 hidden in every case
                                                        ' where the visit has no check-in, already has a
                                                        ' VISIT_OUT, or has just been given one.
                                                        obj.Button9.Visible = True
                                                        obj.Button56.Visible = False
                                                    Else
                                                        ' The span has not yet run out, so the visit stays
                                                        ' open and the opposite pair of buttons is shown.
                                                        obj.Button9.Visible = False
                                                        obj.Button56.Visible = True
                                                    End If
                                                ElseIf cunit.Trim = "Hours" Then
                                                    ' Example: cin 08:15 with CQUAN "2" gives a due time
                                                    ' of 10:15. The comparison and the stored value both
                                                    ' use that same sum.
                                                    If Convert.ToDateTime(Date.Now.ToString) > Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddHours(CType(cquan, Integer)) Then
                                                        Dim newconn As OleDb.OleDbConnection
                                                        Dim newconstr As String
                                                        newconn = New System.Data.OleDb.OleDbConnection
                                                        Using newconn
                                                        newconstr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbpath & """;Persist Security Info=False;"
                                                        newconn.ConnectionString = newconstr
                                                        newconn.Open()
                                                        If newconn.State = ConnectionState.Open Then
                                                            Dim updsql As String = "Update TBL_VISIT_HISTORY Set VISIT_OUT=? WHERE VISIT_ID=?"
                                                            Dim Cmd = New OleDb.OleDbCommand(updsql, newconn)
                                                            Cmd.Parameters.AddWithValue("@visitout", Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddHours(CType(cquan, Integer)))
                                                            Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                            Cmd.ExecuteNonQuery()
                                                            newconn.Close()
                                                        End If
                                                        End Using
                                                        PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                        obj.Button9.Visible = True
                                                        obj.Button56.Visible = False
                                                    Else
                                                        obj.Button9.Visible = False
                                                        obj.Button56.Visible = True
                                                    End If
                                                ElseIf cunit.Trim = "Seconds" Then
                                                    ' Because the current time loses its fractions of a
                                                    ' second, a visit becomes due only when the
                                                    ' whole-second clock passes cin plus CQUAN seconds.
                                                    If Convert.ToDateTime(Date.Now.ToString) > Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddSeconds(CType(cquan, Integer)) Then
                                                        Dim newconn As OleDb.OleDbConnection
                                                        Dim newconstr As String
                                                        newconn = New System.Data.OleDb.OleDbConnection
                                                        Using newconn
                                                        newconstr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbpath & """;Persist Security Info=False;"
                                                        newconn.ConnectionString = newconstr
                                                        newconn.Open()
                                                        If newconn.State = ConnectionState.Open Then
                                                            Dim updsql As String = "Update TBL_VISIT_HISTORY Set VISIT_OUT=? WHERE VISIT_ID=?"
                                                            Dim Cmd = New OleDb.OleDbCommand(updsql, newconn)
                                                            Cmd.Parameters.AddWithValue("@visitout", Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddSeconds(CType(cquan, Integer)))
                                                            Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                            Cmd.ExecuteNonQuery()
                                                            newconn.Close()
                                                        End If
                                                        End Using
                                                        PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                        obj.Button9.Visible = True
                                                        obj.Button56.Visible = False
                                                    Else
                                                        obj.Button9.Visible = False
                                                        obj.Button56.Visible = True
                                                    End If
                                                End If
                                            ElseIf boption = 2 Then
                                                ' CHKTIME2 is a time-of-day string such as "18:00".
                                                ' It is parsed with the current culture both here
                                                ' and in CutoffOf.
                                                Dim ctime As String = chkReader("CHKTIME2").ToString.Trim
                                                ' A visit from an earlier day is closed at the first
                                                ' cut-off after its check-in, once that has passed.
                                                ' Example: checked in at 16:00 with a cut-off of 18:00
                                                ' and checked the next morning, it gets VISIT_OUT 18:00
                                                ' on the check-in day; checked in at 19:00, it gets
                                                ' 18:00 on the next day.
                                                If Date.Today > Convert.ToDateTime(cin).Date AndAlso Date.Now > CutoffOf(cin, ctime) Then
                                                    ' CutoffOf is called again with the same inputs, so
                                                    ' the value stored is the same moment the condition
                                                    ' was tested against.
                                                    Dim [cdate] As Date = CutoffOf(cin, ctime)
                                                    Dim newconn As OleDb.OleDbConnection
                                                    Dim newconstr As String
                                                    newconn = New System.Data.OleDb.OleDbConnection
                                                    Using newconn
                                                    newconstr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbpath & """;Persist Security Info=False;"
                                                    newconn.ConnectionString = newconstr
                                                    newconn.Open()
                                                    If newconn.State = ConnectionState.Open Then
                                                        Dim updsql As String = "Update TBL_VISIT_HISTORY Set VISIT_OUT=? WHERE VISIT_ID=?"
                                                        Dim Cmd = New OleDb.OleDbCommand(updsql, newconn)
                                                        Cmd.Parameters.AddWithValue("@visitout", [cdate])
                                                        Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                        Cmd.ExecuteNonQuery()
                                                        newconn.Close()
                                                    End If
                                                    End Using
                                                    ' The refresh and button change follow the write
                                                    ' here as they do in the option 1 branches.
                                                    PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                    obj.Button9.Visible = True
                                                    obj.Button56.Visible = False
                                                Else
                                                    ' This is a same-day visit, or one begun after the
                                                    ' previous day's cut-off. Each side parses a
                                                    ' time-only string, so both get today's date and
                                                    ' only the times of day are compared.
                                                    ' ToShortTimeString drops the seconds.
                                                    If Convert.ToDateTime(Date.Now.ToShortTimeString) > Convert.ToDateTime(ctime) Then
                                                        ' Example with a cut-off of 18:00 at 18:30: a
                                                        ' check-in at 09:00 today gets VISIT_OUT 18:00
                                                        ' today, while a check-in at 18:10 fails this test
                                                        ' and leaves the buttons as they were for this row.
                                                        ' Seconds are dropped here too, so a check-in at
                                                        ' 18:00:40 compares as 18:00, is not earlier, and is
                                                        ' not closed.
                                                        If Convert.ToDateTime(Convert.ToDateTime(cin).ToShortTimeString) < Convert.ToDateTime(ctime) Then
                                                            ' Here CutoffOf always returns the cut-off on the
                                                            ' check-in day, because the check-in time of day
                                                            ' lies before the cut-off.
                                                            Dim [cdate] As Date = CutoffOf(cin, ctime)
                                                            Dim newconn As OleDb.OleDbConnection
                                                            Dim newconstr As String
                                                            newconn = New System.Data.OleDb.OleDbConnection
                                                            Using newconn
                                                            newconstr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbpath & """;Persist Security Info=False;"
                                                            newconn.ConnectionString = newconstr
                                                            newconn.Open()
                                                            If newconn.State = ConnectionState.Open Then
                                                                Dim updsql As String = "Update TBL_VISIT_HISTORY Set VISIT_OUT=? WHERE VISIT_ID=?"
                                                                Dim Cmd = New OleDb.OleDbCommand(updsql, newconn)
                                                                Cmd.Parameters.AddWithValue("@visitout", [cdate])
                                                                Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                                Cmd.ExecuteNonQuery()
                                                                newconn.Close()
                                                            End If
                                                            End Using
                                                            PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                            obj.Button9.Visible = True
                                                            obj.Button56.Visible = False
                                                        End If
                                                    Else
                                                        ' Before today's cut-off time, the visit stays open
                                                        ' whatever its check-in day. A check-in made
                                                        ' yesterday at 19:00 still shows Button56 at 10:00
                                                        ' the next day with an 18:00 cut-off.
                                                        obj.Button9.Visible = False
                                                        obj.Button56.Visible = True
                                                    End If
                                                End If
                                            ElseIf boption = 3 Then
                                                ' Options 3 and 0 never close the visit
                                                ' automatically and always show Button56. Any other
                                                ' B_OPTION value leaves the buttons unchanged for
                                                ' this row.
                                                obj.Button9.Visible = False
                                                obj.Button56.Visible = True
                                            ElseIf boption = 0 Then
                                                obj.Button9.Visible = False
                                                obj.Button56.Visible = True
                                            End If
                                        Loop
                                    End If
                                    ' Closing the reader here frees conn before it is closed
                                    ' below. When no rule row exists, this close is the only step
                                    ' on that path.
                                    chkReader.Close()
                                Else
                                    ' The visit already has a VISIT_OUT, so no rule is applied.
                                    obj.Button9.Visible = True
                                    obj.Button56.Visible = False
                                End If
                            Else
                                ' Either no visit row matched visitid or its VISIT_IN was empty.
                                obj.Button9.Visible = True
                                obj.Button56.Visible = False
                            End If
                            ' This is reached only when no exception occurred on the way; after
                            ' one, Using closes the connection.
                            conn.Close()
                        End If
                        End Using
                    End If
                ElseIf db_platform.Trim = "S" Then
                    ' In this branch dbpath is used as the SQL Server Data Source. catalog is
                    ' used as both the Initial Catalog and the database part of every table name.
                    Dim dbpath As String = Transform(My.Settings.dpkey, "123")
                    ' An empty decoded server value skips the whole branch, and the buttons keep
                    ' their current visibility.
                    If dbpath.Trim.Length > 0 Then
                        Dim catalog As String = ""
                        ' The catalog falls back to an empty string when dsvr is empty.
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            catalog = Transform(My.Settings.dsvr, "123")
                        Else
                            catalog = ""
                        End If
                        Dim ssid As String = ""
                        Dim sspwd As String = ""
                        Dim constr As String
                        ' A decoded daun of exactly "yes" selects Windows integrated security. Any
                        ' other value, or an empty daun, builds a SQL login from dun and dpwd.
                        If My.Settings.daun.Trim.Length > 0 Then
                            If Transform(My.Settings.daun, "123") = "yes" Then
                                constr = "Data Source=" & dbpath & ";Initial Catalog=" & catalog & ";Integrated Security=SSPI"
                            Else
                                ' An empty dun or dpwd setting leaves its value empty in the
                                ' connection string instead of being decoded.
                                If My.Settings.dun.Trim.Length > 0 Then
                                    ssid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    sspwd = Transform(My.Settings.dpwd, "123")
                                End If
                                constr = "Data Source=" & dbpath & ";Initial Catalog=" & catalog & ";User ID=" & ssid & ";Password=" & sspwd
                            End If
                        Else
                            ' With no daun setting at all, the connection string is built the same
                            ' way as the SQL-login case above.
                            If My.Settings.dun.Trim.Length > 0 Then
                                ssid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                sspwd = Transform(My.Settings.dpwd, "123")
                            End If
                            constr = "Data Source=" & dbpath & ";Initial Catalog=" & catalog & ";User ID=" & ssid & ";Password=" & sspwd
                        End If
                        If constr.Trim.Length > 0 Then
                            Dim conn As SqlClient.SqlConnection
                            ' The connection is disposed by the Using block even when Open or a
                            ' later query throws into the Catch.
                            conn = New SqlClient.SqlConnection(constr)
                            Using conn
                            conn.Open()
                            If conn.State = ConnectionState.Open Then
                                Dim cin As String = ""
                                Dim cout As String = ""
                                ' SqlClient binds parameters by name, so the @visitid placeholder
                                ' and the name passed to AddWithValue must match exactly. The
                                ' catalog is placed inside brackets as the database part of the
                                ' table name.
                                Dim chkSql As String = "SELECT * FROM [" & catalog & "].[dbo].[TBL_VISIT_HISTORY] Where VISIT_ID=@visitid"
                                Dim chkCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(chkSql, conn)
                                chkCmd.Parameters.AddWithValue("@visitid", visitid)
                                Dim chkReader As SqlClient.SqlDataReader = chkCmd.ExecuteReader()
                                ' As in the file branch, the last matching row wins, and no row
                                ' leaves cin empty.
                                If chkReader.HasRows = True Then
                                    Do While chkReader.Read()
                                        cin = chkReader("VISIT_IN").ToString.Trim
                                        cout = chkReader("VISIT_OUT").ToString.Trim
                                    Loop
                                End If
                                ' The reader must be closed before chkCmd is given new text and
                                ' run again on conn.
                                chkReader.Close()
                                If cin.Trim.Length > 0 Then
                                    If cout.Trim.Length = 0 Then
                                        ' A blank workstation name falls back to "Admin" here as
                                        ' well.
                                        Dim wn As String = "Admin"
                                        If wname.Trim.Length > 0 Then
                                            wn = wname
                                        End If
                                        chkSql = "SELECT * FROM [" & catalog & "].[dbo].[TBL_CHECK_OUT] WHERE WNAME=@wname"
                                        chkCmd.CommandText = chkSql
                                        ' Clearing the parameters drops @visitid so that only
                                        ' @wname is sent with the rule query.
                                        chkCmd.Parameters.Clear()
                                        chkCmd.Parameters.AddWithValue("@wname", wn)
                                        chkReader = chkCmd.ExecuteReader()
                                        ' With no rule rows, no write happens and the button
                                        ' visibility stays as it was.
                                        If chkReader.HasRows = True Then
                                            Do While chkReader.Read()
                                                ' The implicit conversion of B_OPTION has the same
                                                ' empty-string failure as in the file branch.
                                                Dim boption As Integer = chkReader("B_OPTION").ToString
                                                If boption = 1 Then
                                                    Dim cquan As String = chkReader("CQUAN").ToString.Trim
                                                    Dim cunit As String = chkReader("CUNIT").ToString.Trim
                                                    If cunit.Trim = "Minutes" Then
                                                        ' The due-time test matches the file branch: cin
                                                        ' plus CQUAN minutes, compared at whole-second
                                                        ' precision.
                                                        If Convert.ToDateTime(Date.Now.ToString) > Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddMinutes(CType(cquan, Integer)) Then
                                                            ' A second connection with the same constr is needed
                                                            ' because chkReader keeps conn busy while the rule
                                                            ' rows are read.
                                                            Dim newconn As SqlClient.SqlConnection
                                                            newconn = New SqlClient.SqlConnection
                                                            Using newconn
                                                            ' The copy reuses constr, so it authenticates the
                                                            ' same way as conn.
                                                            newconn.ConnectionString = constr
                                                            newconn.Open()
                                                            If newconn.State = ConnectionState.Open Then
                                                                Dim updsql As String = "Update [" & catalog & "].[dbo].[TBL_VISIT_HISTORY] Set VISIT_OUT=@visitout WHERE VISIT_ID=@visitid"
                                                                Dim Cmd = New SqlClient.SqlCommand(updsql, newconn)
                                                                ' The stored VISIT_OUT is the computed due time, not
                                                                ' the moment of the check.
                                                                Cmd.Parameters.AddWithValue("@visitout", Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddMinutes(CType(cquan, Integer)))
                                                                Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                                Cmd.ExecuteNonQuery()
                                                                newconn.Close()
                                                            End If
                                                            End Using
                                                            ' The refresh happens after the update is committed
                                                            ' and newconn is disposed.
                                                            PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                            obj.Button9.Visible = True
                                                            obj.Button56.Visible = False
                                                        Else
                                                            obj.Button9.Visible = False
                                                            obj.Button56.Visible = True
                                                        End If
                                                    ElseIf cunit.Trim = "Hours" Then
                                                        ' Example: cin 08:15 with CQUAN "2" is due at 10:15
                                                        ' and is stored as 10:15.
                                                        If Convert.ToDateTime(Date.Now.ToString) > Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddHours(CType(cquan, Integer)) Then
                                                            Dim newconn As SqlClient.SqlConnection
                                                            newconn = New SqlClient.SqlConnection
                                                            Using newconn
                                                            newconn.ConnectionString = constr
                                                            newconn.Open()
                                                            If newconn.State = ConnectionState.Open Then
                                                                Dim updsql As String = "Update [" & catalog & "].[dbo].[TBL_VISIT_HISTORY] Set VISIT_OUT=@visitout WHERE VISIT_ID=@visitid"
                                                                Dim Cmd = New SqlClient.SqlCommand(updsql, newconn)
                                                                Cmd.Parameters.AddWithValue("@visitout", Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddHours(CType(cquan, Integer)))
                                                                Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                                Cmd.ExecuteNonQuery()
                                                                newconn.Close()
                                                            End If
                                                            End Using
                                                            PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                            obj.Button9.Visible = True
                                                            obj.Button56.Visible = False
                                                        Else
                                                            obj.Button9.Visible = False
                                                            obj.Button56.Visible = True
                                                        End If
                                                    ElseIf cunit.Trim = "Seconds" Then
                                                        ' Seconds work the same way as in the file branch,
                                                        ' and any other unit string changes nothing.
                                                        If Convert.ToDateTime(Date.Now.ToString) > Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddSeconds(CType(cquan, Integer)) Then
                                                            Dim newconn As SqlClient.SqlConnection
                                                            newconn = New SqlClient.SqlConnection
                                                            Using newconn
                                                            newconn.ConnectionString = constr
                                                            newconn.Open()
                                                            If newconn.State = ConnectionState.Open Then
                                                                Dim updsql As String = "Update [" & catalog & "].[dbo].[TBL_VISIT_HISTORY] Set VISIT_OUT=@visitout WHERE VISIT_ID=@visitid"
                                                                Dim Cmd = New SqlClient.SqlCommand(updsql, newconn)
                                                                Cmd.Parameters.AddWithValue("@visitout", Convert.ToDateTime(Convert.ToDateTime(cin).ToString).AddSeconds(CType(cquan, Integer)))
                                                                Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                                Cmd.ExecuteNonQuery()
                                                                newconn.Close()
                                                            End If
                                                            End Using
                                                            PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                            obj.Button9.Visible = True
                                                            obj.Button56.Visible = False
                                                        Else
                                                            obj.Button9.Visible = False
                                                            obj.Button56.Visible = True
                                                        End If
                                                    End If
                                                ElseIf boption = 2 Then
                                                    Dim ctime As String = chkReader("CHKTIME2").ToString.Trim
                                                    ' This follows the same cut-off rule as the file
                                                    ' branch: a visit from an earlier day closes at the
                                                    ' first cut-off after its check-in.
                                                    If Date.Today > Convert.ToDateTime(cin).Date AndAlso Date.Now > CutoffOf(cin, ctime) Then
                                                        ' The stored value is the same cut-off moment that
                                                        ' the condition above compared against.
                                                        Dim [cdate] As Date = CutoffOf(cin, ctime)
                                                        Dim newconn As SqlClient.SqlConnection
                                                        newconn = New SqlClient.SqlConnection
                                                        Using newconn
                                                        newconn.ConnectionString = constr
                                                        newconn.Open()
                                                        If newconn.State = ConnectionState.Open Then
                                                            Dim updsql As String = "Update [" & catalog & "].[dbo].[TBL_VISIT_HISTORY] Set VISIT_OUT=@visitout WHERE VISIT_ID=@visitid"
                                                            Dim Cmd = New SqlClient.SqlCommand(updsql, newconn)
                                                            Cmd.Parameters.AddWithValue("@visitout", [cdate])
                                                            Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                            Cmd.ExecuteNonQuery()
                                                            newconn.Close()
                                                        End If
                                                        End Using
                                                        PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                        obj.Button9.Visible = True
                                                        obj.Button56.Visible = False
                                                    Else
                                                        ' Only the times of day are compared here, with
                                                        ' seconds dropped, exactly as in the file branch.
                                                        If Convert.ToDateTime(Date.Now.ToShortTimeString) > Convert.ToDateTime(ctime) Then
                                                            ' Only a check-in earlier in the day than the
                                                            ' cut-off is closed, and it gets the cut-off on its
                                                            ' own day. A later check-in leaves the buttons
                                                            ' unchanged for this row.
                                                            If Convert.ToDateTime(Convert.ToDateTime(cin).ToShortTimeString) < Convert.ToDateTime(ctime) Then
                                                                Dim [cdate] As Date = CutoffOf(cin, ctime)
                                                                Dim newconn As SqlClient.SqlConnection
                                                                newconn = New SqlClient.SqlConnection
                                                                Using newconn
                                                                newconn.ConnectionString = constr
                                                                newconn.Open()
                                                                If newconn.State = ConnectionState.Open Then
                                                                    Dim updsql As String = "Update [" & catalog & "].[dbo].[TBL_VISIT_HISTORY] Set VISIT_OUT=@visitout WHERE VISIT_ID=@visitid"
                                                                    Dim Cmd = New SqlClient.SqlCommand(updsql, newconn)
                                                                    Cmd.Parameters.AddWithValue("@visitout", [cdate])
                                                                    Cmd.Parameters.AddWithValue("@visitid", visitid)
                                                                    Cmd.ExecuteNonQuery()
                                                                    newconn.Close()
                                                                End If
                                                                End Using
                                                                PopulateCheckinInfo(obj.txtID.Text.Trim, obj)
                                                                obj.Button9.Visible = True
                                                                obj.Button56.Visible = False
                                                            End If
                                                        Else
                                                            ' The cut-off time has not passed yet today, so the
                                                            ' visit stays open.
                                                            obj.Button9.Visible = False
                                                            obj.Button56.Visible = True
                                                        End If
                                                    End If
                                                ElseIf boption = 3 Then
                                                    ' Options 3 and 0 keep the visit open. Other values
                                                    ' change nothing for this row.
                                                    obj.Button9.Visible = False
                                                    obj.Button56.Visible = True
                                                ElseIf boption = 0 Then
                                                    obj.Button9.Visible = False
                                                    obj.Button56.Visible = True
                                                End If
                                            Loop
                                        End If
                                        ' The reader is closed before conn is closed, whether or
                                        ' not any rule rows were read.
                                        chkReader.Close()
                                    Else
                                        ' The visit already carries a VISIT_OUT.
                                        obj.Button9.Visible = True
                                        obj.Button56.Visible = False
                                    End If
                                Else
                                    ' No visit row was found, or it had no VISIT_IN.
                                    obj.Button9.Visible = True
                                    obj.Button56.Visible = False
                                End If
                                ' This close is reached only without an exception; after one, the
                                ' Using block closes the connection.
                                conn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch : End Try
    End Sub

    ''' <summary>
    ''' The cut-off ctime that closes a visit checked in at cin: on the check-in day, or on the
    ''' next day for a visit begun after the cut-off.
    ''' </summary>
    Private Function CutoffOf(ByVal cin As String, ByVal ctime As String) As Date
        ' The check-in date is joined to the cut-off's time of day. The date that
        ' Convert.ToDateTime supplies for the time-only ctime is discarded through TimeOfDay.
        ' Either string failing to parse throws to the caller's Catch.
        Dim cutoff As Date = Convert.ToDateTime(cin).Date + Convert.ToDateTime(ctime).TimeOfDay
        ' The test is strictly less-than, so a check-in exactly at 18:00 with an 18:00 cut-off
        ' keeps that same day. Example: a check-in at 19:00 gives 18:00 that day, which is
        ' earlier, so the result moves to 18:00 on the next day.
        If cutoff < Convert.ToDateTime(cin) Then cutoff = cutoff.AddDays(1)
        ' The result is never earlier than the check-in and at most one day after its date.
        Return cutoff
    End Function
End Module
