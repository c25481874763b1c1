Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO
Imports System.Net.Mail
Imports RawInput_dll

Partial Module Common

    ''' <summary>
    ''' Saves the member shown on frm. Returns True when a row with the form's MEMBER_ID was
    ''' updated, or when no row matched and AddTrack added the person. Returns False in these cases:
    ''' dtkey is empty or decodes to neither "A" nor "S", the connection settings are empty, the
    ''' first photo is too large, or any exception occurs.
    ''' </summary>
    Public Function UpdateTrack(ByVal frm As Main) As Boolean
        ' Declared without a value, so it starts as False. It is returned at the end only when no
        ' exception occurred.
        Dim ret As Boolean
        Try
            ' Each path that does not reach a successful update or a successful AddTrack leaves
            ' this False. Examples are a closed connection, an empty path or server, or a zero-row
            ' update where ValidateAuxId returns True.
            ret = False
            ' The decoded dtkey selects the backend. "A" uses an Access file through ACE OLEDB,
            ' and "S" uses SQL Server.
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                ' x is reused for three values in turn: the backend code, then the Access path or
                ' the SQL Server name. The comparisons below are exact and case-sensitive after
                ' trimming, so "a" or "s" selects neither backend and the method returns False.
                Dim x As String = Transform(My.Settings.dtkey, "123")
                If x.Trim = "A" Then
                    ' For Access, the decoded dpkey is the database file path. An empty setting
                    ' skips the save and returns False.
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        ' x now holds the value Transform returns for dpkey. The backend code it
                        ' held before is no longer needed, because the branch has already been
                        ' chosen.
                        x = Transform(My.Settings.dpkey, "123")
                    Else
                        ' Clearing x here makes the length test below fail, so an empty dpkey
                        ' setting ends the Access branch with ret still False.
                        x = ""
                    End If
                    ' This tests the result of Transform, not the raw setting. A non-empty setting
                    ' whose result is blank or all spaces also skips the save.
                    If x.Trim.Length > 0 Then
                        ' The Using block disposes the connection on every way out. That includes
                        ' the Exit Function for an oversized image and any exception passed to the
                        ' outer handler, where the Close call further down is never reached.
                        Using cnAC As New OleDbConnection
                        ' The path is quoted in the connection string so that a path containing a
                        ' semicolon stays one value.
                        cnAC.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & x & """;Persist Security Info=False;"
                        ' Open throws when the file or the ACE provider cannot be used. That
                        ' exception lands in the outer handler, and the method returns False.
                        cnAC.Open()
                        ' When the state is anything but Open, the whole update is skipped and ret
                        ' stays False.
                        If cnAC.State = ConnectionState.Open Then
                            ' Starts empty, but every combination of the two image tests below
                            ' assigns one of the four statements. A command is therefore never
                            ' built from an empty string.
                            Dim photosql = ""
                            ' With the default sp, the text reads
                            ' "FNAME=@FNAME,ENROLL_DATE=@ENROLL_DATE". With a date it reads
                            ' "FNAME=@FNAME,DOB=@DOB,ENROLL_DATE=@ENROLL_DATE".
                            Dim sp As String = ","
                            ' A date box that reads "/  /" after trimming is treated as no date.
                            ' The DOB column is then left out of the statement and its parameter
                            ' is skipped below. sp joins FNAME to ENROLL_DATE, either with or
                            ' without the DOB assignment.
                            If frm.txtDob.Text.Trim <> "/  /" Then
                                ' The trailing comma in this value replaces the single comma of
                                ' the default. Exactly one separator then stays before
                                ' ENROLL_DATE.
                                sp = ",DOB=@DOB,"
                            End If
                            ' The four statements differ only in their photo columns. PHOTO_1 is
                            ' included when imgClient2 is visible, and PHOTO_2 when PictureBox2
                            ' has an image. The same two tests decide which of @photo and @photo2
                            ' are added further down, so they must stay in step.
                            If frm.imgClient2.Visible = True Then
                                ' This is the same PictureBox2 test that later decides whether
                                ' @photo2 is added. The statement and the parameter list therefore
                                ' agree on PHOTO_2.
                                If Not frm.PictureBox2.Image Is Nothing Then
                                    ' In the Access branch the table name is unqualified. Only the
                                    ' SQL Server branch adds the catalog and dbo prefix.
                                    photosql = "Update TBL_MEMBERS Set AUX_ID=@AUX_ID,LNAME=@LNAME,FNAME=@FNAME" & sp _
                                    & "ENROLL_DATE=@ENROLL_DATE,MEMBER_AUTH=@MEMBER_AUTH" _
                                    & ",MI=@MI,GENDER=@GENDER,ADDRESS1=@ADDRESS1,ADDRESS2=@ADDRESS2" _
                                    & ",CITY=@CITY,STATE=@STATE,ZIP=@ZIP,HOME_PHONE=@HOME_PHONE" _
                                    & ",ALT_PHONE=@ALT_PHONE,WORK_PHONE=@WORK_PHONE,WORK_EXT=@WORK_EXT,EMER_CONTACT=@EMER_CONTACT" _
                                    & ",CLASS=@CLASS,EMAIL=@EMAIL,COMPANY_NAME=@COMPANY_NAME,NOTES=@NOTES" _
                                    & ",EXP_DATE=@EXP_DATE,DRIVERS_LICENSE=@DRIVERS_LICENSE" _
                                    & ",SOCIAL_SECURITY=@SOCIAL_SECURITY,CAR_MAKE=@CAR_MAKE,CAR_MODEL=@CAR_MODEL" _
                                    & ",CAR_YEAR=@CAR_YEAR,CAR_COLOR=@CAR_COLOR,CAR_LICENSE=@CAR_LICENSE" _
                                    & ",CUSTOM_1=@CUSTOM_1,CUSTOM_2=@CUSTOM_2,BOX_1=@BOX_1" _
                                    & ",BOX_2=@BOX_2,LIST_1=@LIST_1,LIST_2=@LIST_2,COUNTRY=@COUNTRY" _
                                    & ",PHOTO_1=@photo,PHOTO_2=@photo2 WHERE MEMBER_ID=@MEMBER_ID"
                                Else
                                    ' imgClient2 is visible but PictureBox2 is empty. PHOTO_2 is
                                    ' left out, so its stored value is not changed by this update.
                                    photosql = "Update TBL_MEMBERS Set AUX_ID=@AUX_ID,LNAME=@LNAME,FNAME=@FNAME" & sp _
                                    & "ENROLL_DATE=@ENROLL_DATE,MEMBER_AUTH=@MEMBER_AUTH" _
                                    & ",MI=@MI,GENDER=@GENDER,ADDRESS1=@ADDRESS1,ADDRESS2=@ADDRESS2" _
                                    & ",CITY=@CITY,STATE=@STATE,ZIP=@ZIP,HOME_PHONE=@HOME_PHONE" _
                                    & ",ALT_PHONE=@ALT_PHONE,WORK_PHONE=@WORK_PHONE,WORK_EXT=@WORK_EXT,EMER_CONTACT=@EMER_CONTACT" _
                                    & ",CLASS=@CLASS,EMAIL=@EMAIL,COMPANY_NAME=@COMPANY_NAME,NOTES=@NOTES" _
                                    & ",EXP_DATE=@EXP_DATE,DRIVERS_LICENSE=@DRIVERS_LICENSE" _
                                    & ",SOCIAL_SECURITY=@SOCIAL_SECURITY,CAR_MAKE=@CAR_MAKE,CAR_MODEL=@CAR_MODEL" _
                                    & ",CAR_YEAR=@CAR_YEAR,CAR_COLOR=@CAR_COLOR,CAR_LICENSE=@CAR_LICENSE" _
                                    & ",CUSTOM_1=@CUSTOM_1,CUSTOM_2=@CUSTOM_2,BOX_1=@BOX_1" _
                                    & ",BOX_2=@BOX_2,LIST_1=@LIST_1,LIST_2=@LIST_2,COUNTRY=@COUNTRY" _
                                    & ",PHOTO_1=@photo WHERE MEMBER_ID=@MEMBER_ID"
                                End If
                            Else
                                ' imgClient2 is hidden, so PHOTO_1 keeps its stored value whatever
                                ' image the control holds. Only PHOTO_2 can change.
                                If Not frm.PictureBox2.Image Is Nothing Then
                                    photosql = "Update TBL_MEMBERS Set AUX_ID=@AUX_ID,LNAME=@LNAME,FNAME=@FNAME" & sp _
                                    & "ENROLL_DATE=@ENROLL_DATE,MEMBER_AUTH=@MEMBER_AUTH" _
                                    & ",MI=@MI,GENDER=@GENDER,ADDRESS1=@ADDRESS1,ADDRESS2=@ADDRESS2" _
                                    & ",CITY=@CITY,STATE=@STATE,ZIP=@ZIP,HOME_PHONE=@HOME_PHONE" _
                                    & ",ALT_PHONE=@ALT_PHONE,WORK_PHONE=@WORK_PHONE,WORK_EXT=@WORK_EXT,EMER_CONTACT=@EMER_CONTACT" _
                                    & ",CLASS=@CLASS,EMAIL=@EMAIL,COMPANY_NAME=@COMPANY_NAME,NOTES=@NOTES" _
                                    & ",EXP_DATE=@EXP_DATE,DRIVERS_LICENSE=@DRIVERS_LICENSE" _
                                    & ",SOCIAL_SECURITY=@SOCIAL_SECURITY,CAR_MAKE=@CAR_MAKE,CAR_MODEL=@CAR_MODEL" _
                                    & ",CAR_YEAR=@CAR_YEAR,CAR_COLOR=@CAR_COLOR,CAR_LICENSE=@CAR_LICENSE" _
                                    & ",CUSTOM_1=@CUSTOM_1,CUSTOM_2=@CUSTOM_2,BOX_1=@BOX_1" _
                                    & ",BOX_2=@BOX_2,LIST_1=@LIST_1,LIST_2=@LIST_2,COUNTRY=@COUNTRY" _
                                    & ",PHOTO_2=@photo2 WHERE MEMBER_ID=@MEMBER_ID"
                                Else
                                    ' Neither photo column is written. The text ends with COUNTRY,
                                    ' and a leading space separates it from WHERE. Without the
                                    ' date and both photos, the statement has 37 placeholders.
                                    ' With all three it has 40.
                                    photosql = "Update TBL_MEMBERS Set AUX_ID=@AUX_ID,LNAME=@LNAME,FNAME=@FNAME" & sp _
                                    & "ENROLL_DATE=@ENROLL_DATE,MEMBER_AUTH=@MEMBER_AUTH" _
                                    & ",MI=@MI,GENDER=@GENDER,ADDRESS1=@ADDRESS1,ADDRESS2=@ADDRESS2" _
                                    & ",CITY=@CITY,STATE=@STATE,ZIP=@ZIP,HOME_PHONE=@HOME_PHONE" _
                                    & ",ALT_PHONE=@ALT_PHONE,WORK_PHONE=@WORK_PHONE,WORK_EXT=@WORK_EXT,EMER_CONTACT=@EMER_CONTACT" _
                                    & ",CLASS=@CLASS,EMAIL=@EMAIL,COMPANY_NAME=@COMPANY_NAME,NOTES=@NOTES" _
                                    & ",EXP_DATE=@EXP_DATE,DRIVERS_LICENSE=@DRIVERS_LICENSE" _
                                    & ",SOCIAL_SECURITY=@SOCIAL_SECURITY,CAR_MAKE=@CAR_MAKE,CAR_MODEL=@CAR_MODEL" _
                                    & ",CAR_YEAR=@CAR_YEAR,CAR_COLOR=@CAR_COLOR,CAR_LICENSE=@CAR_LICENSE" _
                                    & ",CUSTOM_1=@CUSTOM_1,CUSTOM_2=@CUSTOM_2,BOX_1=@BOX_1" _
                                    & ",BOX_2=@BOX_2,LIST_1=@LIST_1,LIST_2=@LIST_2,COUNTRY=@COUNTRY" _
                                    & " WHERE MEMBER_ID=@MEMBER_ID"
                                End If
                            End If

                            ' OLE DB ignores parameter names and binds by position, so the Add
                            ' calls below must follow the order of the placeholders in photosql.
                            ' That order is AUX_ID, LNAME, FNAME, then DOB only when it is in the
                            ' text, ENROLL_DATE and the rest, then photo, photo2 and MEMBER_ID
                            ' last. Reordering either side puts values in the wrong columns or
                            ' makes the statement fail.
                            Dim upd_cmd As New System.Data.OleDb.OleDbCommand(photosql, cnAC)
                            ' Only AUX_ID, LNAME and FNAME are trimmed before saving. Every other
                            ' text field is sent exactly as typed, including leading and trailing
                            ' spaces.
                            upd_cmd.Parameters.AddWithValue("@AUX_ID", frm.TextBox40.Text.Trim)
                            ' Last name is one of the two columns SearchTrack matches on when no
                            ' AUX_ID is given. The trimmed value stored here is what such a search
                            ' compares against.
                            upd_cmd.Parameters.AddWithValue("@LNAME", frm.txtLname.Text.Trim)
                            upd_cmd.Parameters.AddWithValue("@FNAME", frm.txtFname.Text.Trim)
                            ' This repeats the test that built sp, so @DOB is added exactly when
                            ' "DOB=@DOB" is in photosql. Changing one test without the other
                            ' shifts every later positional value by one.
                            If frm.txtDob.Text.Trim <> "/  /" Then
                                ' Convert.ToDateTime parses with the current culture, and text it
                                ' cannot read throws, so the method returns False.
                                upd_cmd.Parameters.Add("@DOB", OleDbType.Date).Value = Convert.ToDateTime(frm.txtDob.Text.Trim)
                            End If
                            ' The enrollment and expiry dates are always converted. A blank or
                            ' partial mask in MaskedTextBox3 or MaskedTextBox2 therefore makes the
                            ' whole save return False.
                            upd_cmd.Parameters.Add("@ENROLL_DATE", OleDbType.Date).Value = Convert.ToDateTime(frm.MaskedTextBox3.Text.Trim)
                            ' AddWithValue infers the parameter type from the String value. Empty
                            ' combo boxes are saved as empty strings, not as database nulls.
                            upd_cmd.Parameters.AddWithValue("@MEMBER_AUTH", frm.ComboBox10.Text)
                            upd_cmd.Parameters.AddWithValue("@MI", frm.TextBox24.Text)
                            upd_cmd.Parameters.AddWithValue("@GENDER", frm.ComboBox7.Text)
                            upd_cmd.Parameters.AddWithValue("@ADDRESS1", frm.TextBox8.Text)
                            upd_cmd.Parameters.AddWithValue("@ADDRESS2", frm.TextBox9.Text)
                            upd_cmd.Parameters.AddWithValue("@CITY", frm.TextBox10.Text)
                            upd_cmd.Parameters.AddWithValue("@STATE", frm.TextBox11.Text)
                            upd_cmd.Parameters.AddWithValue("@ZIP", frm.TextBox12.Text)
                            upd_cmd.Parameters.AddWithValue("@HOME_PHONE", frm.TextBox23.Text)
                            upd_cmd.Parameters.AddWithValue("@ALT_PHONE", frm.TextBox25.Text)
                            upd_cmd.Parameters.AddWithValue("@WORK_PHONE", frm.TextBox27.Text)
                            upd_cmd.Parameters.AddWithValue("@WORK_EXT", frm.TextBox29.Text)
                            upd_cmd.Parameters.AddWithValue("@EMER_CONTACT", frm.TextBox28.Text)
                            upd_cmd.Parameters.AddWithValue("@CLASS", frm.ComboBox8.Text)
                            upd_cmd.Parameters.AddWithValue("@EMAIL", frm.TextBox26.Text)
                            upd_cmd.Parameters.AddWithValue("@COMPANY_NAME", frm.TextBox7.Text)
                            ' The plain Text of the RichTextBox is saved, so any formatting in the
                            ' control is not stored.
                            upd_cmd.Parameters.AddWithValue("@NOTES", frm.RichTextBox1.Text)
                            ' This sits between NOTES and DRIVERS_LICENSE because that is where
                            ' EXP_DATE appears in the statement text.
                            upd_cmd.Parameters.Add("@EXP_DATE", OleDbType.Date).Value = Convert.ToDateTime(frm.MaskedTextBox2.Text.Trim)
                            upd_cmd.Parameters.AddWithValue("@DRIVERS_LICENSE", frm.TextBox3.Text)
                            upd_cmd.Parameters.AddWithValue("@SOCIAL_SECURITY", frm.TextBox4.Text)
                            upd_cmd.Parameters.AddWithValue("@CAR_MAKE", frm.TextBox19.Text)
                            upd_cmd.Parameters.AddWithValue("@CAR_MODEL", frm.TextBox18.Text)
                            upd_cmd.Parameters.AddWithValue("@CAR_YEAR", frm.TextBox17.Text)
                            upd_cmd.Parameters.AddWithValue("@CAR_COLOR", frm.TextBox16.Text)
                            upd_cmd.Parameters.AddWithValue("@CAR_LICENSE", frm.TextBox20.Text)
                            upd_cmd.Parameters.AddWithValue("@CUSTOM_1", frm.ComboBox3.Text)
                            upd_cmd.Parameters.AddWithValue("@CUSTOM_2", frm.ComboBox4.Text)
                            upd_cmd.Parameters.AddWithValue("@BOX_1", frm.TextBox5.Text)
                            upd_cmd.Parameters.AddWithValue("@BOX_2", frm.TextBox6.Text)
                            upd_cmd.Parameters.AddWithValue("@LIST_1", frm.ComboBox5.Text)
                            upd_cmd.Parameters.AddWithValue("@LIST_2", frm.ComboBox6.Text)
                            ' COUNTRY is the last field common to all four statements. Only the
                            ' optional photo values and MEMBER_ID follow it.
                            upd_cmd.Parameters.AddWithValue("@COUNTRY", frm.ComboBox29.Text)
                            ' Matches the visibility test used to choose the statement, which
                            ' keeps @photo in step with PHOTO_1.
                            If frm.imgClient2.Visible = True Then
                                ' Each save builds a fresh stream. The bytes taken from it are
                                ' what both the database and the cache receive.
                                Dim m As New MemoryStream
                                ' A visible imgClient2 must hold an image. Calling Save on Nothing
                                ' throws, and the method returns False.
                                frm.imgClient2.Image.Save(m, System.Drawing.Imaging.ImageFormat.Jpeg)
                                ' ToArray returns only the bytes written, so b.Length is the
                                ' encoded JPEG size that the limit below is measured against.
                                Dim b As Byte() = m.ToArray
                                ' @photo has to be added before @photo2 because PHOTO_1 comes
                                ' before PHOTO_2 in the statement.
                                upd_cmd.Parameters.Add("@photo", OleDbType.Binary).Value = b
                                ' The size check comes before the image is cached, so a rejected
                                ' image changes neither the database nor profilearray. Exit
                                ' Function here returns False. The limit is 1000000 bytes,
                                ' measured on the encoded image.
                                If b.Length > 1000000 Then
                                    ' MsgBox waits until the user closes it. Only then does the
                                    ' method leave, with the connection disposed and no statement
                                    ' run.
                                    MsgBox("This image is too large. Images must be less than 1 Mb.")
                                    ' Leaving here skips the Close call. Cleanup relies on the
                                    ' Using block, and the function's own return value, which was
                                    ' never assigned, gives False.
                                    Exit Function
                                End If
                                ' The cache is written only when profileCount exceeds 1. With one
                                ' profile or none, profilearray is not touched by any part of this
                                ' method.
                                If profileCount > 1 Then
                                    ' The cache index is the first space-separated word of
                                    ' Label12, with a leading "(" removed, minus one. For example,
                                    ' a label starting "(3 " gives index 2. A label in any other
                                    ' form makes CInt throw, and the method returns False.
                                    Dim cnt As Integer = CInt(frm.Label12.Text.Trim.Split(" ")(0).TrimStart("(").Trim) - 1
                                    ' The image is cached before ExecuteNonQuery runs. If the
                                    ' update later matches no row or fails, the cache already
                                    ' holds the new image.
                                    profilearray(cnt).Image1 = b
                                End If
                            End If
                            ' The second image is not measured against the 1000000-byte limit, so
                            ' any size is sent to the database.
                            If Not frm.PictureBox2.Image Is Nothing Then
                                Dim m2 As New MemoryStream
                                ' Both photos are saved as JPEG whatever format they were loaded
                                ' in, so the stored bytes are always JPEG-encoded.
                                frm.PictureBox2.Image.Save(m2, System.Drawing.Imaging.ImageFormat.Jpeg)
                                Dim b2 As Byte() = m2.ToArray
                                ' Added after @photo, so the positional order matches PHOTO_1
                                ' before PHOTO_2 when both are present.
                                upd_cmd.Parameters.Add("@photo2", OleDbType.Binary).Value = b2
                                If profileCount > 1 Then
                                    ' The index is parsed again from Label12 with the same rule.
                                    ' For example, "(1 of 4)" gives 0, while "(0 of 4)" gives -1,
                                    ' which throws on the array access and ends in False.
                                    Dim cnt As Integer = CInt(frm.Label12.Text.Trim.Split(" ")(0).TrimStart("(").Trim) - 1
                                    profilearray(cnt).Image2 = b2
                                End If
                            End If
                            ' MEMBER_ID is added last because the WHERE clause holds the last
                            ' placeholder. A non-numeric txtID makes CInt throw, and the method
                            ' returns False.
                            upd_cmd.Parameters.Add("@MEMBER_ID", OleDbType.Integer).Value = CInt(frm.txtID.Text.Trim)
                            ' This inner Try only catches SqlException. Everything thrown during
                            ' execution therefore ends in the outer handler.
                            Try
                                ' ExecuteNonQuery returns the number of rows the UPDATE changed.
                                ' The next test reads that count as whether the member already
                                ' exists.
                                Dim cnt2 As Integer = upd_cmd.ExecuteNonQuery()
                                ' A count of zero means no row has this MEMBER_ID. The entry is
                                ' then tried as a new member instead of being reported as a failed
                                ' save.
                                If cnt2 > 0 Then
                                    ' Success is recorded before the cache is updated. If the
                                    ' cache index fails to parse, the outer handler still turns
                                    ' the result into False.
                                    ret = True
                                    ' The text fields are copied into the cache only after a row
                                    ' changed. The images were cached above, before the statement
                                    ' ran.
                                    If profileCount > 1 Then
                                        ' The index is recomputed rather than kept from the photo
                                        ' steps, because those steps may not have run when no
                                        ' image was present.
                                        Dim cnt As Integer = CInt(frm.Label12.Text.Trim.Split(" ")(0).TrimStart("(").Trim) - 1
                                        ' txtID still holds the ID typed by the user here. Only
                                        ' the zero-row path below clears it.
                                        profilearray(cnt).MemberId = frm.txtID.Text
                                        profilearray(cnt).AuxId = frm.TextBox40.Text
                                        profilearray(cnt).EnrollDate = frm.MaskedTextBox3.Text
                                        ' The cache gets the raw mask text, so an entry without a
                                        ' date stores the empty mask rather than a blank.
                                        profilearray(cnt).DateOfBirth = frm.txtDob.Text
                                        ' The cache receives the untrimmed names, while the
                                        ' database received trimmed ones. The two can differ by
                                        ' surrounding spaces.
                                        profilearray(cnt).LNAME = frm.txtLname.Text
                                        profilearray(cnt).FNAME = frm.txtFname.Text
                                        profilearray(cnt).MEMBERAUTH = frm.ComboBox10.Text
                                        profilearray(cnt).MInitial = frm.TextBox24.Text
                                        profilearray(cnt).Gender = frm.ComboBox7.Text
                                        profilearray(cnt).Address1 = frm.TextBox8.Text
                                        profilearray(cnt).Address2 = frm.TextBox9.Text
                                        profilearray(cnt).City = frm.TextBox10.Text
                                        profilearray(cnt).State = frm.TextBox11.Text
                                        profilearray(cnt).Zip = frm.TextBox12.Text
                                        profilearray(cnt).HPhone = frm.TextBox23.Text
                                        profilearray(cnt).APhone = frm.TextBox25.Text
                                        profilearray(cnt).WPhone = frm.TextBox27.Text
                                        profilearray(cnt).WPhoneExt = frm.TextBox29.Text
                                        profilearray(cnt).Emergency = frm.TextBox28.Text
                                        profilearray(cnt).Classification = frm.ComboBox8.Text
                                        profilearray(cnt).Email = frm.TextBox26.Text
                                        profilearray(cnt).Company = frm.TextBox7.Text
                                        ' Notes are cached from the same RichTextBox Text that was
                                        ' saved, so cache and database agree for this field.
                                        profilearray(cnt).Notes = frm.RichTextBox1.Text
                                        profilearray(cnt).ExpDate = frm.MaskedTextBox2.Text
                                        profilearray(cnt).License = frm.TextBox3.Text
                                        profilearray(cnt).SSN = frm.TextBox4.Text
                                        profilearray(cnt).CarMake = frm.TextBox19.Text
                                        profilearray(cnt).CarModel = frm.TextBox18.Text
                                        profilearray(cnt).CarYear = frm.TextBox17.Text
                                        profilearray(cnt).CarColor = frm.TextBox16.Text
                                        profilearray(cnt).CarPlate = frm.TextBox20.Text
                                        profilearray(cnt).Custom1 = frm.ComboBox3.Text
                                        profilearray(cnt).Custom2 = frm.ComboBox4.Text
                                        profilearray(cnt).Box1 = frm.TextBox5.Text
                                        profilearray(cnt).Box2 = frm.TextBox6.Text
                                        profilearray(cnt).List1 = frm.ComboBox5.Text
                                        profilearray(cnt).List2 = frm.ComboBox6.Text
                                        ' The cache entry's fields are set one by one from the
                                        ' form. No field of profilearray(cnt) besides those
                                        ' assigned here and the two images changes.
                                        profilearray(cnt).Country = frm.ComboBox29.Text
                                    End If
                                Else
                                    ' The new-member path runs only when ValidateAuxId returns
                                    ' False for the typed ID. The typed ID is moved into the
                                    ' AUX_ID box, and txtID is cleared before the form is passed
                                    ' to AddTrack. When ValidateAuxId returns True, nothing is
                                    ' saved and the result stays False.
                                    If ValidateAuxId(frm.txtID.Text.Trim, -1) = False Then
                                        ' The current AUX_ID is kept so that it can be put back if
                                        ' AddTrack fails.
                                        Dim hold_id As String = frm.TextBox40.Text.Trim
                                        ' The typed ID becomes the AUX_ID that AddTrack will read
                                        ' from the form.
                                        frm.TextBox40.Text = frm.txtID.Text.Trim
                                        ' txtID is emptied before AddTrack sees the form, so the
                                        ' new row is not given the typed value as MEMBER_ID.
                                        frm.txtID.Text = ""
                                        ' AddTrack works on the same form object. Its result
                                        ' decides both ret and whether the form is restored.
                                        If AddTrack(frm) = True Then
                                            ' This handler is called with Nothing for both sender
                                            ' and event arguments, so it must not use either.
                                            frm.Button16_Click(Nothing, Nothing)
                                            ' A successful add counts as a successful save, even
                                            ' though the UPDATE itself changed no row.
                                            ret = True
                                        Else
                                            ' These two restores must run in this order. TextBox40
                                            ' still holds the original ID until the next line puts
                                            ' hold_id back, and after both the form is as it was
                                            ' before the attempt.
                                            frm.txtID.Text = frm.TextBox40.Text.Trim
                                            ' After this line TextBox40 holds its value from
                                            ' before the attempt, trimmed.
                                            frm.TextBox40.Text = hold_id
                                            ' Set explicitly, although ret is already False at
                                            ' this point.
                                            ret = False
                                        End If

                                    End If
                                End If
                            Catch ex As System.Data.SqlClient.SqlException
                                ' Rethrowing hands the error to the outer handler, which returns
                                ' False. An OleDbException is not a SqlException and goes there
                                ' directly. Either way, no exception reaches the caller.
                                Throw ex
                            End Try
                            ' Closing explicitly here is followed by the disposal at End Using.
                            ' Both run only on the normal path through the Access branch.
                            cnAC.Close()
                        End If
                        End Using
                    End If
                ElseIf x.Trim = "S" Then
                    ' For SQL Server, the decoded dpkey is the Data Source and the decoded dsvr is
                    ' the Initial Catalog. sqlsvr also prefixes the table name in the statement.
                    x = Transform(My.Settings.dpkey, "123")
                    ' Here Transform is applied to dpkey directly, and x becomes the server name.
                    ' An empty result skips the save with ret still False.
                    If x.Trim.Length > 0 Then
                        ' Each of the three branches below assigns cnstr before it is read.
                        Dim cnstr As String
                        ' Assigned only inside the length test, then owned by the Using block that
                        ' disposes it.
                        Dim cn As SqlClient.SqlConnection
                        ' sqlsvr serves twice: as the Initial Catalog and inside the brackets of
                        ' the table name. It is inserted exactly as decoded.
                        Dim sqlsvr As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            ' The catalog name comes from the decoded dsvr, not from dpkey, which
                            ' names the server.
                            sqlsvr = Transform(My.Settings.dsvr, "123")
                        Else
                            ' An empty dsvr gives an empty Initial Catalog and the table name
                            ' "[].[dbo].[TBL_MEMBERS]".
                            sqlsvr = ""
                        End If
                        ' User name and password stay empty unless a SQL login is built from the
                        ' settings below.
                        Dim dtun As String = ""
                        Dim dtpw As String = ""
                        ' An empty daun leads to the same SQL-login string as a daun whose decoded
                        ' value is not "yes".
                        If My.Settings.daun.Trim.Length > 0 Then
                            ' A decoded daun of "yes" selects integrated security and ignores dun
                            ' and dpwd. Any other value, or an empty daun, uses a SQL login from
                            ' dun and dpwd, and empty settings there give an empty User ID or
                            ' Password.
                            If Transform(My.Settings.daun, "123") = "yes" Then
                                ' For example, a server "srv" and a catalog "db" give "Data
                                ' Source=srv;Initial Catalog=db;Integrated Security=SSPI".
                                cnstr = "Data Source=" & x & ";Initial Catalog=" & sqlsvr & ";Integrated Security=SSPI"
                            Else
                                ' Each credential setting is decoded only when its raw text is not
                                ' blank.
                                If My.Settings.dun.Trim.Length > 0 Then
                                    dtun = Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    dtpw = Transform(My.Settings.dpwd, "123")
                                End If
                                ' The same "srv" and "db" with user "u" and password "p" give
                                ' "Data Source=srv;Initial Catalog=db;User ID=u;Password=p".
                                cnstr = "Data Source=" & x & ";Initial Catalog=" & sqlsvr & ";User ID=" & dtun & ";Password=" & dtpw
                            End If
                        Else
                            ' This block repeats the SQL-login branch above, so changes to the
                            ' login string must be made in both places.
                            If My.Settings.dun.Trim.Length > 0 Then
                                dtun = Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                dtpw = Transform(My.Settings.dpwd, "123")
                            End If
                            ' The values are joined into the string as they are. A semicolon
                            ' inside a decoded value would be read by the connection string parser
                            ' as a separator.
                            cnstr = "Data Source=" & x & ";Initial Catalog=" & sqlsvr & ";User ID=" & dtun & ";Password=" & dtpw
                        End If
                        ' Every branch above assigns text starting with "Data Source=", so this
                        ' test always passes.
                        If cnstr.Trim.Length > 0 Then
                            ' The connection is created here but not opened until inside the Using
                            ' block.
                            cn = New SqlClient.SqlConnection(cnstr)
                            ' Using disposes the connection on every way out, including the Exit
                            ' Function for an oversized image and any rethrown SqlException.
                            Using cn
                            ' A failed Open throws, usually a SqlException. It is caught only by
                            ' the outer handler, because the inner Try starts further down.
                            cn.Open()
                            ' Same guard as in the Access branch: any state but Open skips the
                            ' update and leaves ret False.
                            If cn.State = ConnectionState.Open Then
                                Dim photosql = ""
                                Dim sp As String = ","
                                ' Same rule as the Access branch: the text "/  /" drops both the
                                ' DOB column and its parameter.
                                If frm.txtDob.Text.Trim <> "/  /" Then
                                    sp = ",DOB=@DOB,"
                                End If
                                ' The four statement variants match the Access ones. They differ
                                ' only in the three-part table name built from sqlsvr.
                                If frm.imgClient2.Visible = True Then
                                    If Not frm.PictureBox2.Image Is Nothing Then
                                        ' The table is addressed as catalog, schema dbo, then
                                        ' TBL_MEMBERS, so the update targets that catalog whatever
                                        ' the connection's default database is.
                                        photosql = "Update [" & sqlsvr & "].[dbo].[TBL_MEMBERS] Set AUX_ID=@AUX_ID,LNAME=@LNAME,FNAME=@FNAME" & sp _
                                        & "ENROLL_DATE=@ENROLL_DATE,MEMBER_AUTH=@MEMBER_AUTH" _
                                        & ",MI=@MI,GENDER=@GENDER,ADDRESS1=@ADDRESS1,ADDRESS2=@ADDRESS2" _
                                        & ",CITY=@CITY,STATE=@STATE,ZIP=@ZIP,HOME_PHONE=@HOME_PHONE" _
                                        & ",ALT_PHONE=@ALT_PHONE,WORK_PHONE=@WORK_PHONE,WORK_EXT=@WORK_EXT,EMER_CONTACT=@EMER_CONTACT" _
                                        & ",CLASS=@CLASS,EMAIL=@EMAIL,COMPANY_NAME=@COMPANY_NAME,NOTES=@NOTES" _
                                        & ",EXP_DATE=@EXP_DATE,DRIVERS_LICENSE=@DRIVERS_LICENSE" _
                                        & ",SOCIAL_SECURITY=@SOCIAL_SECURITY,CAR_MAKE=@CAR_MAKE,CAR_MODEL=@CAR_MODEL" _
                                        & ",CAR_YEAR=@CAR_YEAR,CAR_COLOR=@CAR_COLOR,CAR_LICENSE=@CAR_LICENSE" _
                                        & ",CUSTOM_1=@CUSTOM_1,CUSTOM_2=@CUSTOM_2,BOX_1=@BOX_1" _
                                        & ",BOX_2=@BOX_2,LIST_1=@LIST_1,LIST_2=@LIST_2,COUNTRY=@COUNTRY" _
                                        & ",PHOTO_1=@photo,PHOTO_2=@photo2 WHERE MEMBER_ID=@MEMBER_ID"
                                    Else
                                        ' PHOTO_2 is left out when PictureBox2 is empty, so the
                                        ' stored second photo is not changed.
                                        photosql = "Update [" & sqlsvr & "].[dbo].[TBL_MEMBERS] Set AUX_ID=@AUX_ID,LNAME=@LNAME,FNAME=@FNAME" & sp _
                                        & "ENROLL_DATE=@ENROLL_DATE,MEMBER_AUTH=@MEMBER_AUTH" _
                                        & ",MI=@MI,GENDER=@GENDER,ADDRESS1=@ADDRESS1,ADDRESS2=@ADDRESS2" _
                                        & ",CITY=@CITY,STATE=@STATE,ZIP=@ZIP,HOME_PHONE=@HOME_PHONE" _
                                        & ",ALT_PHONE=@ALT_PHONE,WORK_PHONE=@WORK_PHONE,WORK_EXT=@WORK_EXT,EMER_CONTACT=@EMER_CONTACT" _
                                        & ",CLASS=@CLASS,EMAIL=@EMAIL,COMPANY_NAME=@COMPANY_NAME,NOTES=@NOTES" _
                                        & ",EXP_DATE=@EXP_DATE,DRIVERS_LICENSE=@DRIVERS_LICENSE" _
                                        & ",SOCIAL_SECURITY=@SOCIAL_SECURITY,CAR_MAKE=@CAR_MAKE,CAR_MODEL=@CAR_MODEL" _
                                        & ",CAR_YEAR=@CAR_YEAR,CAR_COLOR=@CAR_COLOR,CAR_LICENSE=@CAR_LICENSE" _
                                        & ",CUSTOM_1=@CUSTOM_1,CUSTOM_2=@CUSTOM_2,BOX_1=@BOX_1" _
                                        & ",BOX_2=@BOX_2,LIST_1=@LIST_1,LIST_2=@LIST_2,COUNTRY=@COUNTRY" _
                                        & ",PHOTO_1=@photo WHERE MEMBER_ID=@MEMBER_ID"
                                    End If
                                Else
                                    ' With imgClient2 hidden, PHOTO_1 is never written, whatever
                                    ' image the control holds.
                                    If Not frm.PictureBox2.Image Is Nothing Then
                                        photosql = "Update [" & sqlsvr & "].[dbo].[TBL_MEMBERS] Set AUX_ID=@AUX_ID,LNAME=@LNAME,FNAME=@FNAME" & sp _
                                        & "ENROLL_DATE=@ENROLL_DATE,MEMBER_AUTH=@MEMBER_AUTH" _
                                        & ",MI=@MI,GENDER=@GENDER,ADDRESS1=@ADDRESS1,ADDRESS2=@ADDRESS2" _
                                        & ",CITY=@CITY,STATE=@STATE,ZIP=@ZIP,HOME_PHONE=@HOME_PHONE" _
                                        & ",ALT_PHONE=@ALT_PHONE,WORK_PHONE=@WORK_PHONE,WORK_EXT=@WORK_EXT,EMER_CONTACT=@EMER_CONTACT" _
                                        & ",CLASS=@CLASS,EMAIL=@EMAIL,COMPANY_NAME=@COMPANY_NAME,NOTES=@NOTES" _
                                        & ",EXP_DATE=@EXP_DATE,DRIVERS_LICENSE=@DRIVERS_LICENSE" _
                                        & ",SOCIAL_SECURITY=@SOCIAL_SECURITY,CAR_MAKE=@CAR_MAKE,CAR_MODEL=@CAR_MODEL" _
                                        & ",CAR_YEAR=@CAR_YEAR,CAR_COLOR=@CAR_COLOR,CAR_LICENSE=@CAR_LICENSE" _
                                        & ",CUSTOM_1=@CUSTOM_1,CUSTOM_2=@CUSTOM_2,BOX_1=@BOX_1" _
                                        & ",BOX_2=@BOX_2,LIST_1=@LIST_1,LIST_2=@LIST_2,COUNTRY=@COUNTRY" _
                                        & ",PHOTO_2=@photo2 WHERE MEMBER_ID=@MEMBER_ID"
                                    Else
                                        ' Without either photo, the statement ends at COUNTRY
                                        ' followed by " WHERE".
                                        photosql = "Update [" & sqlsvr & "].[dbo].[TBL_MEMBERS] Set AUX_ID=@AUX_ID,LNAME=@LNAME,FNAME=@FNAME" & sp _
                                        & "ENROLL_DATE=@ENROLL_DATE,MEMBER_AUTH=@MEMBER_AUTH" _
                                        & ",MI=@MI,GENDER=@GENDER,ADDRESS1=@ADDRESS1,ADDRESS2=@ADDRESS2" _
                                        & ",CITY=@CITY,STATE=@STATE,ZIP=@ZIP,HOME_PHONE=@HOME_PHONE" _
                                        & ",ALT_PHONE=@ALT_PHONE,WORK_PHONE=@WORK_PHONE,WORK_EXT=@WORK_EXT,EMER_CONTACT=@EMER_CONTACT" _
                                        & ",CLASS=@CLASS,EMAIL=@EMAIL,COMPANY_NAME=@COMPANY_NAME,NOTES=@NOTES" _
                                        & ",EXP_DATE=@EXP_DATE,DRIVERS_LICENSE=@DRIVERS_LICENSE" _
                                        & ",SOCIAL_SECURITY=@SOCIAL_SECURITY,CAR_MAKE=@CAR_MAKE,CAR_MODEL=@CAR_MODEL" _
                                        & ",CAR_YEAR=@CAR_YEAR,CAR_COLOR=@CAR_COLOR,CAR_LICENSE=@CAR_LICENSE" _
                                        & ",CUSTOM_1=@CUSTOM_1,CUSTOM_2=@CUSTOM_2,BOX_1=@BOX_1" _
                                        & ",BOX_2=@BOX_2,LIST_1=@LIST_1,LIST_2=@LIST_2,COUNTRY=@COUNTRY" _
                                        & " WHERE MEMBER_ID=@MEMBER_ID"
                                    End If
                                End If

                                ' SqlClient binds parameters by name, so their order does not
                                ' matter here, unlike in the OLE DB branch.
                                Dim upd_cmd As New SqlClient.SqlCommand(photosql, cn)
                                ' As in the Access branch, only AUX_ID and the two names are
                                ' trimmed.
                                upd_cmd.Parameters.AddWithValue("@AUX_ID", frm.TextBox40.Text.Trim)
                                upd_cmd.Parameters.AddWithValue("@LNAME", frm.txtLname.Text.Trim)
                                upd_cmd.Parameters.AddWithValue("@FNAME", frm.txtFname.Text.Trim)
                                If frm.txtDob.Text.Trim <> "/  /" Then
                                    ' The SqlDbType.DateTime type accepts dates from 1753 onward.
                                    ' An earlier parsed date fails at execution, and the method
                                    ' returns False.
                                    upd_cmd.Parameters.Add("@DOB", SqlDbType.DateTime).Value = Convert.ToDateTime(frm.txtDob.Text.Trim)
                                End If
                                ' A blank or partial enrollment mask throws during conversion,
                                ' before anything is sent to the server.
                                upd_cmd.Parameters.Add("@ENROLL_DATE", SqlDbType.DateTime).Value = Convert.ToDateTime(frm.MaskedTextBox3.Text.Trim)
                                ' AddWithValue with a String infers NVarChar, so each text field
                                ' is sent as Unicode.
                                upd_cmd.Parameters.AddWithValue("@MEMBER_AUTH", frm.ComboBox10.Text)
                                upd_cmd.Parameters.AddWithValue("@MI", frm.TextBox24.Text)
                                upd_cmd.Parameters.AddWithValue("@GENDER", frm.ComboBox7.Text)
                                upd_cmd.Parameters.AddWithValue("@ADDRESS1", frm.TextBox8.Text)
                                upd_cmd.Parameters.AddWithValue("@ADDRESS2", frm.TextBox9.Text)
                                upd_cmd.Parameters.AddWithValue("@CITY", frm.TextBox10.Text)
                                upd_cmd.Parameters.AddWithValue("@STATE", frm.TextBox11.Text)
                                upd_cmd.Parameters.AddWithValue("@ZIP", frm.TextBox12.Text)
                                upd_cmd.Parameters.AddWithValue("@HOME_PHONE", frm.TextBox23.Text)
                                upd_cmd.Parameters.AddWithValue("@ALT_PHONE", frm.TextBox25.Text)
                                upd_cmd.Parameters.AddWithValue("@WORK_PHONE", frm.TextBox27.Text)
                                upd_cmd.Parameters.AddWithValue("@WORK_EXT", frm.TextBox29.Text)
                                upd_cmd.Parameters.AddWithValue("@EMER_CONTACT", frm.TextBox28.Text)
                                upd_cmd.Parameters.AddWithValue("@CLASS", frm.ComboBox8.Text)
                                upd_cmd.Parameters.AddWithValue("@EMAIL", frm.TextBox26.Text)
                                upd_cmd.Parameters.AddWithValue("@COMPANY_NAME", frm.TextBox7.Text)
                                upd_cmd.Parameters.AddWithValue("@NOTES", frm.RichTextBox1.Text)
                                ' The expiry date has the same DateTime range and parsing rules as
                                ' the other two dates.
                                upd_cmd.Parameters.Add("@EXP_DATE", SqlDbType.DateTime).Value = Convert.ToDateTime(frm.MaskedTextBox2.Text.Trim)
                                upd_cmd.Parameters.AddWithValue("@DRIVERS_LICENSE", frm.TextBox3.Text)
                                upd_cmd.Parameters.AddWithValue("@SOCIAL_SECURITY", frm.TextBox4.Text)
                                upd_cmd.Parameters.AddWithValue("@CAR_MAKE", frm.TextBox19.Text)
                                upd_cmd.Parameters.AddWithValue("@CAR_MODEL", frm.TextBox18.Text)
                                upd_cmd.Parameters.AddWithValue("@CAR_YEAR", frm.TextBox17.Text)
                                upd_cmd.Parameters.AddWithValue("@CAR_COLOR", frm.TextBox16.Text)
                                upd_cmd.Parameters.AddWithValue("@CAR_LICENSE", frm.TextBox20.Text)
                                upd_cmd.Parameters.AddWithValue("@CUSTOM_1", frm.ComboBox3.Text)
                                upd_cmd.Parameters.AddWithValue("@CUSTOM_2", frm.ComboBox4.Text)
                                upd_cmd.Parameters.AddWithValue("@BOX_1", frm.TextBox5.Text)
                                upd_cmd.Parameters.AddWithValue("@BOX_2", frm.TextBox6.Text)
                                upd_cmd.Parameters.AddWithValue("@LIST_1", frm.ComboBox5.Text)
                                upd_cmd.Parameters.AddWithValue("@LIST_2", frm.ComboBox6.Text)
                                upd_cmd.Parameters.AddWithValue("@COUNTRY", frm.ComboBox29.Text)
                                ' The visibility test must match the one used to pick photosql. A
                                ' named parameter without a matching placeholder is not an error
                                ' for SqlClient, but a placeholder without a parameter is.
                                If frm.imgClient2.Visible = True Then
                                    Dim m As New MemoryStream
                                    ' Throws if imgClient2 is visible without an image, which ends
                                    ' in the outer handler and False.
                                    frm.imgClient2.Image.Save(m, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Dim b As Byte() = m.ToArray
                                    ' SqlDbType.Binary with a byte array value takes its size from
                                    ' the array length.
                                    upd_cmd.Parameters.Add("@photo", SqlDbType.Binary).Value = b
                                    ' Same rule as in the Access branch: when this check fails,
                                    ' nothing is executed or cached, and the method returns False.
                                    If b.Length > 1000000 Then
                                        ' The message is shown before anything reaches the server.
                                        ' The connection is then disposed by the Using block.
                                        MsgBox("This image is too large. Images must be less than 1 Mb.")
                                        ' Returns the function's own unassigned value, False, not
                                        ' ret.
                                        Exit Function
                                    End If
                                    If profileCount > 1 Then
                                        ' Same index rule as the Access branch. A Label12 not
                                        ' starting with "(n " ends the save in False.
                                        Dim cnt As Integer = CInt(frm.Label12.Text.Trim.Split(" ")(0).TrimStart("(").Trim) - 1
                                        ' As in the Access branch, the first image is cached
                                        ' before the statement runs.
                                        profilearray(cnt).Image1 = b
                                    End If
                                End If
                                ' No size limit applies to the second image in this branch either.
                                If Not frm.PictureBox2.Image Is Nothing Then
                                    Dim m2 As New MemoryStream
                                    frm.PictureBox2.Image.Save(m2, System.Drawing.Imaging.ImageFormat.Jpeg)
                                    Dim b2 As Byte() = m2.ToArray
                                    ' Binary with the JPEG bytes of PictureBox2, re-encoded
                                    ' whatever its original format.
                                    upd_cmd.Parameters.Add("@photo2", SqlDbType.Binary).Value = b2
                                    If profileCount > 1 Then
                                        Dim cnt As Integer = CInt(frm.Label12.Text.Trim.Split(" ")(0).TrimStart("(").Trim) - 1
                                        ' Cached before execution, like Image1.
                                        profilearray(cnt).Image2 = b2
                                    End If
                                End If
                                ' SqlDbType.Int limits the ID to the Int32 range that CInt already
                                ' enforces. A larger value throws before the query runs.
                                upd_cmd.Parameters.Add("@MEMBER_ID", SqlDbType.Int).Value = CInt(frm.txtID.Text.Trim)
                                ' SqlException from execution, for example a date before 1753 or a
                                ' missing table, is caught here only to be rethrown.
                                Try
                                    ' The count of changed rows decides between the update path
                                    ' and the new-member path.
                                    Dim cnt2 As Integer = upd_cmd.ExecuteNonQuery()
                                    ' Any positive count counts as success. An ID shared by
                                    ' several rows would update all of them.
                                    If cnt2 > 0 Then
                                        ' Set before the cache update, which can still throw and
                                        ' turn the result into False.
                                        ret = True
                                        If profileCount > 1 Then
                                            ' The index is recomputed from Label12 with the same
                                            ' rule used for the images.
                                            Dim cnt As Integer = CInt(frm.Label12.Text.Trim.Split(" ")(0).TrimStart("(").Trim) - 1
                                            ' The cache copies of the fields are the untrimmed
                                            ' form values, as in the Access branch.
                                            profilearray(cnt).MemberId = frm.txtID.Text
                                            profilearray(cnt).AuxId = frm.TextBox40.Text
                                            profilearray(cnt).EnrollDate = frm.MaskedTextBox3.Text
                                            ' Stores the raw mask text of the date box, as the
                                            ' Access branch does.
                                            profilearray(cnt).DateOfBirth = frm.txtDob.Text
                                            profilearray(cnt).LNAME = frm.txtLname.Text
                                            profilearray(cnt).FNAME = frm.txtFname.Text
                                            profilearray(cnt).MEMBERAUTH = frm.ComboBox10.Text
                                            profilearray(cnt).MInitial = frm.TextBox24.Text
                                            profilearray(cnt).Gender = frm.ComboBox7.Text
                                            profilearray(cnt).Address1 = frm.TextBox8.Text
                                            profilearray(cnt).Address2 = frm.TextBox9.Text
                                            profilearray(cnt).City = frm.TextBox10.Text
                                            profilearray(cnt).State = frm.TextBox11.Text
                                            profilearray(cnt).Zip = frm.TextBox12.Text
                                            profilearray(cnt).HPhone = frm.TextBox23.Text
                                            profilearray(cnt).APhone = frm.TextBox25.Text
                                            profilearray(cnt).WPhone = frm.TextBox27.Text
                                            profilearray(cnt).WPhoneExt = frm.TextBox29.Text
                                            profilearray(cnt).Emergency = frm.TextBox28.Text
                                            profilearray(cnt).Classification = frm.ComboBox8.Text
                                            profilearray(cnt).Email = frm.TextBox26.Text
                                            profilearray(cnt).Company = frm.TextBox7.Text
                                            profilearray(cnt).Notes = frm.RichTextBox1.Text
                                            ' The expiry date is cached as typed, not as the
                                            ' parsed DateTime that was saved.
                                            profilearray(cnt).ExpDate = frm.MaskedTextBox2.Text
                                            profilearray(cnt).License = frm.TextBox3.Text
                                            profilearray(cnt).SSN = frm.TextBox4.Text
                                            profilearray(cnt).CarMake = frm.TextBox19.Text
                                            profilearray(cnt).CarModel = frm.TextBox18.Text
                                            profilearray(cnt).CarYear = frm.TextBox17.Text
                                            profilearray(cnt).CarColor = frm.TextBox16.Text
                                            profilearray(cnt).CarPlate = frm.TextBox20.Text
                                            profilearray(cnt).Custom1 = frm.ComboBox3.Text
                                            profilearray(cnt).Custom2 = frm.ComboBox4.Text
                                            profilearray(cnt).Box1 = frm.TextBox5.Text
                                            profilearray(cnt).Box2 = frm.TextBox6.Text
                                            profilearray(cnt).List1 = frm.ComboBox5.Text
                                            profilearray(cnt).List2 = frm.ComboBox6.Text
                                            ' Country is the last field copied into the cache.
                                            profilearray(cnt).Country = frm.ComboBox29.Text
                                        End If
                                    Else
                                        ' Same new-member path as in the Access branch, including
                                        ' the order of the restores on failure.
                                        If ValidateAuxId(frm.txtID.Text.Trim, -1) = False Then
                                            ' Keeps the current AUX_ID so that it can be restored
                                            ' if AddTrack fails.
                                            Dim hold_id As String = frm.TextBox40.Text.Trim
                                            ' The typed ID becomes the AUX_ID that AddTrack reads
                                            ' from the form.
                                            frm.TextBox40.Text = frm.txtID.Text.Trim
                                            ' txtID is cleared before AddTrack runs, as in the
                                            ' Access branch.
                                            frm.txtID.Text = ""
                                            ' AddTrack gets the modified form, and its Boolean
                                            ' alone decides the outcome.
                                            If AddTrack(frm) = True Then
                                                ' Runs only after a successful add, with Nothing for
                                                ' sender and arguments.
                                                frm.Button16_Click(Nothing, Nothing)
                                                ' A successful add is reported as a successful save.
                                                ret = True
                                            Else
                                                ' Puts the typed ID back into txtID before TextBox40
                                                ' is restored.
                                                frm.txtID.Text = frm.TextBox40.Text.Trim
                                                ' TextBox40 regains its value from before the
                                                ' attempt.
                                                frm.TextBox40.Text = hold_id
                                                ' ret is already False here. The explicit assignment
                                                ' keeps the result plain.
                                                ret = False
                                            End If

                                        End If
                                    End If
                                Catch ex As System.Data.SqlClient.SqlException
                                    ' Throw ex restarts the stack trace at this line. The
                                    ' exception then reaches the outer handler, which discards it.
                                    Throw ex
                                End Try
                                ' Closed here on the normal path. End Using disposes it in every
                                ' case.
                                cn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Every failure ends as False, so the caller cannot tell a bad date, a missing setting
            ' and a database error apart.
            ret = False
            ' Exit Function returns the function's own unassigned value, which is False. The value
            ' just put in ret is not what the caller receives.
            Exit Function
        End Try
        ' Returns the result of the chosen branch. It is True only after a changed row or a
        ' successful AddTrack.
        Return ret
    End Function


End Module
