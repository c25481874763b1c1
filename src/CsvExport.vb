Imports System.IO
Imports System.Text

Module CsvExport
    ''' <summary>
    ''' Writes the column headers and then one line per item, joining Text values with commas; a
    ''' value that holds a comma, a quote or a line break is quoted. Any exception, such as an
    ''' unwritable path, returns False. An existing file is overwritten.
    ''' </summary>
    Public Function ExportToCsv(WorkingFile As String, lv As ListView) As Boolean
        Try
            Dim line As StringBuilder = New StringBuilder()
            Dim head As String = String.Empty
            For i As Integer = 0 To lv.Columns.Count - 1
                head += String.Format("{0},", CsvField(lv.Columns(i).Text))
            Next
            ' Drops the trailing comma. With zero columns head is empty, Substring(0, -1) throws,
            ' and the function returns False.
            line.AppendLine(head.Substring(0, head.Length - 1))
            head = String.Empty
            For Each item As ListViewItem In lv.Items
                ' SubItems includes the item's own text as its first entry, so every row starts
                ' with the first column.
                For Each subItem As ListViewItem.ListViewSubItem In item.SubItems
                    head += String.Format("{0},", CsvField(subItem.Text))
                Next
                line.AppendLine(head.Substring(0, head.Length - 1))
                head = String.Empty
            Next
            Dim strm As StreamWriter = New StreamWriter(WorkingFile)
            ' WriteLine adds one more line break after the last AppendLine, so the file ends with
            ' an empty line.
            strm.WriteLine(line.ToString)
            strm.Flush()
            strm.Dispose()
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Puts a value that holds a comma, a quote or a line break in quotes, doubling its quotes.
    ''' </summary>
    Private Function CsvField(ByVal text As String) As String
        If text.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return text
        Return """" & text.Replace("""", """""") & """"
    End Function

End Module
