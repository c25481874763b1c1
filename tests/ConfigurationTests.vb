Imports System.Net
Imports System.Net.Sockets

Public Class ConfigurationTests

    Public Sub New()
        UseNewCatalog()
    End Sub

    <Fact>
    Public Sub TheSettingsGoToOpscfgAndComeBack()
        ' Settings are written to opscfg.txt in the shared documents folder, so whatever the file
        ' held before is kept here to be put back at the end.
        Dim file As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\opscfg.txt"
        Dim before As String = If(IO.File.Exists(file), IO.File.ReadAllText(file), Nothing)
        Try
            ' Transform with key 123 applied twice gives back its input, and the check at the end
            ' of the test relies on that.
            Assert.Equal("abc", Common.Transform(Common.Transform("abc", "123"), "123"))
            Common.SetConfigurationSettings()
            Dim lines As String() = IO.File.ReadAllLines(file)
            Assert.Contains("dtkey=S", lines)
            Assert.Contains("dsvr=" & Catalog, lines)
            Assert.DoesNotContain(lines, Function(l) l.StartsWith("wname="))
            ' The setting is spoiled first so that only reading the file can make the last check
            ' pass; the value read is held in its Transform form, so one more Transform gives the
            ' catalog name back.
            SetSetting("dsvr", "Other")
            Common.GetConfigurationSettings()
            Assert.Equal(Catalog, Common.Transform(Global.BrasaVio.My.MySettings.Default.dsvr, "123"))
        Finally
            ' Put back the old file, or delete the one the test created.
            If before Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllText(file, before)
        End Try
    End Sub

    <Fact>
    Public Sub TestDBSBOpensOnlyAListeningServer()
        Assert.True(Common.TestDBSB(ServerAddress, False, Catalog, "sa", "secret"))
        ' Port 0 makes the system pick a free port, and once the listener stops nothing listens
        ' there, so the connection test against host,port has to fail.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim free As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Assert.False(Common.TestDBSB("127.0.0.1," & free, False, Catalog, "sa", "secret"))
    End Sub

    <Fact>
    Public Sub ValidateLocationTellsFilesAndFolders()
        ' GetTempFileName creates an empty file, so the path exists; ValidateLocation checks files
        ' and ValidateLocation2 checks folders.
        Dim file As String = Path.GetTempFileName()
        Assert.True(Common.ValidateLocation(file))
        Assert.False(Common.ValidateLocation(file & ".none"))
        Assert.True(Common.ValidateLocation2(Path.GetTempPath()))
        Assert.False(Common.ValidateLocation2(file))
    End Sub

    <Fact>
    Public Sub IsNumericIDTakesOnlyDigits()
        Assert.True(Common.IsNumericID("007"))
        For Each text As String In {"", Nothing, "-5", " 12", "1.0", "12a"}
            Assert.False(Common.IsNumericID(text))
        Next
    End Sub

    <Fact>
    Public Sub ValidateAuxIdTellsWhetherAnotherMemberHoldsTheId()
        ' The second argument is a member id to leave out, so the holder's own aux id does not
        ' count as taken by another member.
        Dim holder As Integer = AddMember("A7", "Lee", "Ann", New Date(1980, 1, 2), "Active", Date.Today.AddYears(1))
        Assert.False(Common.ValidateAuxId("B1"))
        Assert.False(Common.ValidateAuxId(" "))
        Assert.True(Common.ValidateAuxId("A7"))
        Assert.False(Common.ValidateAuxId("A7", holder))
        Assert.True(Common.ValidateAuxId("A7", holder + 1))
    End Sub

    <Fact>
    Public Sub TheLicenceCallsFailWithoutTheLicenceServer()
        ' With no licence server reachable there is no connection and the expiry is empty, and the
        ' MAC address is uppercase hex digits or nothing.
        Assert.False(Common.CheckConnection())
        Assert.Equal("", Common.GetExpDate("KEY"))
        Assert.Matches("^[0-9A-F]*$", Common.getMacAddress())
    End Sub

End Class
