Imports System.Data.SqlClient
Imports SqlServerStandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the SQL Server stand-in once for the test run, points the program's settings at a new
''' catalog of it, and writes the rows that a test needs.
''' </summary>
Public Module TestDatabase
    ''' <summary>
    ''' Shared by every test class and created only on the first UseNewCatalog call, so the server
    ''' starts once per run.
    ''' </summary>
    Private server As TdsServer
    Public Catalog As String

    Public ReadOnly Property ServerAddress As String
        Get
            ' SQL Server's "host,port" data source form, using the port the running server
            ' reports.
            Return "127.0.0.1," & server.Port
        End Get
    End Property

    Public Sub UseNewCatalog()
        If server Is Nothing Then
            Dim dir As String = Path.Combine(Path.GetTempPath(), "brasavio-tests-" & Guid.NewGuid.ToString("N"))
            ' The server gets a fresh temporary data folder and the schema.sql copied next to the
            ' test binaries.
            server = New TdsServer(0, dir, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql"))
            server.Start()
        End If
        ' A new name on each call gives each test class its own catalog. The leading "T" keeps the
        ' name from starting with a digit.
        Catalog = "T" & Guid.NewGuid.ToString("N")
        ' These values match the credentials that Exec and Query put in their own connection
        ' string.
        SetSetting("dtkey", "S")
        SetSetting("dpkey", ServerAddress)
        SetSetting("dsvr", Catalog)
        SetSetting("daun", "no")
        SetSetting("dun", "sa")
        SetSetting("dpwd", "secret")
        ' Resets shared program state, so a workstation name set by one test, such as "Desk2",
        ' does not carry into the next.
        Common.wname = ""
        Common.profileCount = 0
        Common.visitid = ""
    End Sub

    Public Sub SetSetting(ByVal name As String, ByVal value As String)
        ' Callers pass plain values. Each one is run through Common.Transform before it is stored.
        Global.BrasaVio.My.MySettings.Default(name) = Common.Transform(value, "123")
    End Sub

    Private Function Command(ByVal c As SqlConnection, ByVal sql As String, ByVal values As Object()) As SqlCommand
        Dim cmd As New SqlCommand(sql, c)
        For i As Integer = 0 To values.Length - 1
            ' Parameters are named @p0, @p1 and so on by position, and Nothing is sent as
            ' DBNull.Value so that it becomes SQL NULL.
            cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
        Next
        Return cmd
    End Function

    Public Function Exec(ByVal sql As String, ParamArray values As Object()) As Integer
        ' Opens a fresh connection on each call and returns the number of rows affected.
        Using c As New SqlConnection("Data Source=" & ServerAddress & ";Initial Catalog=" & Catalog & ";User ID=sa;Password=secret")
            c.Open()
            Return Command(c, sql, values).ExecuteNonQuery()
        End Using
    End Function

    Public Function Query(ByVal sql As String, ParamArray values As Object()) As DataTable
        Using c As New SqlConnection("Data Source=" & ServerAddress & ";Initial Catalog=" & Catalog & ";User ID=sa;Password=secret")
            c.Open()
            Dim t As New DataTable
            ' Load reads every row before Using closes the connection, so the returned table stays
            ' usable.
            t.Load(Command(c, sql, values).ExecuteReader())
            Return t
        End Using
    End Function

    ''' <summary>Adds a member and returns its MEMBER_ID.</summary>
    Public Function AddMember(ByVal aux As String, ByVal lname As String, ByVal fname As String, ByVal dob As Date, ByVal auth As String, ByVal expires As Date) As Integer
        Exec("INSERT INTO TBL_MEMBERS (AUX_ID,LNAME,FNAME,DOB,ENROLL_DATE,EXP_DATE,MEMBER_AUTH) VALUES (@p0,@p1,@p2,@p3,@p4,@p5,@p6)", aux, lname, fname, dob, Date.Today, expires, auth)
        ' The highest MEMBER_ID is taken as the new row's id. This holds because tests do not
        ' insert at the same time.
        Return CInt(Query("SELECT MAX(MEMBER_ID) AS ID FROM TBL_MEMBERS").Rows(0)("ID"))
    End Function

    ''' <summary>The program's tracking window (its default instance), new and shown.</summary>
    Public Function ShowNewMain() As Main
        ' Clearing the default instance makes the My.Forms accessor build a new Main on the next
        ' read. DoEvents lets its load and show handlers run before the tests look at it.
        Global.BrasaVio.My.MyProject.Forms.Main = Nothing
        Dim f As Main = Global.BrasaVio.My.MyProject.Forms.Main
        f.Show()
        Application.DoEvents()
        Return f
    End Function
End Module
