' Inserts one new row into TBL_MEMBERS from the fields of a Main form, either into an OLE DB file
' database (platform "A") or into SQL Server (platform "S"), as chosen by the stored settings.
' AddTrack reads the settings through Transform, opens the matching connection, and builds one of
' four INSERT statements depending on which photos are present. The placeholder list comes from
' TrackValues, and AddTrackParameters fills the form values in that same order. The photo
' parameters are appended afterwards. Any exception in the process is swallowed and reported as
' False.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.IO
Partial Module Common

    ''' <summary>
    ''' Returns True only when the INSERT reports at least one affected row. A missing or
    ''' unrecognised platform setting, an empty path, a closed connection or any thrown exception
    ''' leaves the result False.
    ''' </summary>
    Public Function AddTrack(ByVal frm As Main) As Boolean
        Try
            ' Sets the default result first, so every path that never reaches ExecuteNonQuery
            ' returns False.
            AddTrack = False
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                ' Every stored connection setting is run through Transform with the same key
                ' before use. The trimmed result selects the branch: "A" for the OLE DB file, "S"
                ' for SQL Server, anything else adds nothing.
                Dim db_platform As String = Transform(My.Settings.dtkey, "123")

                If db_platform.Trim = "A" Then
                    Dim db_path As String = ""
                    ' An empty dpkey gives an empty path, which skips the insert below rather than
                    ' calling Transform on nothing.
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        db_path = Transform(My.Settings.dpkey, "123")
                    Else
                        db_path = ""
                    End If

                    If db_path.Trim.Length > 0 Then
                        Using db_con As OleDbConnection = New OleDbConnection()
                        ' Wraps the path in quotes inside the connection string, so a file path
                        ' that contains spaces or semicolons stays one Data Source value.
                        db_con.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & ControlChars.Quote & db_path & ControlChars.Quote & ";Persist Security Info=False;"
                        db_con.Open()
                        If db_con.State = ConnectionState.Open Then
                            Dim strSQL_Save As String = ""
                            Dim dv As String = ""
                            Dim dv_val As String = ","
                            ' "/  /" is what the date mask shows when nothing was typed, so the
                            ' DOB column and its placeholder are added only when the user entered
                            ' something. For example, with a DOB entered, dv is "DOB," and
                            ' TrackValues gives "...@fname,@dob,@enroll..."; without one, dv_val
                            ' is a single comma and gives "...@fname,@enroll...".
                            If frm.txtDob.Text.Trim <> "/  /" Then
                                dv = "DOB,"
                                dv_val = ",@dob,"
                            End If
                            ' Picks one of four column lists. PHOTO_1 is included when imgClient2
                            ' is visible, and PHOTO_2 when PictureBox2 holds an image. The
                            ' placeholders appended after TrackValues must follow the same order.
                            If frm.imgClient2.Visible Then
                                If frm.PictureBox2.Image Is Nothing = False Then
                                    strSQL_Save = "Insert Into TBL_MEMBERS (AUX_ID,LNAME,FNAME," & dv & "ENROLL_DATE,MEMBER_AUTH,MI,GENDER,ADDRESS1,ADDRESS2,CITY,STATE,ZIP,HOME_PHONE,ALT_PHONE,WORK_PHONE,WORK_EXT,EMER_CONTACT,CLASS,EMAIL,COMPANY_NAME,NOTES,EXP_DATE,DRIVERS_LICENSE,SOCIAL_SECURITY,CAR_MAKE,CAR_MODEL,CAR_YEAR,CAR_COLOR,CAR_LICENSE,CUSTOM_1,CUSTOM_2,BOX_1,BOX_2,LIST_1,LIST_2,COUNTRY,PHOTO_1,PHOTO_2) Values(" & TrackValues(dv_val) & ",@photo,@photo2)"
                                Else
                                    strSQL_Save = "Insert Into TBL_MEMBERS (AUX_ID,LNAME,FNAME," & dv & "ENROLL_DATE,MEMBER_AUTH,MI,GENDER,ADDRESS1,ADDRESS2,CITY,STATE,ZIP,HOME_PHONE,ALT_PHONE,WORK_PHONE,WORK_EXT,EMER_CONTACT,CLASS,EMAIL,COMPANY_NAME,NOTES,EXP_DATE,DRIVERS_LICENSE,SOCIAL_SECURITY,CAR_MAKE,CAR_MODEL,CAR_YEAR,CAR_COLOR,CAR_LICENSE,CUSTOM_1,CUSTOM_2,BOX_1,BOX_2,LIST_1,LIST_2,COUNTRY,PHOTO_1) Values(" & TrackValues(dv_val) & ",@photo)"
                                End If
                            Else
                                If frm.PictureBox2.Image Is Nothing = False Then
                                    strSQL_Save = "Insert Into TBL_MEMBERS (AUX_ID,LNAME,FNAME," & dv & "ENROLL_DATE,MEMBER_AUTH,MI,GENDER,ADDRESS1,ADDRESS2,CITY,STATE,ZIP,HOME_PHONE,ALT_PHONE,WORK_PHONE,WORK_EXT,EMER_CONTACT,CLASS,EMAIL,COMPANY_NAME,NOTES,EXP_DATE,DRIVERS_LICENSE,SOCIAL_SECURITY,CAR_MAKE,CAR_MODEL,CAR_YEAR,CAR_COLOR,CAR_LICENSE,CUSTOM_1,CUSTOM_2,BOX_1,BOX_2,LIST_1,LIST_2,COUNTRY,PHOTO_2) Values(" & TrackValues(dv_val) & ",@photo2)"
                                Else
                                    strSQL_Save = "Insert Into TBL_MEMBERS (AUX_ID,LNAME,FNAME," & dv & "ENROLL_DATE,MEMBER_AUTH,MI,GENDER,ADDRESS1,ADDRESS2,CITY,STATE,ZIP,HOME_PHONE,ALT_PHONE,WORK_PHONE,WORK_EXT,EMER_CONTACT,CLASS,EMAIL,COMPANY_NAME,NOTES,EXP_DATE,DRIVERS_LICENSE,SOCIAL_SECURITY,CAR_MAKE,CAR_MODEL,CAR_YEAR,CAR_COLOR,CAR_LICENSE,CUSTOM_1,CUSTOM_2,BOX_1,BOX_2,LIST_1,LIST_2,COUNTRY) Values(" & TrackValues(dv_val) & ")"
                                End If
                            End If
                            ' The command is not disposed here; it is only used while db_con is
                            ' open inside the Using block.
                            Dim cmd_db As OleDbCommand = New OleDbCommand(strSQL_Save, db_con)
                            ' The DOB parameter is added only when the DOB column was added to the
                            ' SQL (dv non-empty). This keeps the parameter count and order equal
                            ' to the placeholder list.
                            AddTrackParameters(cmd_db, frm, dv.Length > 0)
                            ' @photo must be added before @photo2 because OLE DB binds by
                            ' position, and the SQL lists PHOTO_1 before PHOTO_2. The conditions
                            ' here repeat the ones used to choose the SQL text, so each
                            ' placeholder gets exactly one parameter.
                            If frm.imgClient2.Visible Then
                                Dim image2 As Drawing.Image = frm.imgClient2.Image
                                Dim memoryStreamClient As MemoryStream = New MemoryStream()
                                ' Re-encodes the displayed image as JPEG whatever its source
                                ' format, and stores the resulting bytes.
                                image2.Save(memoryStreamClient, Drawing.Imaging.ImageFormat.Jpeg)
                                Dim imagedata2 As Byte() = memoryStreamClient.ToArray()
                                cmd_db.Parameters.Add("@photo", OleDbType.Binary).Value = imagedata2
                            End If
                            If frm.PictureBox2.Image Is Nothing = False Then
                                Dim image2 As Drawing.Image = frm.PictureBox2.Image
                                Dim memoryStreamClient As MemoryStream = New MemoryStream()
                                image2.Save(memoryStreamClient, Drawing.Imaging.ImageFormat.Jpeg)
                                Dim imagedata2 As Byte() = memoryStreamClient.ToArray()
                                cmd_db.Parameters.Add("@photo2", OleDbType.Binary).Value = imagedata2
                            End If

                            ' ExecuteNonQuery returns the affected row count. A single-row INSERT
                            ' that succeeds yields 1, which sets True.
                            If cmd_db.ExecuteNonQuery > 0 Then
                                AddTrack = True
                            End If
                            db_con.Close()
                        End If
                        End Using
                    End If
                ElseIf db_platform.Trim = "S" Then
                    ' Unlike the "A" branch, dpkey is transformed without first checking its
                    ' length. Here the value is used as the SQL Server Data Source (server), not
                    ' as a file path.
                    Dim db_path As String = Transform(My.Settings.dpkey, "123")
                    If db_path.Trim.Length > 0 Then
                        Dim db_svr As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            ' dsvr becomes both the Initial Catalog and the bracketed database
                            ' part of the table name in the INSERT below.
                            db_svr = Transform(My.Settings.dsvr, "123")
                        Else
                            db_svr = ""
                        End If
                        Dim db_un As String = ""
                        Dim db_pwd As String = ""

                        Dim connectionString As String
                        ' daun decides the login mode. Only a transformed value of exactly "yes"
                        ' selects Windows integrated security. Any other value, or an empty daun,
                        ' falls back to a SQL login built from dun and dpwd.
                        If My.Settings.daun.Trim.Length > 0 Then
                            Dim db_auth As String = Transform(My.Settings.daun, "123")
                            If db_auth = "yes" Then
                                connectionString = "Data Source=" & db_path & ";Initial Catalog=" & db_svr & ";Integrated Security=SSPI"
                            Else
                                ' Either credential left unset stays an empty string, so the
                                ' connection string then carries an empty User ID or Password.
                                If My.Settings.dun.Trim.Length > 0 Then db_un = Transform(My.Settings.dun, "123")
                                If My.Settings.dpwd.Trim.Length > 0 Then db_pwd = Transform(My.Settings.dpwd, "123")
                                connectionString = "Data Source=" & db_path & ";Initial Catalog=" & db_svr & ";User ID=" & db_un & ";Password=" & db_pwd
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then db_un = Transform(My.Settings.dun, "123")
                            If My.Settings.dpwd.Trim.Length > 0 Then db_pwd = Transform(My.Settings.dpwd, "123")
                            connectionString = "Data Source=" & db_path & ";Initial Catalog=" & db_svr & ";User ID=" & db_un & ";Password=" & db_pwd
                        End If

                        If connectionString.Trim.Length > 0 Then
                            ' SqlConnection parses the string here. A malformed value throws and
                            ' ends in the Catch with False.
                            Using db_con As SqlConnection = New SqlConnection(connectionString)
                            db_con.Open()
                            If db_con.State = ConnectionState.Open Then
                                Dim strSQL_Save As String = ""
                                Dim dv As String = ""
                                Dim dv_val As String = ","
                                ' Same DOB rule as the OLE DB branch. The mask text "/  /" means
                                ' no date was entered.
                                If frm.txtDob.Text.Trim <> "/  /" Then
                                    dv = "DOB,"
                                    dv_val = ",@dob,"
                                End If
                                If frm.imgClient2.Visible Then
                                    If frm.PictureBox2.Image Is Nothing = False Then
                                        ' Qualifies the table as [catalog].[dbo].[TBL_MEMBERS]
                                        ' using the transformed dsvr value. The column and
                                        ' placeholder layout matches the OLE DB statements.
                                        strSQL_Save = "Insert Into [" & db_svr & "].[dbo].[TBL_MEMBERS] (AUX_ID,LNAME,FNAME," & dv & "ENROLL_DATE,MEMBER_AUTH,MI,GENDER,ADDRESS1,ADDRESS2,CITY,STATE,ZIP,HOME_PHONE,ALT_PHONE,WORK_PHONE,WORK_EXT,EMER_CONTACT,CLASS,EMAIL,COMPANY_NAME,NOTES,EXP_DATE,DRIVERS_LICENSE,SOCIAL_SECURITY,CAR_MAKE,CAR_MODEL,CAR_YEAR,CAR_COLOR,CAR_LICENSE,CUSTOM_1,CUSTOM_2,BOX_1,BOX_2,LIST_1,LIST_2,COUNTRY,PHOTO_1,PHOTO_2) Values(" & TrackValues(dv_val) & ",@photo,@photo2)"
                                    Else
                                        strSQL_Save = "Insert Into [" & db_svr & "].[dbo].[TBL_MEMBERS] (AUX_ID,LNAME,FNAME," & dv & "ENROLL_DATE,MEMBER_AUTH,MI,GENDER,ADDRESS1,ADDRESS2,CITY,STATE,ZIP,HOME_PHONE,ALT_PHONE,WORK_PHONE,WORK_EXT,EMER_CONTACT,CLASS,EMAIL,COMPANY_NAME,NOTES,EXP_DATE,DRIVERS_LICENSE,SOCIAL_SECURITY,CAR_MAKE,CAR_MODEL,CAR_YEAR,CAR_COLOR,CAR_LICENSE,CUSTOM_1,CUSTOM_2,BOX_1,BOX_2,LIST_1,LIST_2,COUNTRY,PHOTO_1) Values(" & TrackValues(dv_val) & ",@photo)"
                                    End If
                                Else
                                    If frm.PictureBox2.Image Is Nothing = False Then
                                        strSQL_Save = "Insert Into [" & db_svr & "].[dbo].[TBL_MEMBERS] (AUX_ID,LNAME,FNAME," & dv & "ENROLL_DATE,MEMBER_AUTH,MI,GENDER,ADDRESS1,ADDRESS2,CITY,STATE,ZIP,HOME_PHONE,ALT_PHONE,WORK_PHONE,WORK_EXT,EMER_CONTACT,CLASS,EMAIL,COMPANY_NAME,NOTES,EXP_DATE,DRIVERS_LICENSE,SOCIAL_SECURITY,CAR_MAKE,CAR_MODEL,CAR_YEAR,CAR_COLOR,CAR_LICENSE,CUSTOM_1,CUSTOM_2,BOX_1,BOX_2,LIST_1,LIST_2,COUNTRY,PHOTO_2) Values(" & TrackValues(dv_val) & ",@photo2)"
                                    Else
                                        strSQL_Save = "Insert Into [" & db_svr & "].[dbo].[TBL_MEMBERS] (AUX_ID,LNAME,FNAME," & dv & "ENROLL_DATE,MEMBER_AUTH,MI,GENDER,ADDRESS1,ADDRESS2,CITY,STATE,ZIP,HOME_PHONE,ALT_PHONE,WORK_PHONE,WORK_EXT,EMER_CONTACT,CLASS,EMAIL,COMPANY_NAME,NOTES,EXP_DATE,DRIVERS_LICENSE,SOCIAL_SECURITY,CAR_MAKE,CAR_MODEL,CAR_YEAR,CAR_COLOR,CAR_LICENSE,CUSTOM_1,CUSTOM_2,BOX_1,BOX_2,LIST_1,LIST_2,COUNTRY) Values(" & TrackValues(dv_val) & ")"
                                    End If
                                End If

                                Dim cmd_db As SqlCommand = New SqlCommand(strSQL_Save, db_con)
                                ' SqlClient binds by name, so order matters less here. The shared
                                ' helper still adds the parameters in the same sequence as for OLE
                                ' DB.
                                AddTrackParameters(cmd_db, frm, dv.Length > 0)
                                If frm.imgClient2.Visible Then
                                    Dim image2 As Drawing.Image = frm.imgClient2.Image
                                    Dim memoryStreamClient As MemoryStream = New MemoryStream()
                                    image2.Save(memoryStreamClient, Drawing.Imaging.ImageFormat.Jpeg)
                                    Dim imagedata2 As Byte() = memoryStreamClient.ToArray()
                                    ' The JPEG bytes are bound as SqlDbType.Binary under the name
                                    ' @photo, matching the placeholder in the SQL text.
                                    cmd_db.Parameters.Add("@photo", SqlDbType.Binary).Value = imagedata2
                                End If
                                If frm.PictureBox2.Image Is Nothing = False Then
                                    Dim image2 As Drawing.Image = frm.PictureBox2.Image
                                    Dim memoryStreamClient As MemoryStream = New MemoryStream()
                                    image2.Save(memoryStreamClient, Drawing.Imaging.ImageFormat.Jpeg)
                                    Dim imagedata2 As Byte() = memoryStreamClient.ToArray()
                                    cmd_db.Parameters.Add("@photo2", SqlDbType.Binary).Value = imagedata2
                                End If

                                ' Same success rule as the OLE DB branch: at least one affected
                                ' row.
                                If cmd_db.ExecuteNonQuery > 0 Then
                                    AddTrack = True
                                End If
                                db_con.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure lands here, including a bad date conversion, image saving, connection or
            ' SQL errors. The caller sees only False, with no detail about what failed.
            AddTrack = False
        End Try
    End Function

    ' Placeholders for the member values, in column order (positional for OLE DB).
    Private Function TrackValues(ByVal dv_val As String) As String
        ' Returns the placeholders in the exact column order of the INSERT statements. dv_val is
        ' spliced between @fname and @enroll: either "," or ",@dob,". Photo placeholders are not
        ' included; AddTrack appends them.
        Return "@aux,@lname,@fname" & dv_val & "@enroll,@auth,@mi,@gender,@address1,@address2,@city,@state,@zip,@home_phone,@alt_phone,@work_phone,@work_ext,@emer_contact,@class,@email,@company,@notes,@exp_date,@license,@social,@car_make,@car_model,@car_year,@car_color,@car_license,@custom1,@custom2,@box1,@box2,@list1,@list2,@country"
    End Function

    ''' <summary>
    ''' Builds the parameter through DbCommand.CreateParameter, so the same code yields an
    ''' OleDbParameter or a SqlParameter, depending on the command passed in.
    ''' </summary>
    Private Sub AddTrackParameter(ByVal cmd As DbCommand, ByVal name As String, ByVal value As Object)
        Dim p As DbParameter = cmd.CreateParameter()
        p.ParameterName = name
        p.Value = value
        cmd.Parameters.Add(p)
    End Sub

    ''' <summary>
    ''' Adds one parameter per placeholder from TrackValues, in the same order, which positional OLE
    ''' DB binding relies on. Adding, removing or reordering a column means changing TrackValues,
    ''' every INSERT column list in AddTrack, and this method together.
    ''' </summary>
    Private Sub AddTrackParameters(ByVal cmd As DbCommand, ByVal frm As Main, ByVal withDob As Boolean)
        AddTrackParameter(cmd, "@aux", frm.TextBox40.Text.Trim)
        AddTrackParameter(cmd, "@lname", frm.txtLname.Text.Trim)
        AddTrackParameter(cmd, "@fname", frm.txtFname.Text.Trim)
        ' Convert.ToDateTime throws on text it cannot parse, such as a partly filled mask. That
        ' exception aborts the insert and makes AddTrack return False.
        If withDob Then AddTrackParameter(cmd, "@dob", Convert.ToDateTime(frm.txtDob.Text.Trim))
        ' The enroll date is always converted, with no empty-mask check as for DOB. An unfilled
        ' date field therefore causes the insert to fail.
        AddTrackParameter(cmd, "@enroll", Convert.ToDateTime(frm.MaskedTextBox3.Text.Trim))
        AddTrackParameter(cmd, "@auth", frm.ComboBox10.Text)
        AddTrackParameter(cmd, "@mi", frm.TextBox24.Text)
        AddTrackParameter(cmd, "@gender", frm.ComboBox7.Text)
        AddTrackParameter(cmd, "@address1", frm.TextBox8.Text)
        AddTrackParameter(cmd, "@address2", frm.TextBox9.Text)
        AddTrackParameter(cmd, "@city", frm.TextBox10.Text)
        AddTrackParameter(cmd, "@state", frm.TextBox11.Text)
        AddTrackParameter(cmd, "@zip", frm.TextBox12.Text)
        AddTrackParameter(cmd, "@home_phone", frm.TextBox23.Text)
        AddTrackParameter(cmd, "@alt_phone", frm.TextBox25.Text)
        AddTrackParameter(cmd, "@work_phone", frm.TextBox27.Text)
        AddTrackParameter(cmd, "@work_ext", frm.TextBox29.Text)
        AddTrackParameter(cmd, "@emer_contact", frm.TextBox28.Text)
        AddTrackParameter(cmd, "@class", frm.ComboBox8.Text)
        AddTrackParameter(cmd, "@email", frm.TextBox26.Text)
        AddTrackParameter(cmd, "@company", frm.TextBox7.Text)
        AddTrackParameter(cmd, "@notes", frm.RichTextBox1.Text)
        ' The expiry date has the same rule: it must hold a parseable date, or the whole insert is
        ' abandoned.
        AddTrackParameter(cmd, "@exp_date", Convert.ToDateTime(frm.MaskedTextBox2.Text.Trim))
        AddTrackParameter(cmd, "@license", frm.TextBox3.Text)
        AddTrackParameter(cmd, "@social", frm.TextBox4.Text)
        AddTrackParameter(cmd, "@car_make", frm.TextBox19.Text)
        AddTrackParameter(cmd, "@car_model", frm.TextBox18.Text)
        ' Passes the car year as text, not as a number.
        AddTrackParameter(cmd, "@car_year", frm.TextBox17.Text)
        AddTrackParameter(cmd, "@car_color", frm.TextBox16.Text)
        AddTrackParameter(cmd, "@car_license", frm.TextBox20.Text)
        AddTrackParameter(cmd, "@custom1", frm.ComboBox3.Text)
        AddTrackParameter(cmd, "@custom2", frm.ComboBox4.Text)
        AddTrackParameter(cmd, "@box1", frm.TextBox5.Text)
        AddTrackParameter(cmd, "@box2", frm.TextBox6.Text)
        AddTrackParameter(cmd, "@list1", frm.ComboBox5.Text)
        AddTrackParameter(cmd, "@list2", frm.ComboBox6.Text)
        ' @country is the final non-photo parameter. Any photo parameters AddTrack adds afterwards
        ' follow it, matching the placeholders after "@country" in the SQL.
        AddTrackParameter(cmd, "@country", frm.ComboBox29.Text)
    End Sub

End Module
