' Drives the check-in panel of the Main form from one of two database back ends, chosen by the
' transformed dtkey setting. "A" opens an OLE DB file source named by dpkey, and "S" opens a SQL
' Server connection built from dpkey, dsvr, daun, dun and dpwd. AdjustTrackDisplay shows or hides
' controls for the current user from TBL_TRACK_DISPLAY, and PopulateCheckinInfo fills the visit
' history and the shared visitid from TBL_VISIT_HISTORY. DetermineExpDate sets the status label
' and the expiry box, reading TBL_DEFAULTS for active members. OkayToCheckin then reads the label
' DetermineExpDate wrote and the override box whose visibility AdjustTrackDisplay controls, and
' leaves its reason in oNotes. Each database method catches every exception and returns quietly,
' so a failure leaves the form in whatever state it had reached.
Imports System.Data.OleDb
Imports System.Data.SqlClient


Partial Module Common



    ''' <summary>
    ''' Holds the VISIT_ID of the member's newest visit, as set by PopulateCheckinInfo. It is empty
    ''' when the member has no visits.
    ''' </summary>
    Public visitid As String = ""
    ''' <summary>
    ''' Reason text left by OkayToCheckin. It is cleared for an active member and set when a
    ''' restricted member is let in through CheckBox1. The paths that return False leave it
    ''' unchanged, so it only describes the current member after a True result.
    ''' </summary>
    Public oNotes As String = ""


    ''' <summary>
    ''' Applies the current user's TBL_TRACK_DISPLAY row to the form. A true flag hides its control:
    ''' PRINT (PRINT_B on SQL Server) hides Button8, OVERRIDE hides CheckBox1, HELP hides Button47,
    ''' and AUX_ID hides Label125 and TextBox40. A true PROFILE disables Button1 instead of hiding
    ''' it, and a false flag shows or enables the control. Controls are touched only when a matching
    ''' row is read, so with no match they keep their current state.
    ''' </summary>
    Public Sub AdjustTrackDisplay(ByVal obj As Main)
        Try
            ' An empty dtkey means no back end is configured, and the method does nothing.
            If Not (String.IsNullOrEmpty(My.Settings.dtkey)) Then
                ' The transformed dtkey picks the back end; only "A" and "S" are handled, and any
                ' other value leaves the form unchanged.
                Dim myDB As String = Transform(My.Settings.dtkey, "123")

                If (myDB.Trim() = "A") Then
                    ' For the file back end the transformed dpkey is the data source path; a blank
                    ' dpkey leaves myDB empty and skips the query.
                    If (My.Settings.dpkey.Trim().Length > 0) Then
                        myDB = Transform(My.Settings.dpkey, "123")
                    Else
                        myDB = ""
                    End If

                    If (myDB.Trim().Length > 0) Then
                        Dim MyConnection2 As System.Data.OleDb.OleDbConnection
                        ' The path is wrapped in double quotes so that a path containing spaces or
                        ' semicolons stays one value in the connection string.
                        MyConnection2 = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & myDB & """;Persist Security Info=False;")
                        ' Using disposes the connection even when an exception jumps to the outer
                        ' Catch.
                        Using MyConnection2
                        MyConnection2.Open()
                        Dim oUser As String

                        If (MyConnection2.State = ConnectionState.Open) Then

                            ' The user name falls back to Admin when wname is blank;
                            ' DetermineExpDate uses the same rule.
                            oUser = "Admin"
                            If (wname.Trim.Length > 0) Then
                                oUser = wname
                            End If
                            Dim MyCommand2 As OleDbCommand
                            Dim MyReader2 As OleDbDataReader
                            ' ALIKE treats % as a wildcard, so this returns every WNAME that
                            ' starts with the user name, and the loop below keeps only exact
                            ' matches.
                            Dim sSql As String = "SELECT * FROM TBL_TRACK_DISPLAY WHERE WNAME ALIKE ?"
                            MyCommand2 = New OleDbCommand(sSql, MyConnection2)
                            ' OLE DB binds parameters by position to the ?, so the name given here
                            ' is not matched against the SQL text.
                            MyCommand2.Parameters.AddWithValue("@wname", oUser & "%")
                            MyReader2 = MyCommand2.ExecuteReader()
                            If MyReader2.HasRows Then
                                While MyReader2.Read()
                                    ' Only the part of WNAME before the literal marker is compared
                                    ' with the user name. Example: for user Ann the query also
                                    ' returns Anne, whose part is Anne, so that row is skipped; a
                                    ' row holding Ann, then the marker, then more text matches.
                                    ' When several rows match, the last one read decides the
                                    ' controls.
                                    If (Convert.ToString(MyReader2.Item("WNAME")).Split(New String() {"ZBYCK"}, System.StringSplitOptions.None)(0).Trim = oUser.Trim) Then
                                        If (Convert.ToBoolean(MyReader2.Item("PRINT"))) Then
                                            obj.Button8.Visible = False
                                        Else
                                            obj.Button8.Visible = True
                                        End If

                                        If (Convert.ToBoolean(MyReader2.Item("OVERRIDE"))) Then
                                            obj.CheckBox1.Visible = False
                                        Else
                                            obj.CheckBox1.Visible = True
                                        End If

                                        If (Convert.ToBoolean(MyReader2.Item("HELP"))) Then
                                            obj.Button47.Visible = False
                                        Else
                                            obj.Button47.Visible = True
                                        End If

                                        If (Convert.ToBoolean(MyReader2.Item("AUX_ID"))) Then
                                            obj.Label125.Visible = False
                                            obj.TextBox40.Visible = False
                                        Else
                                            obj.Label125.Visible = True
                                            obj.TextBox40.Visible = True
                                        End If

                                        ' PROFILE works the other way from the flags above: it
                                        ' leaves Button1 visible and only turns its Enabled state.
                                        If (Convert.ToBoolean(MyReader2.Item("PROFILE"))) Then
                                            obj.Button1.Enabled = False
                                        Else
                                            obj.Button1.Enabled = True
                                        End If
                                    End If
                                End While
                            End If
                            MyReader2.Close()
                            MyConnection2.Close()
                        End If
                        End Using
                    End If

                ElseIf (myDB.Trim() = "S") Then
                    ' Here the transformed dpkey is the SQL Server Data Source, and the
                    ' transformed dsvr below is the Initial Catalog.
                    myDB = Transform(My.Settings.dpkey, "123")

                    If (myDB.Trim.Length > 0) Then
                        Dim mystring As String
                        Dim MyConnection3 As SqlConnection
                        Dim sCatalog As String
                        Dim sUser As String
                        Dim sPass As String

                        sCatalog = ""
                        ' The catalog from dsvr also qualifies the table name in the query, so a
                        ' blank dsvr leaves both empty.
                        If (My.Settings.dsvr.Trim.Length > 0) Then
                            sCatalog = Transform(My.Settings.dsvr, "123")
                        Else
                            sCatalog = ""
                        End If

                        sUser = ""
                        sPass = ""

                        If (My.Settings.daun.Trim.Length > 0) Then
                            ' Integrated security is used only when the transformed daun is
                            ' exactly yes. Any other non-blank value, and a blank daun, both fall
                            ' back to the user ID and password from dun and dpwd, each left empty
                            ' when its setting is blank.
                            If (Transform(My.Settings.daun, "123") = "yes") Then
                                mystring = "Data Source=" & myDB & ";Initial Catalog=" & sCatalog & ";" & "Integrated Security=SSPI"
                            Else
                                If (My.Settings.dun.Trim.Length > 0) Then
                                    sUser = Transform(My.Settings.dun, "123")
                                End If
                                If (My.Settings.dpwd.Trim.Length > 0) Then
                                    sPass = Transform(My.Settings.dpwd, "123")
                                End If

                                mystring = "Data Source=" & myDB & ";Initial Catalog=" & sCatalog & ";User ID=" + sUser + ";Password=" + sPass
                            End If
                        Else
                            ' A blank daun takes the same login path as a daun that is not yes.
                            If (My.Settings.dun.Trim.Length > 0) Then
                                sUser = Transform(My.Settings.dun, "123")
                            End If
                            If (My.Settings.dpwd.Trim.Length > 0) Then
                                sPass = Transform(My.Settings.dpwd, "123")
                            End If

                            mystring = "Data Source=" & myDB & ";Initial Catalog=" & sCatalog & ";User ID=" + sUser + ";Password=" + sPass
                        End If


                        If (mystring.Trim.Length > 0) Then


                            Dim MyCommand3 As SqlCommand
                            Dim MyReader3 As SqlDataReader
                            Dim mySQL3 As String
                            Dim oUser As String

                            MyConnection3 = New SqlConnection(mystring)
                            Using MyConnection3
                            MyConnection3.Open()

                            If (MyConnection3.State = ConnectionState.Open) Then

                                oUser = "Admin"
                                If (wname.Trim.Length > 0) Then
                                    oUser = wname
                                End If
                                ' SQL Server LIKE also reads % as a wildcard, so the same prefix
                                ' fetch and exact check apply as in the file branch.
                                mySQL3 = "SELECT * FROM [" & sCatalog & "].[dbo].[TBL_TRACK_DISPLAY] WHERE WNAME LIKE @wname"
                                MyCommand3 = New SqlCommand(mySQL3, MyConnection3)
                                ' SqlClient binds parameters by name, so @wname here must match
                                ' the name in the SQL text.
                                MyCommand3.Parameters.AddWithValue("@wname", oUser & "%")
                                MyReader3 = MyCommand3.ExecuteReader()
                                If MyReader3.HasRows Then
                                    While MyReader3.Read()
                                        If (Convert.ToString(MyReader3.Item("WNAME")).Split(New String() {"ZBYCK"}, System.StringSplitOptions.None)(0).Trim = oUser.Trim) Then
                                            ' The SQL Server table names this column PRINT_B,
                                            ' whereas the file table uses PRINT; the other four
                                            ' flag columns have the same names in both tables.
                                            If (Convert.ToBoolean(MyReader3.Item("PRINT_B"))) Then
                                                obj.Button8.Visible = False
                                            Else
                                                obj.Button8.Visible = True
                                            End If

                                            If (Convert.ToBoolean(MyReader3.Item("OVERRIDE"))) Then
                                                obj.CheckBox1.Visible = False
                                            Else
                                                obj.CheckBox1.Visible = True
                                            End If

                                            If (Convert.ToBoolean(MyReader3.Item("HELP"))) Then
                                                obj.Button47.Visible = False
                                            Else
                                                obj.Button47.Visible = True
                                            End If

                                            If (Convert.ToBoolean(MyReader3.Item("AUX_ID"))) Then
                                                obj.Label125.Visible = False
                                                obj.TextBox40.Visible = False
                                            Else
                                                obj.Label125.Visible = True
                                                obj.TextBox40.Visible = True
                                            End If

                                            If (Convert.ToBoolean(MyReader3.Item("PROFILE"))) Then
                                                obj.Button1.Enabled = False
                                            Else
                                                obj.Button1.Enabled = True
                                            End If
                                        End If
                                    End While
                                End If
                                ' The reader is closed before the connection; the Using block
                                ' disposes the connection as well.
                                MyReader3.Close()
                                MyConnection3.Close()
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
    ''' Decides from the status label whether a check-in may go ahead. The label is compared trimmed
    ''' and lower-cased, so ACTIVE as written by DetermineExpDate matches. Active always passes.
    ''' Restricted passes only while CheckBox1 is checked, and AdjustTrackDisplay may hide that box
    ''' for the user. Inactive and any other text fail.
    ''' </summary>
    Public Function OkayToCheckin(ByVal obj As Main) As Boolean
        If (obj.Label5.Text.Trim.ToLower = "active") Then
            oNotes = ""
            Return True
        ElseIf (obj.Label5.Text.Trim.ToLower = "restricted") Then
            ' Only a restricted member can be overridden; CheckBox1 is not consulted for any other
            ' status.
            If (obj.CheckBox1.Checked) Then
                oNotes = "Overriden to checkin user."
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads member id's visit history, newest VISIT_ID first, into RichTextBox2 and treats the
    ''' newest row as the current visit. That row's VISIT_ID goes into visitid, and its custom
    ''' fields go into ComboBox3 and ComboBox4. Whether it has a check-out time decides which of
    ''' Button9 and Button56 is shown.
    ''' </summary>
    Public Sub PopulateCheckinInfo(ByVal id As String, ByVal obj As Main)
        Try

            If Not (String.IsNullOrEmpty(My.Settings.dtkey)) Then
                Dim myDB As String = Transform(My.Settings.dtkey, "123")

                If (myDB.Trim() = "A") Then
                    If (My.Settings.dpkey.Trim().Length > 0) Then
                        myDB = Transform(My.Settings.dpkey, "123")
                    Else
                        myDB = ""
                    End If

                    If (myDB.Trim().Length > 0) Then
                        Dim MyConnection2 As System.Data.OleDb.OleDbConnection
                        MyConnection2 = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & myDB & """;Persist Security Info=False;")
                        Using MyConnection2
                        MyConnection2.Open()

                        If (MyConnection2.State = ConnectionState.Open) Then
                            Dim MyCommand2 As OleDbCommand
                            Dim MyReader2 As OleDbDataReader
                            ' Ordering by VISIT_ID descending makes the first row read the newest
                            ' visit, which the oIndex test below relies on.
                            Dim sSql As String = "SELECT * FROM TBL_VISIT_HISTORY WHERE MEMBER_ID=? ORDER BY VISIT_ID DESC"
                            MyCommand2 = New OleDbCommand(sSql, MyConnection2)
                            MyCommand2.Parameters.AddWithValue("@id", id)
                            MyReader2 = MyCommand2.ExecuteReader()
                            ' With no visits for this id, RichTextBox2 and visitid are cleared,
                            ' and the two buttons keep what they showed before.
                            If MyReader2.HasRows Then
                                ' oIndex records whether the first row has been handled; only that
                                ' row sets visitid, the combos and the buttons.
                                Dim oIndex As Integer = 0
                                Dim oContent As String = ""
                                While MyReader2.Read()
                                    If (oIndex = 0) Then
                                        ' visitid is taken before the date conversions, so it is
                                        ' set even when the row's VISIT_IN cannot be read.
                                        visitid = MyReader2.Item("VISIT_ID").ToString.Trim
                                        oIndex = 1
                                        Try
                                            ' Each row becomes one line. It holds the check-in
                                            ' time in brackets, then the check-out time in
                                            ' brackets when present, then CUSTOM_1, CUSTOM_2 and
                                            ' VISIT_NOTE, each prefixed by a comma and left out
                                            ' when blank. Example: a check-in, no check-out,
                                            ' CUSTOM_1 X, a blank CUSTOM_2 and the note late give
                                            ' the check-in in brackets followed by ,X,late and a
                                            ' line break.
                                            oContent = oContent & "[" & Convert.ToDateTime(MyReader2.Item("VISIT_IN")).ToString & "]"
                                            Try
                                                ' A null or unreadable VISIT_OUT makes
                                                ' Convert.ToDateTime throw, and that is the test for
                                                ' an open visit. An open visit shows Button9 and
                                                ' hides Button56; a closed visit does the reverse.
                                                oContent = oContent & "[" & Convert.ToDateTime(MyReader2.Item("VISIT_OUT")).ToString & "]"
                                                obj.Button9.Visible = False
                                                obj.Button56.Visible = True
                                            Catch
                                                obj.Button9.Visible = True
                                                obj.Button56.Visible = False
                                            End Try

                                            ' The combos take the raw trimmed values, even blank
                                            ' ones, so a newest visit without custom values clears
                                            ' them.
                                            obj.ComboBox3.Text = MyReader2.Item("CUSTOM_1").ToString.Trim
                                            obj.ComboBox4.Text = MyReader2.Item("CUSTOM_2").ToString.Trim

                                            If (MyReader2.Item("CUSTOM_1").ToString.Trim.Length > 0) Then
                                                oContent = oContent & "," & MyReader2.Item("CUSTOM_1").ToString.Trim
                                            End If
                                            If (MyReader2.Item("CUSTOM_2").ToString.Trim.Length > 0) Then
                                                oContent = oContent & "," & MyReader2.Item("CUSTOM_2").ToString.Trim
                                            End If
                                            If (MyReader2.Item("VISIT_NOTE").ToString.Trim.Length > 0) Then
                                                oContent = oContent & "," & MyReader2.Item("VISIT_NOTE").ToString.Trim
                                            End If
                                            oContent = oContent & vbCrLf
                                        Catch
                                            ' When the newest row's VISIT_IN cannot be read, that
                                            ' row adds no line and the combos are not set. The
                                            ' buttons are then set as for a closed visit.
                                            obj.Button9.Visible = False
                                            obj.Button56.Visible = True
                                        End Try
                                    Else
                                        Try
                                            ' Older rows use the same line format but touch no
                                            ' controls. A missing check-out is simply left out,
                                            ' and a row whose VISIT_IN cannot be read adds
                                            ' nothing.
                                            oContent = oContent & "[" & Convert.ToDateTime(MyReader2.Item("VISIT_IN")).ToString & "]"
                                            Try
                                                oContent = oContent & "[" & Convert.ToDateTime(MyReader2.Item("VISIT_OUT")).ToString & "]"
                                            Catch
                                            End Try

                                            If (MyReader2.Item("CUSTOM_1").ToString.Trim.Length > 0) Then
                                                oContent = oContent & "," & MyReader2.Item("CUSTOM_1").ToString.Trim
                                            End If
                                            If (MyReader2.Item("CUSTOM_2").ToString.Trim.Length > 0) Then
                                                oContent = oContent & "," & MyReader2.Item("CUSTOM_2").ToString.Trim
                                            End If
                                            If (MyReader2.Item("VISIT_NOTE").ToString.Trim.Length > 0) Then
                                                oContent = oContent & "," & MyReader2.Item("VISIT_NOTE").ToString.Trim
                                            End If

                                            oContent = oContent & vbCrLf
                                        Catch
                                        End Try
                                    End If
                                End While
                                ' The history is written once after the loop, replacing whatever
                                ' the box held before.
                                obj.RichTextBox2.Text = oContent
                            Else
                                obj.RichTextBox2.Text = ""
                                visitid = ""
                            End If
                            MyReader2.Close()
                            MyConnection2.Close()
                        End If
                        End Using
                    End If

                ElseIf (myDB.Trim() = "S") Then
                    ' The SQL Server branch follows the file branch step for step; only the
                    ' connection and the parameter binding differ.
                    myDB = Transform(My.Settings.dpkey, "123")

                    If (myDB.Trim.Length > 0) Then
                        Dim mystring As String
                        Dim sCatalog As String
                        Dim sUser As String
                        Dim sPass As String

                        sCatalog = ""
                        If (My.Settings.dsvr.Trim.Length > 0) Then
                            sCatalog = Transform(My.Settings.dsvr, "123")
                        Else
                            sCatalog = ""
                        End If

                        sUser = ""
                        sPass = ""

                        If (My.Settings.daun.Trim.Length > 0) Then
                            If (Transform(My.Settings.daun, "123") = "yes") Then
                                mystring = "Data Source=" & myDB & ";Initial Catalog=" & sCatalog & ";" & "Integrated Security=SSPI"
                            Else
                                If (My.Settings.dun.Trim.Length > 0) Then
                                    sUser = Transform(My.Settings.dun, "123")
                                End If
                                If (My.Settings.dpwd.Trim.Length > 0) Then
                                    sPass = Transform(My.Settings.dpwd, "123")
                                End If

                                mystring = "Data Source=" & myDB & ";Initial Catalog=" & sCatalog & ";User ID=" + sUser + ";Password=" + sPass
                            End If
                        Else
                            If (My.Settings.dun.Trim.Length > 0) Then
                                sUser = Transform(My.Settings.dun, "123")
                            End If
                            If (My.Settings.dpwd.Trim.Length > 0) Then
                                sPass = Transform(My.Settings.dpwd, "123")
                            End If

                            mystring = "Data Source=" & myDB & ";Initial Catalog=" & sCatalog & ";User ID=" + sUser + ";Password=" + sPass
                        End If


                        If (mystring.Trim.Length > 0) Then
                            Dim MyCommand3 As SqlCommand
                            Dim MyReader3 As SqlDataReader
                            Dim mySQL3 As String

                            Dim MyConnection4 As SqlConnection
                            MyConnection4 = New SqlConnection(mystring)
                            Using MyConnection4
                            MyConnection4.Open()

                            If (MyConnection4.State = ConnectionState.Open) Then
                                ' The same query as the file branch, with the table qualified by
                                ' the dsvr catalog and @id bound by name.
                                mySQL3 = "SELECT * FROM [" & sCatalog & "].[dbo].[TBL_VISIT_HISTORY] WHERE MEMBER_ID=@id ORDER BY VISIT_ID DESC"
                                MyCommand3 = New SqlCommand(mySQL3, MyConnection4)
                                MyCommand3.Parameters.AddWithValue("@id", id)
                                MyReader3 = MyCommand3.ExecuteReader()
                                If MyReader3.HasRows Then
                                    Dim oIndex As Integer = 0
                                    Dim oContent As String = ""
                                    While MyReader3.Read()
                                        If (oIndex = 0) Then
                                            ' The first-row handling matches the file branch:
                                            ' visitid comes first, then the open-visit test on
                                            ' VISIT_OUT sets the buttons.
                                            visitid = MyReader3.Item("VISIT_ID").ToString.Trim
                                            oIndex = 1
                                            Try
                                                oContent = oContent & "[" & Convert.ToDateTime(MyReader3.Item("VISIT_IN")).ToString & "]"
                                                Try
                                                    oContent = oContent & "[" & Convert.ToDateTime(MyReader3.Item("VISIT_OUT")).ToString & "]"
                                                    obj.Button9.Visible = False
                                                    obj.Button56.Visible = True
                                                Catch
                                                    obj.Button9.Visible = True
                                                    obj.Button56.Visible = False
                                                End Try

                                                obj.ComboBox3.Text = MyReader3.Item("CUSTOM_1").ToString.Trim
                                                obj.ComboBox4.Text = MyReader3.Item("CUSTOM_2").ToString.Trim

                                                If (MyReader3.Item("CUSTOM_1").ToString.Trim.Length > 0) Then
                                                    oContent = oContent & "," & MyReader3.Item("CUSTOM_1").ToString.Trim
                                                End If
                                                If (MyReader3.Item("CUSTOM_2").ToString.Trim.Length > 0) Then
                                                    oContent = oContent & "," & MyReader3.Item("CUSTOM_2").ToString.Trim
                                                End If
                                                If (MyReader3.Item("VISIT_NOTE").ToString.Trim.Length > 0) Then
                                                    oContent = oContent & "," & MyReader3.Item("VISIT_NOTE").ToString.Trim
                                                End If
                                                oContent = oContent & vbCrLf
                                            Catch
                                                obj.Button9.Visible = False
                                                obj.Button56.Visible = True
                                            End Try
                                        Else
                                            Try
                                                oContent = oContent & "[" & Convert.ToDateTime(MyReader3.Item("VISIT_IN")).ToString & "]"
                                                Try
                                                    oContent = oContent & "[" & Convert.ToDateTime(MyReader3.Item("VISIT_OUT")).ToString & "]"
                                                Catch
                                                End Try

                                                If (MyReader3.Item("CUSTOM_1").ToString.Trim.Length > 0) Then
                                                    oContent = oContent & "," & MyReader3.Item("CUSTOM_1").ToString.Trim
                                                End If
                                                If (MyReader3.Item("CUSTOM_2").ToString.Trim.Length > 0) Then
                                                    oContent = oContent & "," & MyReader3.Item("CUSTOM_2").ToString.Trim
                                                End If
                                                If (MyReader3.Item("VISIT_NOTE").ToString.Trim.Length > 0) Then
                                                    oContent = oContent & "," & MyReader3.Item("VISIT_NOTE").ToString.Trim
                                                End If

                                                oContent = oContent & vbCrLf
                                            Catch
                                            End Try
                                        End If
                                    End While
                                    ' As in the file branch, the collected lines replace the box
                                    ' contents in one assignment.
                                    obj.RichTextBox2.Text = oContent
                                Else
                                    obj.RichTextBox2.Text = ""
                                    visitid = ""
                                End If
                                MyReader3.Close()
                                MyConnection4.Close()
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
    ''' Sets the member status display and the expiry date in MaskedTextBox2. Flag 1 applies the
    ''' status chosen in ComboBox10: Active takes the expiry from the user's TBL_DEFAULTS row,
    ''' Restricted keeps the current expiry, and Inactive sets it to yesterday. Restricted and
    ''' Inactive also call UpdateTrack. Flag 2 checks the expiry already in the box and moves a
    ''' member who is not restricted to Inactive once that date has been reached; any other flag
    ''' does nothing.
    ''' </summary>
    Public Sub DetermineExpDate(ByVal obj As Main, ByVal flag As Byte)
        Try


            If (flag = 1) Then
                ' ComboBox10 is compared with the three exact status names; any other text changes
                ' nothing.
                If (obj.ComboBox10.Text = "Active") Then
                    obj.Label5.Text = "ACTIVE"
                    obj.Label5.ForeColor = Color.RoyalBlue
                    ' An active member hides RedBox; only the Restricted and Inactive states set
                    ' its colour.
                    obj.RedBox.Visible = False

                    If Not (String.IsNullOrEmpty(My.Settings.dtkey)) Then
                        Dim myDB As String = Transform(My.Settings.dtkey, "123")

                        If (myDB.Trim() = "A") Then
                            If (My.Settings.dpkey.Trim().Length > 0) Then
                                myDB = Transform(My.Settings.dpkey, "123")
                            Else
                                myDB = ""
                            End If

                            If (myDB.Trim().Length > 0) Then
                                Dim MyConnection2 As System.Data.OleDb.OleDbConnection
                                MyConnection2 = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & myDB & """;Persist Security Info=False;")
                                Using MyConnection2
                                MyConnection2.Open()
                                Dim oUser As String

                                If (MyConnection2.State = ConnectionState.Open) Then


                                    oUser = "Admin"
                                    If (wname.Trim.Length > 0) Then
                                        oUser = wname
                                    End If

                                    Dim MyCommand2 As OleDbCommand
                                    Dim MyReader2 As OleDbDataReader
                                    ' TBL_DEFAULTS is matched on the exact user name, not on the
                                    ' prefix fetch that AdjustTrackDisplay uses.
                                    Dim sSql As String = "SELECT * FROM TBL_DEFAULTS WHERE WNAME=?"
                                    MyCommand2 = New OleDbCommand(sSql, MyConnection2)
                                    MyCommand2.Parameters.AddWithValue("@wname", oUser)
                                    MyReader2 = MyCommand2.ExecuteReader()
                                    If MyReader2.HasRows Then
                                        While MyReader2.Read()
                                            Dim flag2 As Integer
                                            ' B_OPTION picks the rule: 1 adds CUNIT months to now,
                                            ' 2 and 3 both take the stored EXPDATE, 4 adds CUNIT
                                            ' days, and any other number gives today. Example:
                                            ' option 1 with CUNIT 12 gives the same day one year
                                            ' ahead, and AddMonths moves a 31st to the last day of
                                            ' a shorter month. A non-numeric B_OPTION or CUNIT
                                            ' throws and ends the method through the outer Catch.
                                            flag2 = CInt(MyReader2.Item("B_OPTION").ToString())
                                            If (flag2 = 1) Then
                                                Dim oDateTime As DateTime = DateTime.Now
                                                Dim oValue As Integer = CInt(MyReader2.Item("CUNIT").ToString.Trim())
                                                oDateTime = oDateTime.AddMonths(oValue)
                                                ' The date is written month first, which is the
                                                ' order the flag 2 check reads it back in.
                                                obj.MaskedTextBox2.Text = Convert.ToDateTime(oDateTime).ToString("MM/dd/yyyy")
                                            ElseIf (flag2 = 2) Then
                                                ' EXPDATE is parsed from its string form using the
                                                ' current culture.
                                                obj.MaskedTextBox2.Text = Convert.ToDateTime(MyReader2.Item("EXPDATE").ToString.Trim()).ToString("MM/dd/yyyy")
                                            ElseIf (flag2 = 3) Then
                                                obj.MaskedTextBox2.Text = Convert.ToDateTime(MyReader2.Item("EXPDATE").ToString.Trim()).ToString("MM/dd/yyyy")
                                            ElseIf (flag2 = 4) Then
                                                Dim oDateTime As DateTime = DateTime.Now
                                                Dim oValue As Integer = CInt(MyReader2.Item("CUNIT").ToString.Trim())
                                                oDateTime = oDateTime.AddDays(oValue)
                                                obj.MaskedTextBox2.Text = Convert.ToDateTime(oDateTime).ToString("MM/dd/yyyy")
                                            Else
                                                obj.MaskedTextBox2.Text = DateTime.Now.ToString("MM/dd/yyyy")
                                            End If
                                        End While
                                    End If

                                    ' With several rows for the user, the last row read sets the
                                    ' box; with none, the box keeps its earlier text.
                                    MyReader2.Close()
                                    MyConnection2.Close()

                                End If
                                End Using

                            End If
                        ElseIf (myDB.Trim() = "S") Then
                            myDB = Transform(My.Settings.dpkey, "123")

                            If (myDB.Trim.Length > 0) Then
                                Dim mystring As String
                                Dim sCatalog As String
                                Dim sUser As String
                                Dim sPass As String

                                sCatalog = ""
                                If (My.Settings.dsvr.Trim.Length > 0) Then
                                    sCatalog = Transform(My.Settings.dsvr, "123")
                                Else
                                    sCatalog = ""
                                End If

                                sUser = ""
                                sPass = ""

                                If (My.Settings.daun.Trim.Length > 0) Then
                                    If (Transform(My.Settings.daun, "123") = "yes") Then
                                        mystring = "Data Source=" & myDB & ";Initial Catalog=" & sCatalog & ";" & "Integrated Security=SSPI"
                                    Else
                                        If (My.Settings.dun.Trim.Length > 0) Then
                                            sUser = Transform(My.Settings.dun, "123")
                                        End If
                                        If (My.Settings.dpwd.Trim.Length > 0) Then
                                            sPass = Transform(My.Settings.dpwd, "123")
                                        End If

                                        mystring = "Data Source=" & myDB & ";Initial Catalog=" & sCatalog & ";User ID=" + sUser + ";Password=" + sPass
                                    End If
                                Else
                                    If (My.Settings.dun.Trim.Length > 0) Then
                                        sUser = Transform(My.Settings.dun, "123")
                                    End If
                                    If (My.Settings.dpwd.Trim.Length > 0) Then
                                        sPass = Transform(My.Settings.dpwd, "123")
                                    End If

                                    mystring = "Data Source=" & myDB & ";Initial Catalog=" & sCatalog & ";User ID=" + sUser + ";Password=" + sPass
                                End If


                                If (mystring.Trim.Length > 0) Then


                                    Dim MyCommand3 As SqlCommand
                                    Dim MyReader3 As SqlDataReader
                                    Dim mySQL3 As String
                                    Dim oUser As String

                                    Dim MyConnection4 As SqlConnection
                                    MyConnection4 = New SqlConnection(mystring)
                                    Using MyConnection4
                                    MyConnection4.Open()

                                    If (MyConnection4.State = ConnectionState.Open) Then


                                        oUser = "Admin"
                                        If (wname.Trim.Length > 0) Then
                                            oUser = wname
                                        End If
                                        ' The SQL Server lookup uses the same exact match on the
                                        ' user name, bound by name as @wname.
                                        mySQL3 = "SELECT * FROM [" & sCatalog & "].[dbo].[TBL_DEFAULTS] WHERE WNAME=@wname"
                                        MyCommand3 = New SqlCommand(mySQL3, MyConnection4)
                                        MyCommand3.Parameters.AddWithValue("@wname", oUser)
                                        MyReader3 = MyCommand3.ExecuteReader()
                                        If MyReader3.HasRows Then
                                            While MyReader3.Read()
                                                Dim flag2 As Integer
                                                ' The same B_OPTION rules apply as in the file
                                                ' branch, so both back ends give the same expiry for
                                                ' the same row.
                                                flag2 = CInt(MyReader3.Item("B_OPTION").ToString())
                                                If (flag2 = 1) Then
                                                    Dim oDateTime As DateTime = DateTime.Now
                                                    Dim oValue As Integer = CInt(MyReader3.Item("CUNIT").ToString.Trim())
                                                    oDateTime = oDateTime.AddMonths(oValue)
                                                    obj.MaskedTextBox2.Text = Convert.ToDateTime(oDateTime).ToString("MM/dd/yyyy")
                                                ElseIf (flag2 = 2) Then
                                                    obj.MaskedTextBox2.Text = Convert.ToDateTime(MyReader3.Item("EXPDATE").ToString.Trim()).ToString("MM/dd/yyyy")
                                                ElseIf (flag2 = 3) Then
                                                    obj.MaskedTextBox2.Text = Convert.ToDateTime(MyReader3.Item("EXPDATE").ToString.Trim()).ToString("MM/dd/yyyy")
                                                ElseIf (flag2 = 4) Then
                                                    Dim oDateTime As DateTime = DateTime.Now
                                                    Dim oValue As Integer = CInt(MyReader3.Item("CUNIT").ToString.Trim())
                                                    oDateTime = oDateTime.AddDays(oValue)
                                                    obj.MaskedTextBox2.Text = Convert.ToDateTime(oDateTime).ToString("MM/dd/yyyy")
                                                Else
                                                    obj.MaskedTextBox2.Text = DateTime.Now.ToString("MM/dd/yyyy")
                                                End If
                                            End While
                                        End If

                                        MyReader3.Close()
                                        MyConnection4.Close()


                                    End If
                                    End Using
                                End If
                            End If
                        End If
                    End If
                ElseIf (obj.ComboBox10.Text = "Restricted") Then
                    obj.Label5.Text = "RESTRICTED"
                    obj.Label5.ForeColor = Color.Firebrick
                    obj.RedBox.BackColor = Color.Firebrick
                    obj.RedBox.Visible = True
                    ' The expiry box is left unchanged for a restricted member.
                    UpdateTrack(obj)
                ElseIf (obj.ComboBox10.Text = "Inactive") Then
                    obj.Label5.Text = "INACTIVE"
                    obj.Label5.ForeColor = Color.Pink
                    obj.RedBox.BackColor = Color.Pink
                    obj.RedBox.Visible = True

                    Dim oDateTime As DateTime = DateTime.Now
                    ' Setting the expiry to yesterday agrees with flag 2, which treats any expiry
                    ' on or before today as reached.
                    oDateTime = oDateTime.AddDays(-1)
                    obj.MaskedTextBox2.Text = Convert.ToDateTime(oDateTime).ToString("MM/dd/yyyy")

                    UpdateTrack(obj)
                End If
            ElseIf (flag = 2) Then
                ' The code treats the text /  / as an empty date mask and fills in today. Worked
                ' through: the box becomes today, oDT1 equals today, and so the member turns
                ' Inactive unless Restricted.
                If (obj.MaskedTextBox2.Text.Trim() = "/  /") Then
                    obj.MaskedTextBox2.Text = DateTime.Now.ToString("MM/dd/yyyy")
                End If

                If (obj.MaskedTextBox2.Text.Trim().Length > 0) Then
                    ' A restricted member is never moved to Inactive here, whatever the expiry.
                    If (obj.ComboBox10.Text <> "Restricted") Then
                        ' The expiry is month first, as the form writes it, in any culture. The
                        ' comparison is by day only, so an expiry equal to today already counts
                        ' as expired.
                        Dim oDT1 As Date = Convert.ToDateTime(obj.MaskedTextBox2.Text, Globalization.CultureInfo.InvariantCulture).Date
                        ' Text that cannot be parsed as a date throws, and the outer Catch leaves
                        ' the status unchanged.
                        Dim oDT2 As Date = Date.Today
                        If (oDT1 <= oDT2) Then
                            ' ComboBox10 is set as well as the label, so the status choice and the
                            ' display agree.
                            obj.ComboBox10.Text = "Inactive"
                            obj.Label5.Text = "INACTIVE"
                            obj.Label5.ForeColor = Color.Pink
                            obj.RedBox.BackColor = Color.Pink
                            obj.RedBox.Visible = True
                            ' UpdateTrack is called only when the status actually changes to
                            ' Inactive; an expiry still in the future returns without touching the
                            ' form.
                            UpdateTrack(obj)
                        End If
                    End If
                End If
            End If
        Catch
        End Try
    End Sub


End Module
