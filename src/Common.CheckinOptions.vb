' Reads per-user check-in and check-out option flags from a database, then either returns one flag
' or copies the flags into a Main form's checkboxes. The database kind and location come from
' application settings passed through Transform. Every method follows the same path. It transforms
' dtkey and takes the Access branch on "A" or the SQL Server branch on "S". It builds a connection
' string from further settings and selects the TBL_CHECK_IN or TBL_CHECK_OUT rows whose WNAME
' equals the module's wname, or "Admin" when wname is blank. Any exception, such as a failed Open,
' a missing column or a null flag, is swallowed and becomes False or stops further checkbox
' updates, and only AutoCheckout also stores its result in the shared ACheckOut field.
Imports System.Drawing.Printing
Imports Newtonsoft.Json

Imports DirectShowLib
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports RawInput_dll

Partial Module Common
    
    ''' <summary>
    ''' Returns the SWIPE flag of the TBL_CHECK_OUT row for the current wname and mirrors it into
    ''' ACheckOut. The result is False when dtkey is empty, when it transforms to anything but "A"
    ''' or "S", when the path setting is blank, when no row matches, or when anything throws.
    ''' </summary>
    Public Function AutoCheckout() As Boolean
        Try
            ' ret starts False, so every path that never reaches a reader, such as an unrecognised
            ' backend code, returns False.
            Dim ret As Boolean = False
            ' dtkey picks the backend; the Transform result is trimmed before comparison, so
            ' surrounding spaces do not change the choice.
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim dbsetting As String = Transform(My.Settings.dtkey, "123")
                If (dbsetting.Trim = "A") Then
                    ' In the Access branch dpkey holds the database file path; a blank setting
                    ' leaves dbsetting empty, so no connection is attempted and ret stays False.
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        dbsetting = Transform(My.Settings.dpkey, "123")
                    Else
                        dbsetting = ""
                    End If
                    If dbsetting.Trim.Length > 0 Then
                        Using conn_ As New System.Data.OleDb.OleDbConnection
                        ' The path is wrapped in double quotes inside the ACE OLE DB connection
                        ' string so spaces or semicolons in it stay part of one value; if the ACE
                        ' 12.0 provider is absent, Open throws and the Catch returns False.
                        conn_.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbsetting & """;Persist Security Info=False;"
                        conn_.Open()
                        If conn_.State = ConnectionState.Open Then
                            ' Rows are keyed by user name; an empty or whitespace-only wname falls
                            ' back to the "Admin" row. If wname is Nothing, Trim throws and the
                            ' Catch returns False.
                            Dim wh As String = "Admin"
                            If wname.Trim.Length > 0 Then wh = wname
                            ' OLE DB binds positional ? markers in the order parameters are added,
                            ' so the "@wname" name given below is only a label.
                            Dim sql As String = "SELECT * FROM TBL_CHECK_OUT WHERE WNAME=?"
                            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, conn_)
                            cmd.Parameters.AddWithValue("@wname", wh)
                            Dim reader As System.Data.OleDb.OleDbDataReader
                            reader = cmd.ExecuteReader
                            If reader.HasRows = True Then
                                ' Each row overwrites ret, so with several matching rows the last
                                ' one read decides: SWIPE True then False gives False. Without
                                ' ORDER BY the read order is left to the database.
                                While reader.Read
                                    ' Convert.ToBoolean throws on a DBNull SWIPE value, which
                                    ' jumps to the Catch and returns False regardless of rows
                                    ' already read.
                                    If Convert.ToBoolean(reader("SWIPE")) = True Then
                                        ret = True
                                    Else
                                        ret = False
                                    End If
                                End While
                            End If
                            ' The reader is closed before the connection; if anything above
                            ' throws, Using still disposes the connection on the way to the Catch.
                            reader.Close()
                            conn_.Close()
                        End If
                        End Using
                    End If
                ElseIf dbsetting.Trim = "S" Then
                    ' In the SQL Server branch dpkey is used as the server for Data Source rather
                    ' than as a file path.
                    dbsetting = Transform(My.Settings.dpkey, "123")
                    If dbsetting.Trim.Length > 0 Then
                        Dim cn As SqlClient.SqlConnection
                        Dim strCon As String
                        Dim catalog As String = ""
                        ' dsvr gives the database name, used both as Initial Catalog and as the
                        ' first part of the three-part table name in the query below.
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            catalog = Transform(My.Settings.dsvr, "123")
                        Else
                            catalog = ""
                        End If
                        Dim uid As String = ""
                        Dim pwd As String = ""

                        ' daun selects authentication: only a Transform result of exactly "yes"
                        ' uses Windows integrated security. Any other non-blank value, and a blank
                        ' daun, both fall through to a SQL login built from dun and dpwd.
                        If My.Settings.daun.Trim.Length > 0 Then
                            If Transform(My.Settings.daun, "123") = "yes" Then
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";Integrated Security=SSPI"
                            Else
                                ' A blank dun or dpwd leaves User ID or Password empty in the
                                ' string instead of omitting the key.
                                If My.Settings.dun.Trim.Length > 0 Then
                                    uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                            End If
                        Else
                            ' With daun blank, the login string is built exactly as in the
                            ' non-"yes" case above, so both paths behave the same for the same dun
                            ' and dpwd.
                            If My.Settings.dun.Trim.Length > 0 Then
                                uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                        End If
                        If strCon.Trim.Length > 0 Then
                            cn = New SqlClient.SqlConnection(strCon)
                            ' Using disposes the connection even when Open or the query throws;
                            ' the exception still reaches the Catch.
                            Using cn
                            cn.Open()
                            If cn.State = ConnectionState.Open Then
                                Dim wh As String = "Admin"
                                If wname.Trim.Length > 0 Then wh = wname
                                ' The catalog is bracket-quoted with each "]" doubled, so a
                                ' database named My]Db gives [My]]Db].[dbo].[TBL_CHECK_OUT]. The
                                ' user name goes through the named @wname parameter that SqlClient
                                ' matches by name.
                                Dim sql As String = "SELECT * FROM [" & catalog.Replace("]", "]]") & "].[dbo].[TBL_CHECK_OUT] WHERE WNAME=@wname"
                                Dim cmd As New SqlClient.SqlCommand(sql, cn)
                                cmd.Parameters.AddWithValue("@wname", wh)
                                Dim reader As SqlClient.SqlDataReader
                                reader = cmd.ExecuteReader
                                If reader.HasRows = True Then
                                    ' Same last-row-wins rule as the Access branch; a DBNull SWIPE
                                    ' throws into the Catch.
                                    While reader.Read
                                        If Convert.ToBoolean(reader("SWIPE")) = True Then
                                            ret = True
                                        Else
                                            ret = False
                                        End If
                                    End While
                                End If
                                reader.Close()
                                cn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If

            ' ACheckOut is written on both exits, False from the Catch, so a failed lookup also
            ' clears an earlier True.
            ACheckOut = ret
            Return ret
        Catch ex As Exception
            ACheckOut = False
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the SOUND flag of the TBL_CHECK_IN row matching wname, or "Admin" when wname is
    ''' blank. Backend selection, connection building and False-on-failure work as in AutoCheckout,
    ''' but no shared field is updated.
    ''' </summary>
    Public Function PlayCheckinSound() As Boolean
        Try
            Dim ret As Boolean = False
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim dbsetting As String = Transform(My.Settings.dtkey, "123")
                ' Only "A" and "S" lead to a query; any other transformed dtkey returns False.
                If (dbsetting.Trim = "A") Then
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        dbsetting = Transform(My.Settings.dpkey, "123")
                    Else
                        dbsetting = ""
                    End If
                    If dbsetting.Trim.Length > 0 Then
                        Using conn_ As New System.Data.OleDb.OleDbConnection
                        conn_.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbsetting & """;Persist Security Info=False;"
                        conn_.Open()
                        If conn_.State = ConnectionState.Open Then
                            Dim wh As String = "Admin"
                            If wname.Trim.Length > 0 Then wh = wname
                            ' This method reads the check-in table, while PlayCheckoutSound reads
                            ' the same SOUND column from TBL_CHECK_OUT.
                            Dim sql As String = "SELECT * FROM TBL_CHECK_IN WHERE WNAME=?"
                            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, conn_)
                            cmd.Parameters.AddWithValue("@wname", wh)
                            Dim reader As System.Data.OleDb.OleDbDataReader
                            reader = cmd.ExecuteReader
                            If reader.HasRows = True Then
                                ' The last matching row read sets ret; a DBNull SOUND throws and
                                ' the Catch returns False.
                                While reader.Read
                                    If Convert.ToBoolean(reader("SOUND")) = True Then
                                        ret = True
                                    Else
                                        ret = False
                                    End If
                                End While
                            End If
                            reader.Close()
                            conn_.Close()
                        End If
                        End Using
                    End If
                ElseIf dbsetting.Trim = "S" Then
                    ' dpkey names the SQL Server instance here; dsvr below names the database.
                    dbsetting = Transform(My.Settings.dpkey, "123")
                    If dbsetting.Trim.Length > 0 Then
                        Dim cn As SqlClient.SqlConnection
                        Dim strCon As String
                        Dim catalog As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            catalog = Transform(My.Settings.dsvr, "123")
                        Else
                            catalog = ""
                        End If
                        Dim uid As String = ""
                        Dim pwd As String = ""

                        ' Integrated security is used only when daun transforms to exactly "yes";
                        ' otherwise dun and dpwd form a SQL login, with empty values when those
                        ' settings are blank.
                        If My.Settings.daun.Trim.Length > 0 Then
                            If Transform(My.Settings.daun, "123") = "yes" Then
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then
                                    uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then
                                uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                        End If
                        If strCon.Trim.Length > 0 Then
                            cn = New SqlClient.SqlConnection(strCon)
                            Using cn
                            cn.Open()
                            If cn.State = ConnectionState.Open Then
                                Dim wh As String = "Admin"
                                If wname.Trim.Length > 0 Then wh = wname
                                ' Doubling "]" keeps the catalog inside its brackets in the
                                ' three-part table name.
                                Dim sql As String = "SELECT * FROM [" & catalog.Replace("]", "]]") & "].[dbo].[TBL_CHECK_IN] WHERE WNAME=@wname"
                                Dim cmd As New SqlClient.SqlCommand(sql, cn)
                                cmd.Parameters.AddWithValue("@wname", wh)
                                Dim reader As SqlClient.SqlDataReader
                                reader = cmd.ExecuteReader
                                If reader.HasRows = True Then
                                    While reader.Read
                                        ' Last row wins here too, so duplicate WNAME rows with
                                        ' differing SOUND values give whichever row the server
                                        ' returns last.
                                        If Convert.ToBoolean(reader("SOUND")) = True Then
                                            ret = True
                                        Else
                                            ret = False
                                        End If
                                    End While
                                End If
                                reader.Close()
                                cn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
            ' The flag reaches the caller only through this return value.
            Return ret
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads SOUND from TBL_CHECK_OUT, the table whose SWIPE column AutoCheckout reads, so both
    ''' check-out options come from the same per-user row. The result is False on no row, blank
    ''' settings, an unknown backend code or any exception.
    ''' </summary>
    Public Function PlayCheckoutSound() As Boolean
        Try
            Dim ret As Boolean = False
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim dbsetting As String = Transform(My.Settings.dtkey, "123")
                ' Same dispatch: "A" opens an Access file named by dpkey, and "S" connects to SQL
                ' Server.
                If (dbsetting.Trim = "A") Then
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        dbsetting = Transform(My.Settings.dpkey, "123")
                    Else
                        dbsetting = ""
                    End If
                    If dbsetting.Trim.Length > 0 Then
                        Using conn_ As New System.Data.OleDb.OleDbConnection
                        conn_.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbsetting & """;Persist Security Info=False;"
                        conn_.Open()
                        If conn_.State = ConnectionState.Open Then
                            Dim wh As String = "Admin"
                            If wname.Trim.Length > 0 Then wh = wname
                            ' Check-out table, unlike PlayCheckinSound, which reads TBL_CHECK_IN.
                            Dim sql As String = "SELECT * FROM TBL_CHECK_OUT WHERE WNAME=?"
                            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, conn_)
                            cmd.Parameters.AddWithValue("@wname", wh)
                            Dim reader As System.Data.OleDb.OleDbDataReader
                            reader = cmd.ExecuteReader
                            If reader.HasRows = True Then
                                While reader.Read
                                    ' A DBNull SOUND makes Convert.ToBoolean throw, which the
                                    ' Catch turns into False.
                                    If Convert.ToBoolean(reader("SOUND")) = True Then
                                        ret = True
                                    Else
                                        ret = False
                                    End If
                                End While
                            End If
                            reader.Close()
                            conn_.Close()
                        End If
                        End Using
                    End If
                ElseIf dbsetting.Trim = "S" Then
                    dbsetting = Transform(My.Settings.dpkey, "123")
                    If dbsetting.Trim.Length > 0 Then
                        Dim cn As SqlClient.SqlConnection
                        Dim strCon As String
                        Dim catalog As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            catalog = Transform(My.Settings.dsvr, "123")
                        Else
                            catalog = ""
                        End If
                        Dim uid As String = ""
                        Dim pwd As String = ""

                        ' Same authentication rule as the other methods: only "yes" selects SSPI,
                        ' and anything else builds User ID and Password from dun and dpwd.
                        If My.Settings.daun.Trim.Length > 0 Then
                            If Transform(My.Settings.daun, "123") = "yes" Then
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then
                                    uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then
                                uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                        End If
                        If strCon.Trim.Length > 0 Then
                            cn = New SqlClient.SqlConnection(strCon)
                            Using cn
                            cn.Open()
                            If cn.State = ConnectionState.Open Then
                                Dim wh As String = "Admin"
                                If wname.Trim.Length > 0 Then wh = wname
                                ' Same bracket escaping of the catalog as elsewhere; WNAME is
                                ' bound through @wname.
                                Dim sql As String = "SELECT * FROM [" & catalog.Replace("]", "]]") & "].[dbo].[TBL_CHECK_OUT] WHERE WNAME=@wname"
                                Dim cmd As New SqlClient.SqlCommand(sql, cn)
                                cmd.Parameters.AddWithValue("@wname", wh)
                                Dim reader As SqlClient.SqlDataReader
                                reader = cmd.ExecuteReader
                                If reader.HasRows = True Then
                                    While reader.Read
                                        ' Each row overwrites ret, so the last row read is
                                        ' returned.
                                        If Convert.ToBoolean(reader("SOUND")) = True Then
                                            ret = True
                                        Else
                                            ret = False
                                        End If
                                    End While
                                End If
                                reader.Close()
                                cn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
            ' ACheckOut is not touched here, so its value still reflects the last AutoCheckout
            ' call.
            Return ret
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Loads the four check-in options for wname from TBL_CHECK_IN into the given Main form: SOUND
    ''' into CheckBox18, the print flag into CheckBox14, SWIPE into CheckBox16 and SCAN into
    ''' CheckBox27. It returns nothing and swallows every exception, so a caller cannot tell a
    ''' failed load from one that found no row. In both cases boxes not yet assigned keep their
    ''' previous state.
    ''' </summary>
    Public Sub RetrieveCheckinDefaults(obj As Main)
        Try
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim dbsetting As String = Transform(My.Settings.dtkey, "123")
                ' An unrecognised backend code or a blank path leaves every checkbox as it was.
                If (dbsetting.Trim = "A") Then
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        dbsetting = Transform(My.Settings.dpkey, "123")
                    Else
                        dbsetting = ""
                    End If
                    If dbsetting.Trim.Length > 0 Then
                        Using conn_ As New System.Data.OleDb.OleDbConnection
                        conn_.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbsetting & """;Persist Security Info=False;"
                        conn_.Open()
                        If conn_.State = ConnectionState.Open Then
                            Dim wh As String = "Admin"
                            If wname.Trim.Length > 0 Then wh = wname
                            ' The same wname-or-"Admin" key as the flag methods, so the form shows
                            ' the row those methods read.
                            Dim sql As String = "SELECT * FROM TBL_CHECK_IN WHERE WNAME=?"
                            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, conn_)
                            cmd.Parameters.AddWithValue("@wname", wh)
                            Dim reader As System.Data.OleDb.OleDbDataReader
                            reader = cmd.ExecuteReader
                            If reader.HasRows = True Then
                                ' Each matching row overwrites all four checkboxes, so the form
                                ' ends up showing the last row read; no rows leaves them
                                ' unchanged.
                                While reader.Read
                                    ' The assignments run in order, so a DBNull in a later column
                                    ' throws after earlier boxes were set. A row with SOUND True
                                    ' and PRINT null checks CheckBox18 and leaves the other three
                                    ' at their previous values.
                                    obj.CheckBox18.Checked = Convert.ToBoolean(reader("SOUND")) ' SOUND
                                    ' The Access schema is read through a column named PRINT,
                                    ' while the SQL Server branch reads PRINT_B. A table lacking
                                    ' the expected name makes the reader lookup throw and stops
                                    ' the load at this assignment.
                                    obj.CheckBox14.Checked = Convert.ToBoolean(reader("PRINT")) ' PRINT
                                    obj.CheckBox16.Checked = Convert.ToBoolean(reader("SWIPE")) ' SWIPE
                                    obj.CheckBox27.Checked = Convert.ToBoolean(reader("SCAN")) ' SCAN
                                End While
                            End If
                            reader.Close()
                            conn_.Close()
                        End If
                        End Using
                    End If
                ElseIf dbsetting.Trim = "S" Then
                    ' In this branch dpkey is the SQL Server instance rather than a file path.
                    dbsetting = Transform(My.Settings.dpkey, "123")
                    If dbsetting.Trim.Length > 0 Then
                        Dim cn As SqlClient.SqlConnection
                        Dim strCon As String
                        Dim catalog As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            catalog = Transform(My.Settings.dsvr, "123")
                        Else
                            catalog = ""
                        End If
                        Dim uid As String = ""
                        Dim pwd As String = ""

                        ' Only a transformed daun of exactly "yes" selects integrated security;
                        ' otherwise a SQL login string is built.
                        If My.Settings.daun.Trim.Length > 0 Then
                            If Transform(My.Settings.daun, "123") = "yes" Then
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then
                                    uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then
                                uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                        End If
                        If strCon.Trim.Length > 0 Then
                            cn = New SqlClient.SqlConnection(strCon)
                            Using cn
                            cn.Open()
                            If cn.State = ConnectionState.Open Then
                                Dim wh As String = "Admin"
                                If wname.Trim.Length > 0 Then wh = wname
                                ' Bracket-quoted catalog with "]" doubled, and WNAME bound by
                                ' name.
                                Dim sql As String = "SELECT * FROM [" & catalog.Replace("]", "]]") & "].[dbo].[TBL_CHECK_IN] WHERE WNAME=@wname"
                                Dim cmd As New SqlClient.SqlCommand(sql, cn)
                                cmd.Parameters.AddWithValue("@wname", wh)
                                Dim reader As SqlClient.SqlDataReader
                                reader = cmd.ExecuteReader
                                If reader.HasRows = True Then
                                    While reader.Read
                                        obj.CheckBox18.Checked = Convert.ToBoolean(reader("SOUND"))
                                        ' Here the print flag comes from PRINT_B rather than
                                        ' PRINT, so each backend's TBL_CHECK_IN must keep its own
                                        ' column name for this assignment to succeed.
                                        obj.CheckBox14.Checked = Convert.ToBoolean(reader("PRINT_B"))
                                        obj.CheckBox16.Checked = Convert.ToBoolean(reader("SWIPE"))
                                        obj.CheckBox27.Checked = Convert.ToBoolean(reader("SCAN"))
                                    End While
                                End If
                                reader.Close()
                                cn.Close()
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
    ''' Returns True when at least one TBL_CHECK_IN row exists for wname, or "Admin" when wname is
    ''' blank. It reads no columns, so it answers whether RetrieveCheckinDefaults would find a row
    ''' with the same settings. Unknown backends, blank settings and exceptions all return False.
    ''' </summary>
    Public Function QueryCheckinDefaults() As Boolean
        Try
            Dim ret As Boolean = False
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim dbsetting As String = Transform(My.Settings.dtkey, "123")
                ' Same "A"/"S" dispatch as the other methods.
                If (dbsetting.Trim = "A") Then
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        dbsetting = Transform(My.Settings.dpkey, "123")
                    Else
                        dbsetting = ""
                    End If
                    If dbsetting.Trim.Length > 0 Then
                        Using conn_ As New System.Data.OleDb.OleDbConnection
                        conn_.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & dbsetting & """;Persist Security Info=False;"
                        conn_.Open()
                        If conn_.State = ConnectionState.Open Then
                            Dim wh As String = "Admin"
                            If wname.Trim.Length > 0 Then wh = wname
                            Dim sql As String = "SELECT * FROM TBL_CHECK_IN WHERE WNAME=?"
                            Dim cmd As New System.Data.OleDb.OleDbCommand(sql, conn_)
                            cmd.Parameters.AddWithValue("@wname", wh)
                            Dim reader As System.Data.OleDb.OleDbDataReader
                            reader = cmd.ExecuteReader
                            ' HasRows alone decides the result, so a matching row whose flags are
                            ' all null still gives True, whereas the other methods would throw on
                            ' it.
                            If reader.HasRows = True Then
                                ret = True
                            End If
                            reader.Close()
                            conn_.Close()
                        End If
                        End Using
                    End If
                ElseIf dbsetting.Trim = "S" Then
                    ' dpkey is the server name passed as Data Source in this branch.
                    dbsetting = Transform(My.Settings.dpkey, "123")
                    If dbsetting.Trim.Length > 0 Then
                        Dim cn As SqlClient.SqlConnection
                        Dim strCon As String
                        Dim catalog As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            catalog = Transform(My.Settings.dsvr, "123")
                        Else
                            catalog = ""
                        End If
                        Dim uid As String = ""
                        Dim pwd As String = ""

                        ' daun, dun and dpwd build the connection string exactly as in the other
                        ' methods, so a setting that works for one works for all.
                        If My.Settings.daun.Trim.Length > 0 Then
                            If Transform(My.Settings.daun, "123") = "yes" Then
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then
                                    uid = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    pwd = Transform(My.Settings.dpwd, "123")
                                End If
                                strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then
                                uid = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                pwd = Transform(My.Settings.dpwd, "123")
                            End If
                            strCon = "Data Source=" & dbsetting & ";Initial Catalog=" & catalog & ";User ID=" & uid & ";Password=" & pwd
                        End If
                        If strCon.Trim.Length > 0 Then
                            cn = New SqlClient.SqlConnection(strCon)
                            Using cn
                            cn.Open()
                            If cn.State = ConnectionState.Open Then
                                Dim wh As String = "Admin"
                                If wname.Trim.Length > 0 Then wh = wname
                                ' The catalog is quoted the same way as in
                                ' RetrieveCheckinDefaults, so both methods query the same table.
                                Dim sql As String = "SELECT * FROM [" & catalog.Replace("]", "]]") & "].[dbo].[TBL_CHECK_IN] WHERE WNAME=@wname"
                                Dim cmd As New SqlClient.SqlCommand(sql, cn)
                                cmd.Parameters.AddWithValue("@wname", wh)
                                Dim reader As SqlClient.SqlDataReader
                                reader = cmd.ExecuteReader
                                ' Only the existence of a row matters here; the row count and
                                ' column values are ignored.
                                If reader.HasRows = True Then
                                    ret = True
                                End If
                                reader.Close()
                                cn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
            ' False here means no matching row or no usable connection; the Catch below also gives
            ' False, so the two cannot be told apart.
            Return ret
        Catch ex As Exception
            Return False
        End Try
    End Function
    
End Module
