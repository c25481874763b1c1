' ReSharper disable MemberCanBeMadeStatic.Global
' ReSharper disable UnusedMember.Global
' ReSharper disable MemberCanBePrivate.Global
' ReSharper disable FunctionComplexityOverflow

Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Module Common
    ''' <summary>
    ''' Appends one numbered entry per TBL_MEMBERS column to lst. AUX_ID is forced into the first
    ''' slot as "01 - AUX_ID", and its own column and any column named misc are left out, so the
    ''' remaining columns follow in the order the database reports them. The list is not cleared
    ''' first, so each call appends again. The empty Catch swallows every failure, from missing
    ''' settings to a failed Open, and keeps whatever entries were added before it.
    ''' </summary>
    Public Sub PopulateExportFields(ByVal lst As ListBox)
        Try
            ' Nothing is added unless dtkey is set. The value Transform returns for it picks the
            ' branch: "A" uses an OLE DB connection through the ACE provider, "S" uses SqlClient,
            ' and any other result adds nothing.
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim db_platform = Transform(My.Settings.dtkey, "123")
                If db_platform.Trim = "A" Then
                    Dim db_access As String
                    ' dpkey has two roles in this module. In this branch its transformed value is
                    ' the Data Source, wrapped in double quotes so that a value containing spaces
                    ' or semicolons stays one connection-string value.
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        db_access = Transform(My.Settings.dpkey, "123")
                    Else
                        db_access = ""
                    End If
                    If db_access.Trim.Length > 0 Then
                        Dim dbcon = New OleDbConnection
                        dbcon.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & ControlChars.Quote & db_access & ControlChars.Quote & ";Persist Security Info=False;"
                        dbcon.Open()
                        If dbcon.State = ConnectionState.Open Then
                            Dim dbcmd_aux As OleDb.OleDbCommand
                            ' The reader is used only for its column metadata (FieldCount and
                            ' GetName), and no row is ever read.
                            Dim dbcmd_aux_str = "SELECT * FROM TBL_MEMBERS WHERE MEMBER_ID=-1"
                            dbcmd_aux = New OleDb.OleDbCommand(dbcmd_aux_str, dbcon)
                            Dim dbrdr_aux As OleDb.OleDbDataReader = dbcmd_aux.ExecuteReader()
                            ' AUX_ID is written only when the query exposes at least one column,
                            ' and numbering then continues at 02, padded to two digits. Example:
                            ' columns MEMBER_ID, AUX_ID, NAME, MISC give "01 - AUX_ID", "02 -
                            ' MEMBER_ID", "03 - NAME". From the hundredth entry PadLeft no longer
                            ' changes anything, so the number simply has three digits.
                            If dbrdr_aux.FieldCount > 0 Then
                                Dim n As Integer = 1
                                lst.Items.Add(n.ToString.PadLeft(2, "0"c) & " - " & "AUX_ID")
                                n += 1
                                For i As Integer = 0 To dbrdr_aux.FieldCount - 1
                                    Dim s As String = dbrdr_aux.GetName(i)
                                    ' Both tests compare trimmed, lowercased names, so "Aux_Id "
                                    ' and "MISC" are skipped as well.
                                    If (Not s.Trim.ToLower = "aux_id" And Not s.Trim.ToLower = "misc") Then
                                        lst.Items.Add(n.ToString.PadLeft(2, "0"c) & " - " & s)
                                        n += 1
                                    End If
                                Next
                            End If
                            dbrdr_aux.Close()
                            dbcon.Close()
                        End If
                    End If
                ElseIf db_platform.Trim = "S" Then
                    ' In this branch dpkey holds the server and dsvr the catalog. An empty dsvr
                    ' leaves both Initial Catalog and the bracketed database part of the query
                    ' below empty.
                    Dim db_server As String = Transform(My.Settings.dpkey, "123")
                    If db_server.Trim.Length > 0 Then
                        Dim db_catalog As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            db_catalog = Transform(My.Settings.dsvr, "123")
                        Else
                            db_catalog = ""
                        End If
                        Dim db_user As String = ""
                        Dim db_pass As String = ""
                        Dim str_sqlcon As String
                        ' There are three ways to sign in. An empty daun builds a login from dun
                        ' and dpwd. A daun that transforms to exactly "yes" (case-sensitive) uses
                        ' integrated security and ignores dun and dpwd. Any other daun value
                        ' builds the same login as the empty case. An empty dun or dpwd still
                        ' writes "User ID=" or "Password=" with no value.
                        If My.Settings.daun.Trim.Length > 0 Then
                            If Transform(My.Settings.daun, "123") = "yes" Then
                                str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then db_user = Transform(My.Settings.dun, "123")
                                If My.Settings.dpwd.Trim.Length > 0 Then db_pass = Transform(My.Settings.dpwd, "123")
                                str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";User ID=" & db_user & ";Password=" & db_pass
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then db_user = Transform(My.Settings.dun, "123")
                            If My.Settings.dpwd.Trim.Length > 0 Then db_pass = Transform(My.Settings.dpwd, "123")
                            str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";User ID=" & db_user & ";Password=" & db_pass
                        End If
                        If str_sqlcon.Trim.Length > 0 Then
                            ' The Using block disposes the connection when the block ends,
                            ' including when Open or ExecuteReader throws.
                            Using dbcon = New SqlConnection(str_sqlcon)
                            dbcon.Open()
                            If dbcon.State = ConnectionState.Open Then
                                Dim dbcmd_aux As SqlCommand
                                ' The database name is bracket-quoted with every "]" doubled, so a
                                ' catalog "a]b" becomes "[a]]b]" and the three-part name stays one
                                ' identifier.
                                Dim dbcmd_aux_str = "SELECT * FROM [" & db_catalog.Replace("]", "]]") & "].[dbo].[TBL_MEMBERS] WHERE MEMBER_ID=-1"
                                dbcmd_aux = New SqlCommand(dbcmd_aux_str, dbcon)
                                ' With CommandBehavior.KeyInfo the reader supplies column and key
                                ' metadata, which GetSchemaTable returns as one row per column
                                ' with the name in its ColumnName field.
                                Dim dbrdr_aux As SqlDataReader = dbcmd_aux.ExecuteReader(CommandBehavior.KeyInfo)
                                Dim n As Integer = 1
                                ' Unlike the OLE DB branch, AUX_ID is added here before any column
                                ' is known, so it appears even if the schema table has no rows.
                                lst.Items.Add(n.ToString.PadLeft(2, "0"c) & " - " & "AUX_ID")
                                n += 1
                                ' The schema table is taken before the reader is closed, because
                                ' GetSchemaTable cannot be called on a closed reader. As a
                                ' standalone DataTable it stays usable in the loop after the
                                ' reader and the connection are closed.
                                Dim dt_schema_aux = dbrdr_aux.GetSchemaTable
                                dbrdr_aux.Close()
                                dbcon.Close()
                                For Each myField As DataRow In dt_schema_aux.Rows
                                    Dim ColumnName As String = myField("ColumnName").ToString
                                    ' This uses the same rule as the OLE DB branch: aux_id and
                                    ' misc are skipped after trimming and lowercasing.
                                    If (Not ColumnName.Trim.ToLower = "aux_id" And Not ColumnName.Trim.ToLower = "misc") Then
                                        lst.Items.Add(n.ToString.PadLeft(2, "0"c) & " - " & ColumnName)
                                        n += 1
                                    End If
                                Next
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same platform and connection selection as PopulateExportFields, but entries are
    ''' numbered without padding ("1 - AUX_ID", "2 - ...") and more columns are hidden. Like
    ''' PopulateExportFields, it appends without clearing the list and swallows every error.
    ''' </summary>
    Public Sub PopulateMemberFields(ByVal lst As ListBox)
        Try
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim db_platform = Transform(My.Settings.dtkey, "123")
                If db_platform.Trim = "A" Then
                    Dim db_access As String
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        db_access = Transform(My.Settings.dpkey, "123")
                    Else
                        db_access = ""
                    End If
                    If db_access.Trim.Length > 0 Then
                        Dim dbcon = New OleDbConnection
                        dbcon.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & ControlChars.Quote & db_access & ControlChars.Quote & ";Persist Security Info=False;"
                        dbcon.Open()
                        If dbcon.State = ConnectionState.Open Then
                            Dim dbcmd_aux As OleDb.OleDbCommand
                            Dim dbcmd_aux_str = "SELECT * FROM TBL_MEMBERS WHERE MEMBER_ID=-1"
                            dbcmd_aux = New OleDb.OleDbCommand(dbcmd_aux_str, dbcon)
                            Dim dbrdr_aux As OleDb.OleDbDataReader = dbcmd_aux.ExecuteReader()
                            If dbrdr_aux.FieldCount > 0 Then
                                Dim n As Integer = 1
                                ' There is no PadLeft here, so the first entry reads "1 - AUX_ID"
                                ' and the tenth reads "10 - ...".
                                lst.Items.Add(n.ToString & " - " & "AUX_ID")
                                n += 1
                                For i As Integer = 0 To dbrdr_aux.FieldCount - 1
                                    Dim s As String = dbrdr_aux.GetName(i)
                                    ' FINGER_PRINT, CUSTOM_1, CUSTOM_2, EMER_PHONE and EMER_EXT
                                    ' are excluded by exact, case-sensitive comparison, while
                                    ' member_id, aux_id and misc are compared trimmed and
                                    ' lowercased. Example: a column "emer_phone" would be listed,
                                    ' but "Member_Id" would not.
                                    If (s <> "FINGER_PRINT" AndAlso
                                        s <> "CUSTOM_1" AndAlso
                                        s <> "CUSTOM_2" AndAlso
                                        s <> "EMER_PHONE" AndAlso
                                        s <> "EMER_EXT" AndAlso
                                        Not s.Trim.ToLower = "member_id" And Not s.Trim.ToLower = "aux_id" And Not s.Trim.ToLower = "misc") Then
                                        lst.Items.Add(n.ToString & " - " & s)
                                        n += 1
                                    End If
                                Next
                            End If
                            dbrdr_aux.Close()
                            dbcon.Close()
                        End If
                    End If
                ElseIf db_platform.Trim = "S" Then
                    ' The connection string is built the same way as in PopulateExportFields:
                    ' dpkey is the server, dsvr the catalog, and daun chooses integrated security
                    ' or dun/dpwd.
                    Dim db_server As String = Transform(My.Settings.dpkey, "123")
                    If db_server.Trim.Length > 0 Then
                        Dim db_catalog As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            db_catalog = Transform(My.Settings.dsvr, "123")
                        Else
                            db_catalog = ""
                        End If
                        Dim db_user As String = ""
                        Dim db_pass As String = ""
                        Dim str_sqlcon As String
                        If My.Settings.daun.Trim.Length > 0 Then
                            If Transform(My.Settings.daun, "123") = "yes" Then
                                str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";Integrated Security=SSPI"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then db_user = Transform(My.Settings.dun, "123")
                                If My.Settings.dpwd.Trim.Length > 0 Then db_pass = Transform(My.Settings.dpwd, "123")
                                str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";User ID=" & db_user & ";Password=" & db_pass
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then db_user = Transform(My.Settings.dun, "123")
                            If My.Settings.dpwd.Trim.Length > 0 Then db_pass = Transform(My.Settings.dpwd, "123")
                            str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";User ID=" & db_user & ";Password=" & db_pass
                        End If
                        If str_sqlcon.Trim.Length > 0 Then
                            Dim dbcon = New SqlConnection(str_sqlcon)
                            dbcon.Open()
                            If dbcon.State = ConnectionState.Open Then
                                Dim dbcmd_aux As SqlCommand
                                Dim dbcmd_aux_str = "SELECT * FROM [" & db_catalog.Replace("]", "]]") & "].[dbo].[TBL_MEMBERS] WHERE MEMBER_ID=-1"
                                dbcmd_aux = New SqlCommand(dbcmd_aux_str, dbcon)
                                ' KeyInfo is requested again so that GetSchemaTable below yields
                                ' one row per column.
                                Dim dbrdr_aux As SqlDataReader = dbcmd_aux.ExecuteReader(CommandBehavior.KeyInfo)
                                Dim n As Integer = 1
                                ' AUX_ID is added before the schema is read, as in the SqlClient
                                ' branch of PopulateExportFields, so it is listed even when no
                                ' column passes the filter.
                                lst.Items.Add(n.ToString & " - " & "AUX_ID")
                                n += 1
                                ' The schema is captured before the reader is closed. Its rows
                                ' stay readable after the reader and connection close on the next
                                ' two lines.
                                Dim dt_schema_aux = dbrdr_aux.GetSchemaTable
                                dbrdr_aux.Close()
                                dbcon.Close()
                                For Each myField As DataRow In dt_schema_aux.Rows
                                    Dim ColumnName As String = myField("ColumnName").ToString
                                    ' The exclusion rule here matches the OLE DB branch above,
                                    ' mixing exact and case-insensitive comparison.
                                    If (ColumnName <> "FINGER_PRINT" AndAlso
                                        ColumnName <> "CUSTOM_1" AndAlso
                                        ColumnName <> "CUSTOM_2" AndAlso
                                        ColumnName <> "EMER_PHONE" AndAlso
                                        ColumnName <> "EMER_EXT" AndAlso
                                        Not ColumnName.Trim.ToLower = "member_id" And Not ColumnName.Trim.ToLower = "aux_id" And Not ColumnName.Trim.ToLower = "misc") Then
                                        lst.Items.Add(n.ToString & " - " & ColumnName)
                                        n += 1
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when str is non-empty and every character, taken one at a time with the
    ''' one-based Mid, matches the Like pattern [0-9]. Len treats Nothing as length 0, so Nothing
    ''' and "" both give False. Examples: "0042" gives True, while "12a", " 12" and "-5" give False.
    ''' There is no length limit, so "99999999999" passes here even though Integer.Parse in
    ''' SearchTrackById rejects it as too large.
    ''' </summary>
    Public Function IsNumericID(ByVal str As String) As Boolean
        Dim str_len As Integer = Len(str)
        If str_len > 0 Then
            For i As Integer = 1 To str_len
                If Not Mid(str, i, 1) Like "[0-9]" Then
                    Return False
                End If
            Next
        Else
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True when TBL_MEMBERS has a row whose AUX_ID equals id and which belongs to a member
    ''' other than i. With the default i = -1, any matching row counts. Blank id, absent or
    ''' unrecognised platform settings, no match and any exception all give False.
    ''' </summary>
    Public Function ValidateAuxId(ByVal id As String, Optional ByVal i As Integer = -1) As Boolean

        Try

        ' The return variable starts as False, so every early exit and every branch that finds
        ' nothing returns False.
        ValidateAuxId = False

        ' A null id throws on Trim and the outer Catch turns that into False, while a
        ' whitespace-only id returns before any connection opens. A non-blank id is passed to the
        ' query untrimmed, so " A1" and "A1" are looked up as different values.
        If id.Trim.Length = 0 Then
            Exit Function
        End If

        If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
            Dim db_platform = Transform(My.Settings.dtkey, "123")
            If db_platform.Trim = "A" Then
                Dim db_access As String
                If My.Settings.dpkey.Trim.Length > 0 Then
                    db_access = Transform(My.Settings.dpkey, "123")
                Else
                    db_access = ""
                End If
                If db_access.Trim.Length > 0 Then
                    Dim dbcon = New OleDbConnection
                    dbcon.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & ControlChars.Quote & db_access & ControlChars.Quote & ";Persist Security Info=False;"
                    dbcon.Open()
                    If dbcon.State = ConnectionState.Open Then
                        Dim dbcmd_mem As OleDb.OleDbCommand
                        ' OLE DB binds "?" placeholders by position, so the name "@AUX_ID" has no
                        ' effect here. The SqlClient branch binds the same name by name.
                        Dim dbcmd_mem_str = "SELECT * FROM TBL_MEMBERS WHERE AUX_ID=?"
                        dbcmd_mem = New OleDb.OleDbCommand(dbcmd_mem_str, dbcon)
                        dbcmd_mem.Parameters.AddWithValue("@AUX_ID", id)
                        Dim dbrdr_mem As OleDb.OleDbDataReader = dbcmd_mem.ExecuteReader()
                        If dbrdr_mem.HasRows = True Then
                            ' With i = -1 any match is enough. Otherwise rows whose MEMBER_ID
                            ' equals i are ignored, so a member keeping its own aux id is not
                            ' counted. Example: id "A7" matched only by MEMBER_ID 5, with i = 5,
                            ' leaves n = 0 and returns False; matches by 5 and 9 give n = 1 and
                            ' True.
                            If i = -1 Then
                                ValidateAuxId = True
                            Else
                                Dim n = 0
                                Do While dbrdr_mem.Read()
                                    ' MEMBER_ID is read as text and then converted. A DBNull value
                                    ' becomes "", Convert.ToInt32 throws on it, and the outer
                                    ' Catch returns False.
                                    Dim member_id = dbrdr_mem.Item("MEMBER_ID").ToString
                                    If i <> Convert.ToInt32(member_id) Then
                                        n += 1
                                    End If
                                Loop
                                If n > 0 Then
                                    ValidateAuxId = True
                                End If
                            End If
                        End If
                        dbrdr_mem.Close()
                        dbcon.Close()
                    End If
                End If
            ElseIf db_platform.Trim = "S" Then
                ' The connection settings are resolved exactly as in the two methods above.
                Dim db_server As String = Transform(My.Settings.dpkey, "123")
                If db_server.Trim.Length > 0 Then
                    Dim db_catalog As String = ""
                    If My.Settings.dsvr.Trim.Length > 0 Then
                        db_catalog = Transform(My.Settings.dsvr, "123")
                    Else
                        db_catalog = ""
                    End If
                    Dim db_user As String = ""
                    Dim db_pass As String = ""
                    Dim str_sqlcon As String
                    If My.Settings.daun.Trim.Length > 0 Then
                        If Transform(My.Settings.daun, "123") = "yes" Then
                            str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";Integrated Security=SSPI"
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then db_user = Transform(My.Settings.dun, "123")
                            If My.Settings.dpwd.Trim.Length > 0 Then db_pass = Transform(My.Settings.dpwd, "123")
                            str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";User ID=" & db_user & ";Password=" & db_pass
                        End If
                    Else
                        If My.Settings.dun.Trim.Length > 0 Then db_user = Transform(My.Settings.dun, "123")
                        If My.Settings.dpwd.Trim.Length > 0 Then db_pass = Transform(My.Settings.dpwd, "123")
                        str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";User ID=" & db_user & ";Password=" & db_pass
                    End If
                    If str_sqlcon.Trim.Length > 0 Then
                        Dim dbcon = New SqlConnection(str_sqlcon)
                        dbcon.Open()
                        If dbcon.State = ConnectionState.Open Then
                            Dim dbcmd_mem As SqlCommand
                            ' This is the same lookup against the bracket-quoted catalog, with
                            ' @AUX_ID bound by name.
                            Dim dbcmd_mem_str = "SELECT * FROM [" & db_catalog.Replace("]", "]]") & "].[dbo].[TBL_MEMBERS] WHERE AUX_ID=@AUX_ID"
                            dbcmd_mem = New SqlCommand(dbcmd_mem_str, dbcon)
                            dbcmd_mem.Parameters.AddWithValue("@AUX_ID", id)
                            Dim dbrdr_mem As SqlDataReader = dbcmd_mem.ExecuteReader()
                            ' The match rules are the same as in the OLE DB branch: any row when i
                            ' is -1, otherwise at least one row whose MEMBER_ID differs from i.
                            If dbrdr_mem.HasRows = True Then
                                If i = -1 Then
                                    ValidateAuxId = True
                                Else
                                    Dim n = 0
                                    Do While dbrdr_mem.Read()
                                        Dim member_id = dbrdr_mem.Item("MEMBER_ID").ToString
                                        If i <> Convert.ToInt32(member_id) Then
                                            n += 1
                                        End If
                                    Loop
                                    If n > 0 Then
                                        ValidateAuxId = True
                                    End If
                                End If
                            End If
                            dbrdr_mem.Close()
                            dbcon.Close()
                        End If
                    End If
                End If
            End If
        End If

        Catch
        ' Any exception gives False, which a caller cannot tell apart from "no other member uses
        ' this id".
        ValidateAuxId = False
        End Try

    End Function

    ''' <summary>
    ''' Loads every TBL_MEMBERS row whose MEMBER_ID equals id, parsed as Integer, into a new
    ''' DataTable. It returns Nothing when dtkey is empty, the platform is neither "A" nor "S", the
    ''' connection is not open, no row matches, loading fails, or any exception occurs. A table is
    ''' returned only when at least one row was found and loaded.
    ''' </summary>
    Public Function SearchTrackById(ByVal id As String) As DataTable

        Try

        ' Nothing is the starting value, so any path that never assigns a table returns Nothing.
        SearchTrackById = Nothing

        If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
            Dim db_platform = Transform(My.Settings.dtkey, "123")
            If db_platform.Trim = "A" Then
                Dim db_access As String
                If My.Settings.dpkey.Trim.Length > 0 Then
                    db_access = Transform(My.Settings.dpkey, "123")
                Else
                    db_access = ""
                End If
                If db_access.Trim.Length > 0 Then
                    Dim dbcon = New OleDbConnection
                    dbcon.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & ControlChars.Quote & db_access & ControlChars.Quote & ";Persist Security Info=False;"
                    dbcon.Open()
                    If dbcon.State = ConnectionState.Open Then
                        Dim dbcmd_mem As OleDb.OleDbCommand
                        Dim dbcmd_mem_str = "SELECT * FROM TBL_MEMBERS WHERE MEMBER_ID=?"
                        dbcmd_mem = New OleDb.OleDbCommand(dbcmd_mem_str, dbcon)
                        ' Integer.Parse accepts surrounding white space and a leading sign, so "
                        ' 12 " searches for 12. Input such as "12a", "" or a value above
                        ' Integer.MaxValue throws, and the outer Catch returns Nothing.
                        dbcmd_mem.Parameters.AddWithValue("@MEMBER_ID", Integer.Parse(id))
                        Dim dbrdr_mem As OleDb.OleDbDataReader = dbcmd_mem.ExecuteReader()
                        ' HasRows is checked before loading, so a search with no match returns
                        ' Nothing rather than an empty table.
                        If dbrdr_mem.HasRows = True Then
                            Dim dbtbl_mem As New DataTable
                            Try
                                ' A failure while loading returns Nothing instead of a partly
                                ' filled table.
                                dbtbl_mem.Load(dbrdr_mem)
                                SearchTrackById = dbtbl_mem
                            Catch
                                SearchTrackById = Nothing
                            End Try
                        Else
                            SearchTrackById = Nothing
                        End If
                        dbrdr_mem.Close()
                        dbcon.Close()
                    Else
                        SearchTrackById = Nothing
                    End If
                End If
            ElseIf db_platform.Trim = "S" Then
                ' The server, catalog and sign-in mode come from dpkey, dsvr, daun, dun and dpwd,
                ' as in the methods above.
                Dim db_server As String = Transform(My.Settings.dpkey, "123")
                If db_server.Trim.Length > 0 Then
                    Dim db_catalog As String = ""
                    If My.Settings.dsvr.Trim.Length > 0 Then
                        db_catalog = Transform(My.Settings.dsvr, "123")
                    Else
                        db_catalog = ""
                    End If
                    Dim db_user As String = ""
                    Dim db_pass As String = ""
                    Dim str_sqlcon As String
                    If My.Settings.daun.Trim.Length > 0 Then
                        If Transform(My.Settings.daun, "123") = "yes" Then
                            str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";Integrated Security=SSPI"
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then db_user = Transform(My.Settings.dun, "123")
                            If My.Settings.dpwd.Trim.Length > 0 Then db_pass = Transform(My.Settings.dpwd, "123")
                            str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";User ID=" & db_user & ";Password=" & db_pass
                        End If
                    Else
                        If My.Settings.dun.Trim.Length > 0 Then db_user = Transform(My.Settings.dun, "123")
                        If My.Settings.dpwd.Trim.Length > 0 Then db_pass = Transform(My.Settings.dpwd, "123")
                        str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";User ID=" & db_user & ";Password=" & db_pass
                    End If
                    If str_sqlcon.Trim.Length > 0 Then
                        Dim dbcon = New SqlConnection(str_sqlcon)
                        dbcon.Open()
                        If dbcon.State = ConnectionState.Open Then
                            Dim dbcmd_mem As SqlCommand
                            ' The table is named through the bracket-quoted catalog, and
                            ' @MEMBER_ID is bound by name.
                            Dim dbcmd_mem_str = "SELECT * FROM [" & db_catalog.Replace("]", "]]") & "].[dbo].[TBL_MEMBERS] WHERE MEMBER_ID=@MEMBER_ID"
                            dbcmd_mem = New SqlCommand(dbcmd_mem_str, dbcon)
                            ' Parsing follows the same rules as the OLE DB branch, and a value
                            ' that fails to parse also ends in the outer Catch.
                            dbcmd_mem.Parameters.AddWithValue("@MEMBER_ID", Integer.Parse(id))
                            Dim dbrdr_mem As SqlDataReader = dbcmd_mem.ExecuteReader()
                            ' As above, no matching row gives Nothing, and a failed Load gives
                            ' Nothing as well.
                            If dbrdr_mem.HasRows = True Then
                                Dim dbtbl_mem As New DataTable
                                Try
                                    dbtbl_mem.Load(dbrdr_mem)
                                    SearchTrackById = dbtbl_mem
                                Catch
                                    SearchTrackById = Nothing
                                End Try
                            Else
                                SearchTrackById = Nothing
                            End If
                            dbrdr_mem.Close()
                            dbcon.Close()
                        Else
                            SearchTrackById = Nothing
                        End If
                    Else
                        SearchTrackById = Nothing
                    End If
                End If
            End If
        End If

        Catch
        ' Any exception, whether from settings, connection, parsing or the query, leaves the
        ' result as Nothing.
        SearchTrackById = Nothing
        End Try

    End Function
End Module
