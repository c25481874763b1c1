' Exports the member table to a quoted CSV file and writes stored photos beside it as JPEG files.
' ExportData decodes stored settings through Transform to choose a back end: an Access database
' file through OLE DB, or a SQL Server database through SqlClient. The list box supplies the
' columns and the text box supplies the output path. Both branches follow the same steps: build
' the column list, query TBL_MEMBERS, write a header row, then write one row per record, replacing
' each photo cell with the name of the image file it saved.
Imports DirectShowLib.DsDevice
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.IO
Imports Newtonsoft.Json

Partial Module Common

#Region "export data"
  ''' <summary>
  ''' Returns the number of data rows written, not counting the header. It returns 0 in these cases:
  ''' the decoded type is neither "A" nor "S", the path setting is blank, the query returns no rows
  ''' (no file is then created), or any exception occurs. Each list item must contain a "-" with the
  ''' column name after it. MEMBER_ID must be among the selected columns whenever PHOTO_1 or PHOTO_2
  ''' is, because the photo file names are read from it.
  ''' </summary>
  Function ExportData(ByVal lst As ListBox, ByVal txt As TextBox) As Integer
    Dim X As Integer
    Dim Y As Integer
    Dim fld As String
    Dim access_con As OleDbConnection
    Dim selfields As String
    Dim sql As String
    Dim access_cmd As OleDbCommand
    Dim access_read As OleDbDataReader
    Dim itm As Object
    Dim st As IO.Stream
    Dim data, photodir As String
    Dim flds() As String
    Dim picdata As String
    Dim photoBytes() As Byte
    Dim photoBytes2 As Byte()
    Dim con_str As String
    Dim con_sql As SqlConnection
    Dim server, userid, password As String
    Dim selected_fields As String
    Dim sql_sql As String
    Dim sql_cmd As SqlCommand
    Dim sql_read As SqlDataReader

    Try
      Y = 0
      '
      If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
        ' The decoded dtkey selects the back end: "A" takes the Access branch, "S" takes the SQL
        ' Server branch, and any other value exports nothing.
        fld = Transform(My.Settings.dtkey, "123")
        '
        If fld.Trim = "A" Then
          '
          If My.Settings.dpkey.Trim.Length > 0 Then
            ' For Access the decoded dpkey is the database file path; a blank setting leaves fld
            ' empty, so nothing is opened.
            fld = Transform(My.Settings.dpkey, "123")
          Else
            fld = ""
          End If
          '
          If fld.Trim.Length > 0 Then
            '
            '  LOCATION -----------------------------------------------------------------------------
            '
            access_con = New OleDbConnection
            ' The path is wrapped in double quotes so that a path containing spaces or semicolons
            ' stays a single Data Source value.
            access_con.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & fld & """;" &
                                           "Persist Security Info=False;"
            access_con.Open()

            If access_con.State = ConnectionState.Open Then

              selfields = ""
              ' Each item's text is split on "-" and the second piece is kept, so "3 - FIRST_NAME"
              ' gives "FIRST_NAME"; any text after a second "-" is dropped.
              For Each itm In lst.Items
                selfields &= itm.ToString.Split("-")(1).Trim & ","
              Next
              ' Drops the trailing comma. An empty list makes the length -1 here, so the call
              ' throws and the catch returns 0.
              selfields = selfields.Substring(0, Len(selfields) - 1)

              ' Each name is wrapped in brackets, with any "]" doubled so it stays inside the
              ' identifier: "MEMBER_ID,PHOTO_1" becomes SELECT [MEMBER_ID],[PHOTO_1] FROM
              ' TBL_MEMBERS.
              sql = "SELECT [" & selfields.Replace("]", "]]").Replace(",", "],[") & "] FROM TBL_MEMBERS"

              access_cmd = New OleDbCommand(sql, access_con)
              access_read = access_cmd.ExecuteReader()
              '
              If access_read.HasRows Then
                data = ""
                photodir = txt.Text.Trim
                ' Keeps everything up to and including the last backslash as the photo folder, so
                ' "C:\out\members.csv" gives "C:\out\". A path with no backslash gives index -1 +
                ' 1 = 0, an empty folder, so photos are saved relative to the current directory.
                photodir = photodir.Substring(0, photodir.LastIndexOf("\") + 1)

                ' FileMode.Create replaces any existing file at this path.
                st = File.Open(txt.Text.Trim, FileMode.Create)
                If Not st Is Nothing Then
                  Using sw As New StreamWriter(st)
                    ' Splitting the list again gives the column names in query order; they are
                    ' used both for the header and to read each cell by name.
                    flds = selfields.Split(",")
                    For X = 0 To flds.Count - 1
                      If X = flds.Count - 1 Then
                        data &= ControlChars.Quote & flds(X) & ControlChars.Quote
                      Else
                        data &= ControlChars.Quote & flds(X) & ControlChars.Quote & ","
                      End If
                    Next
                    sw.WriteLine(data)
                    '
                    While access_read.Read
                      data = ""
                      '
                      For X = 0 To flds.Count - 1
                        '
                        picdata = access_read(flds(X)).ToString.Trim
                        '
                        If flds(X).Trim.ToLower = "aux_id" AndAlso
                           picdata.Trim.Length > 0 Then
                          ' AUX_ID values are exported in upper case; the column-name test ignores
                          ' case.
                          picdata = picdata.Trim.ToUpper
                        End If
                        '
                        If (flds(X).Trim.ToLower = "photo_1" AndAlso
                            picdata.Trim.Length > 0) Then
                          ' For a photo column the text read above serves only as a non-empty
                          ' test, and the raw bytes are read again here. The cell then holds the
                          ' MEMBER_ID value plus ".jpg", e.g. 42.jpg. The image is re-encoded as
                          ' JPEG into the photo folder, overwriting any file of that name. Bytes
                          ' that are not a readable image throw, and the export returns 0.
                          photoBytes = access_read(flds(X))
                          If photoBytes.Length > 0 Then
                            picdata = access_read("MEMBER_ID").ToString.Trim & ".jpg"
                            Using img As Image = Image.FromStream(New MemoryStream(photoBytes))
                              img.Save(photodir & picdata, ImageFormat.Jpeg)
                            End Using
                          End If
                        End If

                        If (flds(X).Trim.ToLower = "photo_2" AndAlso
                            picdata.Trim.Length > 0) Then
                          ' PHOTO_2 follows the same steps but names its file with an "_id.jpg"
                          ' suffix, e.g. 42_id.jpg, so the two photos of one member get separate
                          ' files.
                          photoBytes2 = access_read(flds(X))
                          If photoBytes2.Length > 0 Then
                            picdata = access_read("MEMBER_ID").ToString.Trim & "_id.jpg"
                            Using img As Image = Image.FromStream(New MemoryStream(photoBytes2))
                              img.Save(photodir & picdata, ImageFormat.Jpeg)
                            End Using
                          End If
                        End If

                        ' A quote inside the value is doubled, as CSV asks.
                        picdata = picdata.Replace(ControlChars.Quote, ControlChars.Quote & ControlChars.Quote)
                        ' Uses the same layout as the header: every cell quoted, with commas only
                        ' between cells.
                        If X = flds.Count - 1 Then
                          data &= ControlChars.Quote & picdata & ControlChars.Quote
                        Else
                          data &= ControlChars.Quote & picdata & ControlChars.Quote & ","
                        End If

                      Next
                      '
                      sw.WriteLine(data)
                      ' Counts only data rows; this count becomes the return value.
                      Y += 1
                    End While
                    sw.Close()
                  End Using
                  st.Close()
                End If     ' file stream
              End If      ' has rows
              access_read.Close()
              access_con.Close()

            End If      ' connection open
          End If        ' length
        Else
          If fld.Trim = "S" Then
            '
            fld = Transform(My.Settings.dpkey, "123")
            If fld.Trim.Length > 0 Then
              '
              '  reset path to database server
              '
              server = ""
              If My.Settings.dsvr.Trim.Length > 0 Then
                server = Transform(My.Settings.dsvr, "123")
              Else
                server = ""
              End If
              userid = ""
              password = ""
              If My.Settings.daun.Trim.Length > 0 Then
                ' Only a decoded daun of exactly "yes" selects Windows authentication. Any other
                ' value, or a blank daun, uses the decoded dun and dpwd, each left empty when its
                ' setting is blank.
                If Transform(My.Settings.daun, "123") = "yes" Then
                  con_str = "Data Source=" & fld & ";Initial Catalog=" & server & ";Integrated Security=SSPI"
                Else
                  If My.Settings.dun.Trim.Length > 0 Then
                    userid = Transform(My.Settings.dun, "123")
                  End If
                  If My.Settings.dpwd.Trim.Length > 0 Then
                    password = Transform(My.Settings.dpwd, "123")
                  End If
                  con_str = "Data Source=" & fld & ";Initial Catalog=" & server & ";User ID=" & userid & ";Password=" & password
                End If
              Else
                If My.Settings.dun.Trim.Length > 0 Then
                  userid = Transform(My.Settings.dun, "123")
                End If
                If My.Settings.dpwd.Trim.Length > 0 Then
                  password = Transform(My.Settings.dpwd, "123")
                End If
                con_str = "Data Source=" & fld & ";Initial Catalog=" & server & ";User ID=" & userid & ";Password=" & password
              End If
              If con_str.Trim.Length > 0 Then
                con_sql = New SqlConnection(con_str)
                con_sql.Open()
                If con_sql.State = ConnectionState.Open Then

                  selected_fields = ""
                  For Each itm In lst.Items
                    selected_fields &= itm.ToString.Split("-")(1).Trim & ","
                  Next
                  selected_fields = selected_fields.Substring(0, Len(selected_fields) - 1)

                  ' Builds a three-part name: catalog "Members" with fields "MEMBER_ID,PHOTO_1"
                  ' gives SELECT [MEMBER_ID],[PHOTO_1] FROM [Members].[dbo].[TBL_MEMBERS]. A "]"
                  ' in the catalog name is doubled just as in the column names.
                  sql_sql = "SELECT [" & selected_fields.Replace("]", "]]").Replace(",", "],[") & "] FROM [" & server.Replace("]", "]]") & "].[dbo].[TBL_MEMBERS]"

                  sql_cmd = New SqlCommand(sql_sql, con_sql)
                  sql_read = sql_cmd.ExecuteReader()
                  '
                  If sql_read.HasRows Then
                    data = ""
                    ' From here the SQL Server branch repeats the Access steps: the same folder,
                    ' file, header, cell rules and photo file names.
                    photodir = txt.Text.Trim
                    photodir = photodir.Substring(0, photodir.LastIndexOf("\") + 1)

                    st = File.Open(txt.Text.Trim, FileMode.Create)
                    If Not st Is Nothing Then
                      Using sw As New StreamWriter(st)
                        flds = selected_fields.Split(",")
                        For X = 0 To flds.Count - 1
                          If X = flds.Count - 1 Then
                            data &= ControlChars.Quote & flds(X) & ControlChars.Quote
                          Else
                            data &= ControlChars.Quote & flds(X) & ControlChars.Quote & ","
                          End If
                        Next
                        sw.WriteLine(data)
                        '
                        While sql_read.Read
                          data = ""
                          '
                          For X = 0 To flds.Count - 1
                            '
                            picdata = sql_read(flds(X)).ToString.Trim
                            '
                            If flds(X).Trim.ToLower = "aux_id" AndAlso
                           picdata.Trim.Length > 0 Then
                              picdata = picdata.Trim.ToUpper
                            End If
                            '
                            If (flds(X).Trim.ToLower = "photo_1" AndAlso
                                picdata.Trim.Length > 0) Then
                              photoBytes = sql_read(flds(X))
                              If photoBytes.Length > 0 Then
                                picdata = sql_read("MEMBER_ID").ToString.Trim & ".jpg"
                                Using img As Image = Image.FromStream(New MemoryStream(photoBytes))
                                  img.Save(photodir & picdata, ImageFormat.Jpeg)
                                End Using
                              End If
                            End If

                            If (flds(X).Trim.ToLower = "photo_2" AndAlso
                                picdata.Trim.Length > 0) Then
                              photoBytes2 = sql_read(flds(X))
                              If photoBytes2.Length > 0 Then
                                picdata = sql_read("MEMBER_ID").ToString.Trim & "_id.jpg"
                                Using img As Image = Image.FromStream(New MemoryStream(photoBytes2))
                                  img.Save(photodir & picdata, ImageFormat.Jpeg)
                                End Using
                              End If
                            End If

                            picdata = picdata.Replace(ControlChars.Quote, ControlChars.Quote & ControlChars.Quote)
                            If X = flds.Count - 1 Then
                              data &= ControlChars.Quote & picdata & ControlChars.Quote
                            Else
                              data &= ControlChars.Quote & picdata & ControlChars.Quote & ","
                            End If

                          Next
                          '
                          sw.WriteLine(data)
                          Y += 1
                        End While
                        sw.Close()
                      End Using
                      st.Close()
                    End If     ' file stream
                  End If      ' has rows
                  ' The reader is closed before its connection, in the same order as the Access
                  ' branch.
                  sql_read.Close()
                  con_sql.Close()

                End If      ' connection open
              End If      ' connection string blank
            End If      ' path blank
          End If      ' database
        End If      ' database type
      End If      ' regkey letter blank

      '
      Return Y
      '
    Catch ex As Exception
      ' Any failure returns 0, the same result as a table with no rows, and a partly written file
      ' or photos may remain. The connection is closed, and its reader with it.
      If access_con IsNot Nothing Then access_con.Close()
      If con_sql IsNot Nothing Then con_sql.Close()
      Return 0
    End Try
  End Function


#End Region

End Module
