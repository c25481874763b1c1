Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Module Common

    ''' <summary>
    ''' Opens the database that dtkey selects: "A" the Access file named by dpkey, "S" the SQL
    ''' Server named by dpkey with the catalog dsvr, which also comes back in tblpre as the
    ''' prefix of the table names. Returns Nothing for any other dtkey or empty settings.
    ''' </summary>
    Private Function OpenTrackConnection(ByRef tblpre As String) As DbConnection
        tblpre = ""
        If String.IsNullOrEmpty(My.Settings.dtkey) Then Return Nothing
        Dim db_platform = Transform(My.Settings.dtkey, "123")
        If db_platform.Trim = "A" Then
            Dim db_access As String = ""
            If My.Settings.dpkey.Trim.Length > 0 Then db_access = Transform(My.Settings.dpkey, "123")
            If db_access.Trim.Length = 0 Then Return Nothing
            Dim dbcon = New OleDbConnection
            dbcon.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & ControlChars.Quote & db_access & ControlChars.Quote & ";Persist Security Info=False;"
            dbcon.Open()
            Return dbcon
        ElseIf db_platform.Trim = "S" Then
            Dim db_server As String = Transform(My.Settings.dpkey, "123")
            If db_server.Trim.Length = 0 Then Return Nothing
            Dim db_catalog As String = ""
            If My.Settings.dsvr.Trim.Length > 0 Then db_catalog = Transform(My.Settings.dsvr, "123")
            Dim db_user As String = ""
            Dim db_pass As String = ""
            Dim str_sqlcon As String
            If My.Settings.daun.Trim.Length > 0 AndAlso Transform(My.Settings.daun, "123") = "yes" Then
                str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";Integrated Security=SSPI"
            Else
                If My.Settings.dun.Trim.Length > 0 Then db_user = Transform(My.Settings.dun, "123")
                If My.Settings.dpwd.Trim.Length > 0 Then db_pass = Transform(My.Settings.dpwd, "123")
                str_sqlcon = "Data Source=" & db_server & ";Initial Catalog=" & db_catalog & ";User ID=" & db_user & ";Password=" & db_pass
            End If
            Dim dbcon = New SqlConnection(str_sqlcon)
            dbcon.Open()
            tblpre = "[" & db_catalog.Replace("]", "]]") & "].[dbo]."
            Return dbcon
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the rows of a query into a table. Returns Nothing when nothing matches, as
    ''' SearchTrackById does.
    ''' </summary>
    Private Function QueryTable(ByVal dbcon As DbConnection, ByVal dbcmd As DbCommand) As DataTable
        Dim dbrdr As DbDataReader = dbcmd.ExecuteReader()
        Dim dbtbl As DataTable = Nothing
        If dbrdr.HasRows Then
            dbtbl = New DataTable
            dbtbl.Load(dbrdr)
        End If
        dbrdr.Close()
        dbcon.Close()
        Return dbtbl
    End Function

    ''' <summary>
    ''' Returns the TBL_WORKSTATION rows, or Nothing when they cannot be read.
    ''' </summary>
    Public Function QueryWorkstation() As DataTable
        Try
            Dim tblpre As String = ""
            Dim dbcon As DbConnection = OpenTrackConnection(tblpre)
            If dbcon Is Nothing Then Return Nothing
            Dim dbcmd As DbCommand = dbcon.CreateCommand()
            dbcmd.CommandText = "SELECT * FROM " & tblpre & "TBL_WORKSTATION"
            Dim dbtbl As DataTable = QueryTable(dbcon, dbcmd)
            If dbtbl Is Nothing Then dbtbl = New DataTable
            Return dbtbl
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the members whose AUX_ID is auxid, or when auxid is blank, whose last and first
    ''' names match, and their DOB too where dob is filled. Nothing when none matches or on any
    ''' failure.
    ''' </summary>
    Public Function SearchTrack(ByVal auxid As String, ByVal lname As String, ByVal fname As String, ByVal dob As String) As DataTable
        Try
            Dim tblpre As String = ""
            Dim dbcon As DbConnection = OpenTrackConnection(tblpre)
            If dbcon Is Nothing Then Return Nothing
            Dim dbcmd As DbCommand = dbcon.CreateCommand()
            If auxid.Trim.Length > 0 Then
                dbcmd.CommandText = "SELECT * FROM " & tblpre & "TBL_MEMBERS WHERE AUX_ID=@AUX_ID"
                AddTrackParameter(dbcmd, "@AUX_ID", auxid.Trim)
            Else
                dbcmd.CommandText = "SELECT * FROM " & tblpre & "TBL_MEMBERS WHERE LNAME=@LNAME AND FNAME=@FNAME"
                AddTrackParameter(dbcmd, "@LNAME", lname.Trim)
                AddTrackParameter(dbcmd, "@FNAME", fname.Trim)
                If dob.Trim.Length > 0 And dob.Trim <> "/  /" Then
                    dbcmd.CommandText &= " AND DOB=@DOB"
                    AddTrackParameter(dbcmd, "@DOB", Convert.ToDateTime(dob.Trim))
                End If
            End If
            Return QueryTable(dbcon, dbcmd)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Check-in adds a TBL_VISIT_HISTORY row for the member shown on obj, with VISIT_IN now,
    ''' CUSTOM_1 and CUSTOM_2 from ComboBox3 and ComboBox4 and oNotes as the note. Check-out
    ''' sets VISIT_OUT of the visit visitid to now. Returns True when a row was written.
    ''' </summary>
    Public Function SaveVisit(ByVal obj As Main, ByVal checkin As Boolean) As Boolean
        Try
            Dim tblpre As String = ""
            Dim dbcon As DbConnection = OpenTrackConnection(tblpre)
            If dbcon Is Nothing Then Return False
            Dim dbcmd As DbCommand = dbcon.CreateCommand()
            If checkin Then
                dbcmd.CommandText = "INSERT INTO " & tblpre & "TBL_VISIT_HISTORY (MEMBER_ID,VISIT_IN,CUSTOM_1,CUSTOM_2,VISIT_NOTE) VALUES (@MEMBER_ID,@VISIT_IN,@CUSTOM_1,@CUSTOM_2,@VISIT_NOTE)"
                AddTrackParameter(dbcmd, "@MEMBER_ID", CInt(obj.txtID.Text.Trim))
                AddTrackParameter(dbcmd, "@VISIT_IN", Date.Now)
                AddTrackParameter(dbcmd, "@CUSTOM_1", obj.ComboBox3.Text)
                AddTrackParameter(dbcmd, "@CUSTOM_2", obj.ComboBox4.Text)
                AddTrackParameter(dbcmd, "@VISIT_NOTE", oNotes)
            Else
                dbcmd.CommandText = "UPDATE " & tblpre & "TBL_VISIT_HISTORY SET VISIT_OUT=@VISIT_OUT WHERE VISIT_ID=@VISIT_ID"
                AddTrackParameter(dbcmd, "@VISIT_OUT", Date.Now)
                AddTrackParameter(dbcmd, "@VISIT_ID", CInt(visitid))
            End If
            Dim n As Integer = dbcmd.ExecuteNonQuery()
            dbcon.Close()
            Return n > 0
        Catch
            Return False
        End Try
    End Function

End Module
