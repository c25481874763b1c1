' Three independent helpers: a database reachability check driven by encoded settings, a check-in
' notification email, and a network hardware address lookup. CheckDB reads the settings dtkey,
' dpkey, dsvr, daun, dun and dpwd, passes each one it uses through Common.Transform with the same
' second argument, and picks an OLE DB file connection or a SQL Server connection by the
' transformed type. Each routine catches its own exceptions: the functions fall back to False or
' an empty string, while SendEmail shows the error in a message box. The routines share no state.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports Newtonsoft.Json
Imports System.Drawing.Printing
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Net
Imports System.Net.NetworkInformation

Partial Module Common

#Region "Main"
    ''' <summary>
    ''' Returns True only when the configured database opens and passes a table check; every other
    ''' outcome, including a thrown exception, returns False.
    ''' </summary>
    Public Function CheckDB() As Boolean
        Try
            CheckDB = False
            ' An empty dtkey leaves the result False without opening any connection.
            If Not String.IsNullOrEmpty(My.Settings.dtkey) Then
                Dim ktype As String = Common.Transform(My.Settings.dtkey, "123")
                ' The transformed type "A" opens a file through the Microsoft.ACE.OLEDB.12.0
                ' provider and "S" builds a SQL Server connection string; any other value returns
                ' False.
                If ktype.Trim = "A" Then
                    Dim kpath As String
                    If My.Settings.dpkey.Trim.Length > 0 Then
                        kpath = Common.Transform(My.Settings.dpkey, "123")
                    Else
                        kpath = ""
                    End If
                    If kpath.Trim.Length > 0 Then
                        Using conn As New OleDbConnection
                        ' The path sits in double quotes inside the connection string, so a path
                        ' with spaces or semicolons stays one value.
                        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=""" & kpath & """;Persist Security Info=False;"
                        conn.Open()
                        If conn.State = ConnectionState.Open Then
                            Dim strSql As String
                            strSql = "SELECT * FROM TBL_WORKSTATION"
                            Dim cmndDB As OleDbCommand = New OleDbCommand(strSql, conn)
                            Dim rdrDB As OleDbDataReader = cmndDB.ExecuteReader()
                            ' Success here needs TBL_WORKSTATION to hold at least one row: an
                            ' empty table gives False, and a missing table throws and lands in the
                            ' catch.
                            If rdrDB.HasRows Then
                                CheckDB = True
                            Else
                                CheckDB = False
                            End If
                            conn.Close()
                        End If
                        End Using
                    End If
                ElseIf ktype.Trim = "S" Then
                    Dim kpath As String
                    ' dpkey supplies the Data Source and dsvr the Initial Catalog, so sServer ends
                    ' up holding the catalog name rather than the server.
                    kpath = Common.Transform(My.Settings.dpkey, "123")
                    If kpath.Trim.Length > 0 Then
                        Dim conString As String
                        Dim sServer As String = ""
                        Dim sUid As String = ""
                        Dim sPwd As String = ""
                        If My.Settings.dsvr.Trim.Length > 0 Then
                            sServer = Common.Transform(My.Settings.dsvr, "123")
                        Else
                            sServer = ""
                        End If
                        If My.Settings.daun.Trim.Length > 0 Then
                            Dim daun As String = Common.Transform(My.Settings.daun, "123")
                            ' Only the exact transformed value "yes" selects integrated security;
                            ' any other value, or an empty daun, falls back to user ID and
                            ' password, which stay empty when their settings are empty.
                            If daun = "yes" Then
                                conString = "Data Source=" & kpath & ";Initial Catalog=" & sServer & ";Integrated Security=SSPI;Connection Timeout=10"
                            Else
                                If My.Settings.dun.Trim.Length > 0 Then
                                    sUid = Common.Transform(My.Settings.dun, "123")
                                End If
                                If My.Settings.dpwd.Trim.Length > 0 Then
                                    sPwd = Common.Transform(My.Settings.dpwd, "123")
                                End If
                                conString = "Data Source=" & kpath & ";Initial Catalog=" & sServer & ";User ID=" & sUid & ";Password=" & sPwd & ";Connection Timeout=10"
                            End If
                        Else
                            If My.Settings.dun.Trim.Length > 0 Then
                                sUid = Common.Transform(My.Settings.dun, "123")
                            End If
                            If My.Settings.dpwd.Trim.Length > 0 Then
                                sPwd = Common.Transform(My.Settings.dpwd, "123")
                            End If
                            conString = "Data Source=" & kpath & ";Initial Catalog=" & sServer & ";User ID=" & sUid & ";Password=" & sPwd & ";Connection Timeout=10"
                        End If
                        If conString.Trim.Length > 0 Then
                            Using conn As New SqlClient.SqlConnection(conString)
                            conn.Open()
                            If conn.State = ConnectionState.Open Then
                                Dim strSql As String
                                ' On this path success means only that TBL_MEMBERS exists in the
                                ' catalog; unlike the TBL_WORKSTATION check, its rows are not
                                ' counted.
                                strSql = "SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = N'TBL_MEMBERS'"
                                Dim cmndDB As SqlCommand = New SqlCommand(strSql, conn)
                                Dim rdrDB As SqlDataReader = cmndDB.ExecuteReader()
                                If rdrDB.HasRows Then
                                    CheckDB = True
                                End If
                                conn.Close()
                            End If
                            End Using
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' A connection timeout, set to 10 seconds on the SQL path, or a missing provider also
            ' ends here as False.
            CheckDB = False
        End Try
    End Function

    ''' <summary>
    ''' Sends a plain-text message whose subject names the person and whose body is a single space;
    ''' nothing is returned, so callers cannot tell whether the mail went out.
    ''' </summary>
    Public Sub SendEmail(email As String, Fname As String, Lname As String, obj As Main)
        Try
            Dim client As SmtpClient = New SmtpClient()
            Dim message As MailMessage = New MailMessage()
            client.UseDefaultCredentials = False
            client.Credentials = New NetworkCredential("SMTP_USERNAME", "SMTP_PASSWORD")
            ' Port 587 with EnableSsl set sends over STARTTLS on the mail submission port.
            client.Port = 587
            client.EnableSsl = True
            client.Host = "smtp.sendgrid.net"

            ' To.Add throws on an empty or malformed address, and control moves to the catch.
            message.From = New MailAddress("tracker@checkin.example")
            message.To.Add(email)
            message.Subject = Fname & " " & Lname & " has checked in"
            message.IsBodyHtml = False
            message.Body = " "
            client.Send(message)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first physical address, as an unseparated hex string, from an interface that is
    ''' not loopback, PPP or tunnel and whose address is neither empty nor the one fixed value
    ''' skipped below. The interfaces are taken in the order GetAllNetworkInterfaces gives them, so
    ''' with several adapters the result depends on that order.
    ''' </summary>
    Public Function getMacAddress() As String
        Try
            Dim nics As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()
            Dim ni As NetworkInterface
            Dim sMacAddress As String = String.Empty
            For Each ni In nics
                Dim nt As NetworkInterfaceType = ni.NetworkInterfaceType
                If nt <> NetworkInterfaceType.Loopback AndAlso
                   nt <> NetworkInterfaceType.Ppp AndAlso
                   nt <> NetworkInterfaceType.Tunnel Then
                    If ni.GetPhysicalAddress().ToString() <> String.Empty And
                        ni.GetPhysicalAddress().ToString() <> "00000000000000E0" Then
                        sMacAddress = ni.GetPhysicalAddress().ToString()
                        Exit For
                    End If
                End If
            Next
            Return sMacAddress
        Catch ex As Exception
            ' An empty string comes back both when no interface qualifies and when enumeration
            ' throws, so callers cannot tell these apart.
            Return String.Empty
        End Try
    End Function
#End Region
End Module
