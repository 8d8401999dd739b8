Imports System.ServiceModel

''' <summary>
''' The Core service's jobs through WCF clients (the library's CoreClient, CoreServiceEmbeddedClient
''' and CoreUIClient) against the service's own classes hosted by CoreFixture.
''' </summary>
Public Class CoreServiceTests
    Implements IClassFixture(Of CoreFixture)

    ''' <summary>
    ''' The fixture instance that xUnit passes to every test in this class. All these tests
    ''' therefore share one database and one SystemManager.
    ''' </summary>
    Private ReadOnly F As CoreFixture

    Public Sub New(Fixture As CoreFixture)
        F = Fixture
    End Sub

    ''' <summary>
    ''' The InstanceContext wraps the Events object that receives this client's callbacks. A new
    ''' Events is made when none is given. Security None matches the host's binding.
    ''' </summary>
    Private Shared Function Core(Optional Ev As Events = Nothing) As CoreClient
        Return New CoreClient(New InstanceContext(If(Ev, New Events)), New NetTcpBinding(SecurityMode.None), New EndpointAddress(CoreFixture.CoreUri))
    End Function

    ''' <summary>
    ''' Plain HTTP client with no callback channel.
    ''' </summary>
    Private Shared Function Embedded() As CoreServiceEmbeddedClient
        Return New CoreServiceEmbeddedClient(New BasicHttpBinding(), New EndpointAddress(CoreFixture.EmbeddedUri))
    End Function

    ''' <summary>
    ''' A duplex client, so an Events object is required.
    ''' </summary>
    Private Shared Function UI(Ev As Events) As CoreUIClient
        Return New CoreUIClient(New InstanceContext(Ev), New NetTcpBinding(SecurityMode.None), New EndpointAddress(CoreFixture.UIUri))
    End Function

    ''' <summary>
    ''' Builds the pallet EPC hex string for a handling unit. Tests use it both as an asset's
    ''' RFIDEPC and as an observation's EPC.
    ''' </summary>
    Private Shared Function Tag(HN As String) As String
        Return New QuataRen96(QuataRen96.FilterValues.Pallet, HN, QuataRen96.TagType.TagType1, QuataRen96.Plant.Plant_3).GetHexStringFull()
    End Function

    ''' <summary>
    ''' Every string field is set to an empty string, with antenna 1 on portal "1".
    ''' </summary>
    Private Shared Function Obs(EPC As String, ObsType As Observation.ObservationType) As Observation
        Return New Observation With {.EPCData = EPC, .ObsType = ObsType, .Antenna = 1, .Portal = "1", .ObservationTime = Date.Now,
                                     .SerializedTID = "", .HN = "", .Location = "", .Status = "", .UserId = "", .Code1 = ""}
    End Function

    ''' <summary>
    ''' The failure message reads as "&lt;ErrCode&gt;: &lt;ErrMsg&gt;".
    ''' </summary>
    Private Shared Sub Ok(Reply As CoreMessage)
        Assert.False(Reply.IsError, Reply.ErrCode.ToString() & ": " & Reply.ErrMsg)
    End Sub

    <Fact>
    Public Sub Start_LoadsStations_And_AllContractsGiveVersion()
        Dim c = Core(), e = Embedded(), u = UI(New Events)
        Dim v = c.GetVersion()
        Assert.False(String.IsNullOrEmpty(v))
        Assert.Equal(v, e.GetVersion())
        Assert.Equal(v, u.GetVersion())
        Assert.Equal({"Station1", "Station2", "Station3"}, u.GetAllStations().Select(Function(s) s.Name).OrderBy(Function(n) n))
        Dim db = u.GetServiceStatuses().First(Function(s) s.ServiceName = "RenroVo_QuataRen")
        Assert.True(db.IsOpen)
        ' The fixture has no customer database.
        Assert.False(u.GetServiceStatuses().First(Function(s) s.ServiceName = "RenroVo_CustomerDataBase").IsOpen)
        ' Abort ends each channel at once, without WCF's closing exchange.
        c.Abort() : e.Abort() : u.Abort()
    End Sub

    <Fact>
    Public Sub AuthenticateStation_RefusesUnknownKey_UnlicensedStation_And_LicenceThatDoesNotValidate()
        Dim c = Core(), e = Embedded()
        ' The service runs in this process, so SystemManager's station list can be read directly.
        Dim online = Function(n As String) SystemManager.GetAllStations().First(Function(s) s.Name = n).IsOnLine
        Dim r = c.AuthenticateStation("NO-SUCH-KEY")
        Assert.Equal(ErrorCode.StnNotLicensed, r.ErrCode)
        Assert.Equal("Station Not Licensed", r.ErrMsg)
        r = c.AuthenticateStation("KEY1")
        Assert.Equal(ErrorCode.StnNotLicensed, r.ErrCode)
        Assert.False(online("Station1"))
        r = e.AuthenticateStation("KEY2")
        Assert.Equal(ErrorCode.ActivationKeyInvalid, r.ErrCode)
        Assert.Equal("Activation Key is Invalid", r.ErrMsg)
        Assert.Null(r.AuthToken)
        Assert.False(online("Station2"))
        Assert.Equal(ErrorCode.LicenseNotFound, e.AuthenticateStationDorado("NO-SUCH-KEY").ErrCode)
        Assert.Equal(ErrorCode.InvalidLicenseKeyLength, e.AuthenticateStationDorado("KEY2").ErrCode)
        Assert.False(online("Station2"))
        Assert.IsType(Of DBNull)(F.Sql("SELECT AuthToken FROM StationMaster WHERE Name = 'Station2'"))
        c.Abort() : e.Abort()
    End Sub

    <Fact>
    Public Sub LogObservation_CreatesAsset_MovesLoadStatus_And_TellsSubscribers()
        Dim ev As New Events
        Dim subscriber = Core(ev)
        subscriber.Subscribe()
        Dim c = Core(), t = F.Token("Station1"), epc = Tag("A0000000047")

        Ok(c.LogObservation(t, Obs(epc, Observation.ObservationType.TagVerificationPrinted)))
        Dim a = c.AssetMaster_GetByAssetId(t, "A0000000047")
        Ok(a)
        Assert.Equal("Station1", a.LastSeenStation)
        Assert.Equal(epc, a.RFIDEPC)

        a.LoadStatus = "Ready"
        Ok(c.AssetMaster_Upsert(t, a))
        Ok(c.LogObservation(t, Obs(epc, Observation.ObservationType.MasterCylinder)))
        Assert.Equal("In Process", c.AssetMaster_GetByAssetId(t, "A0000000047").LoadStatus)
        Ok(c.LogObservation(t, Obs(epc, Observation.ObservationType.LoadLoggedOff)))
        Dim done = c.AssetMaster_GetByAssetId(t, "A0000000047")
        Assert.Equal("Loaded", done.LoadStatus)
        Assert.Equal("Reprinted", done.Status)

        ' Exactly two LoadStatus callbacks are expected, in the order In Process then Loaded.
        CoreFixture.WaitFor(Function() ev.Received.OfType(Of LoadStatus)().Count() = 2)
        Assert.Equal({"In Process", "Loaded"}, ev.Received.OfType(Of LoadStatus)().Select(Function(s) s.LoadStatus))
        ' Three observations are logged for this EPC and station.
        Assert.Equal(3L, F.Sql("SELECT COUNT(*) FROM ObservationLog WHERE RFIDEPC = @p0 AND StationName = 'Station1'", epc))

        Dim act = c.GetStationActivity(t, "Station1")
        Ok(act)
        ' At least three, because other tests in the class may also have logged for Station1 in
        ' the shared database.
        Assert.True(act.RFIDTagReadInfoList.Count >= 3)
        Assert.All(act.RFIDTagReadInfoList, Sub(i) Assert.Equal("Station1", i.StationName))
        Assert.Contains(act.RFIDTagReadInfoList, Function(i) i.HN = "A0000000047")
        subscriber.Unsubscribe()
        subscriber.Abort() : c.Abort()
    End Sub

    <Fact>
    Public Sub AssetMaster_UpsertAndGetByIdStatusAndLoadDate()
        Dim c = Core(), e = Embedded(), t = F.Token("Station1")
        Dim a As New Asset With {.AssetId = "H0000000001", .HN = "H0000000001", .RFIDEPC = Tag("H0000000001"), .Status = "Printed",
                                 .LoadDate = Date.Today.AddHours(10), .LoadStatus = "Ready", .TagType = QuataRen96.TagType.TagType1}
        Ok(c.AssetMaster_Upsert(t, a))
        a.Notes = "second"
        Ok(e.AssetMaster_Upsert(t, a))
        Assert.Equal(1L, F.Sql("SELECT COUNT(*) FROM AssetMaster WHERE AssetID = 'H0000000001'"))
        Assert.Equal("second", e.AssetMaster_GetByAssetId(t, "H0000000001").Notes)
        Assert.Contains(c.AssetMaster_GetByStatus(t, "Printed").AssetList, Function(x) x.AssetId = "H0000000001")
        Assert.Contains(c.AssetMaster_GetByLoadDate(t, Date.Today).AssetList, Function(x) x.AssetId = "H0000000001")
        Assert.Contains(e.AssetMaster_GetByLoadDate(t, Date.Today).AssetList, Function(x) x.AssetId = "H0000000001")
        Assert.DoesNotContain(c.AssetMaster_GetByLoadDate(t, Date.Today.AddDays(1)).AssetList, Function(x) x.AssetId = "H0000000001")
        Assert.Equal(ErrorCode.NotFound, c.AssetMaster_GetByAssetId(t, "H9999999999").ErrCode)
        c.Abort() : e.Abort()
    End Sub

    <Fact>
    Public Sub PrintLabel_InsertUpdateDeleteAndGets()
        Dim c = Core(), t = F.Token("Station1")
        Dim l As New LabelPrint With {.AssetId = "H0000000002", .AssetType = 1, .LabelField1Val = "F1", .LabelField2Val = "F2", .LabelField3Val = "F3",
                                      .LabelField4Val = "F4", .LabelField5Val = "F5", .LabelField6Val = "F6", .PrinterIPAddress = "127.0.0.1",
                                      .PrintLabel = True, .ReprintLabel = False, .QtyToPrint = 2, .OrigPrintDate = Date.Now, .TimeStamp = Date.Now}
        Ok(c.PrintLabel_Insert(t, l))
        Assert.Contains(c.PrintLabel_GetByPrintLabel(t, True).PrintLabelList, Function(x) x.AssetId = "H0000000002")
        l.ReprintLabel = True
        l.QtyToPrint = 3
        Ok(c.PrintLabel_Update(t, l))
        Assert.Contains(c.PrintLabel_GetByReprintLabel(t, True).PrintLabelList, Function(x) x.AssetId = "H0000000002")
        Dim got = c.PrintLabel_GetByAssetId(t, "H0000000002")
        Ok(got)
        Assert.Equal(3, got.PrintLabelList.Single().QtyToPrint)
        Ok(c.PrintLabel_Delete(t, "H0000000002"))
        Assert.Empty(c.PrintLabel_GetByAssetId(t, "H0000000002").PrintLabelList)
        c.Abort()
    End Sub

    <Fact>
    Public Sub StationCalls_BehindToken()
        Dim c = Core(), e = Embedded(), t = F.Token("Station2")
        Dim all = c.StationMaster_GetAll(t)
        Ok(all)
        Assert.Equal({"Station1", "Station2"}, all.StnMasterList.Select(Function(s) s.Name).OrderBy(Function(n) n))

        Dim m = all.StnMasterList.First(Function(s) s.Name = "Station2")
        m.Description = "Two updated"
        Ok(c.StationMaster_Update(t, m))
        Assert.Equal("Two updated", F.Sql("SELECT Description FROM StationMaster WHERE Name = 'Station2'"))

        Ok(e.SetStationStatus(t, New StationStatus With {.IsEnabled = True, .IsRunning = True}))
        ' A status of enabled and running must bring Station2 online in SystemManager.
        CoreFixture.WaitFor(Function() SystemManager.GetAllStations().First(Function(s) s.Name = "Station2").IsOnLine)

        e.StationLogOff(t)
        Assert.IsType(Of DBNull)(F.Sql("SELECT AuthToken FROM StationMaster WHERE Name = 'Station2'"))
        Assert.Equal(ErrorCode.StationDoesNotExist, c.SetStationStatus(t, New StationStatus).ErrCode)
        c.Abort() : e.Abort()
    End Sub

    <Fact>
    Public Sub UI_StationsAndAntennas_WithCallbacks()
        Dim ev As New Events
        Dim u = UI(ev), c = Core()
        u.Subscribe()

        Assert.True(u.InsertStation(New StationMaster With {.Name = "Station9", .StationType = "Printer", .Description = "Nine", .ActivationKey = "KEY9", .LicenseKey = ""}))
        Assert.True(u.UpdateStationList())
        CoreFixture.WaitFor(Function() ev.Received.OfType(Of Tuple(Of StationEventType, StationInfo)).Any(Function(x) x.Item1 = StationEventType.Added AndAlso x.Item2.Name = "Station9"))
        Dim nine = u.GetStationList().First(Function(s) s.Name = "Station9")
        nine.Description = "Nine updated"
        Assert.True(u.UpdateStation(nine))
        Assert.Equal("Nine updated", u.GetStationList().First(Function(s) s.Name = "Station9").Description)
        Assert.True(u.DeleteStation("Station9"))
        Assert.True(u.UpdateStationList())
        CoreFixture.WaitFor(Function() ev.Received.OfType(Of Tuple(Of StationEventType, StationInfo)).Any(Function(x) x.Item1 = StationEventType.Removed AndAlso x.Item2.Name = "Station9"))

        Dim ant As New AntennaMaster With {.StationName = "Station1", .PortalName = "1", .AntennaID = 1, .RFIDAntenna = 1, .TxPower = 30.5, .RxSensitivity = -70, .Enabled = True, .TimeStamp = Date.Now}
        Assert.True(u.InsertAntennaMaster(ant))
        ant.TxPower = 25
        Assert.True(u.UpdateAntennaMaster(ant))
        Assert.Equal(25.0, u.GetAntennaMasterList("Station1").Single().TxPower)
        Dim viaCore = c.GetAntennaMaster(F.Token("Station1"), 1)
        Ok(viaCore)
        Assert.True(viaCore.Enabled)
        Assert.True(c.GetAntennaMaster(F.Token("Station1"), 9).IsError)
        Assert.True(u.DeleteAntennaMaster("Station1", 1))
        Assert.Empty(u.GetAntennaMasterList("Station1"))

        ' The database going away and coming back reaches subscribers as ServiceStateChanged.
        App.Configuration.SQLServer = F.DbFolder & "-missing"
        Assert.False(u.GetServiceStatuses().First(Function(s) s.ServiceName = "RenroVo_QuataRen").IsOpen)
        App.Configuration.SQLServer = F.DbFolder
        Assert.True(u.GetServiceStatuses().First(Function(s) s.ServiceName = "RenroVo_QuataRen").IsOpen)
        ' SequenceEqual requires exactly False then True, so no other ServiceStatus callback may
        ' reach this client.
        CoreFixture.WaitFor(Function() ev.Received.OfType(Of ServiceStatus).Select(Function(s) s.IsOpen).SequenceEqual({False, True}))
        u.Unsubscribe()
        u.Abort() : c.Abort()
    End Sub

    <Fact>
    Public Sub Unsubscribe_EndsCallbacksToThatClientOnly()
        Dim gone As New Events, kept As New Events
        ' Each Events object is shared by one UI client and one Core client. Only the "gone" pair
        ' unsubscribes before the status change and the load-status change are triggered.
        Dim uGone = UI(gone), uKept = UI(kept), cGone = Core(gone), cKept = Core(kept), t = F.Token("Station1"), epc = Tag("A0000000049")
        uGone.Subscribe() : uKept.Subscribe() : cGone.Subscribe() : cKept.Subscribe()
        uGone.Unsubscribe() : cGone.Unsubscribe()

        App.Configuration.SQLServer = F.DbFolder & "-missing"
        uKept.GetServiceStatuses()
        App.Configuration.SQLServer = F.DbFolder
        Ok(cKept.LogObservation(t, Obs(epc, Observation.ObservationType.TagVerificationPrinted)))
        Dim a = cKept.AssetMaster_GetByAssetId(t, "A0000000049")
        a.LoadStatus = "Ready"
        Ok(cKept.AssetMaster_Upsert(t, a))
        Ok(cKept.LogObservation(t, Obs(epc, Observation.ObservationType.MasterCylinder)))
        ' gone is checked only after kept has received both kinds of callback.
        CoreFixture.WaitFor(Function() kept.Received.OfType(Of ServiceStatus).Any() AndAlso kept.Received.OfType(Of LoadStatus).Any())
        Assert.Empty(gone.Received)
        uKept.Unsubscribe() : cKept.Unsubscribe()
        uGone.Abort() : uKept.Abort() : cGone.Abort() : cKept.Abort()
    End Sub

    <Fact>
    Public Sub IdleStation_GoesOffLine_AndLosesToken()
        Dim ev As New Events
        Dim u = UI(ev), e = Embedded()
        u.Subscribe()
        ' Both stations are enabled, but only Station3's LastTxTime is pushed back 46 s. Within 20
        ' s Station3 is expected offline, with a NULL AuthToken and a ConnectionStatusChanged
        ' callback. Station1 must keep its online state and its token.
        Dim quiet = F.Token("Station3"), busy = F.Token("Station1")
        Ok(e.SetStationStatus(quiet, New StationStatus With {.IsEnabled = True}))
        Ok(e.SetStationStatus(busy, New StationStatus With {.IsEnabled = True}))
        Dim stn3 = SystemManager.GetAllStations().First(Function(s) s.Name = "Station3")
        CoreFixture.WaitFor(Function() stn3.IsOnLine)
        ' stn3 is the service's own station object, so this assignment changes the live state the
        ' service acts on.
        stn3.LastTxTime = Date.Now.AddSeconds(-46)   ' last heard 46 s ago

        CoreFixture.WaitFor(Function() Not stn3.IsOnLine, 20)
        Assert.IsType(Of DBNull)(F.Sql("SELECT AuthToken FROM StationMaster WHERE Name = 'Station3'"))
        CoreFixture.WaitFor(Function() ev.Received.OfType(Of Tuple(Of StationEventType, StationInfo)).Any(
                                Function(x) x.Item1 = StationEventType.ConnectionStatusChanged AndAlso x.Item2.Name = "Station3" AndAlso Not x.Item2.IsOnLine))
        Assert.True(SystemManager.GetAllStations().First(Function(s) s.Name = "Station1").IsOnLine)
        Assert.Equal(busy, F.Sql("SELECT AuthToken FROM StationMaster WHERE Name = 'Station1'"))
        u.Unsubscribe()
        u.Abort() : e.Abort()
    End Sub

    <Fact>
    Public Sub UnknownToken_And_BadEpc_AreRefused()
        Dim c = Core(), e = Embedded()
        ' A random GUID matches no station's token, so each call type must answer
        ' StationDoesNotExist.
        Dim bad = Guid.NewGuid().ToString()
        Assert.Equal(ErrorCode.StationDoesNotExist, c.LogObservation(bad, Obs(Tag("A0000000048"), Observation.ObservationType.Visibility)).ErrCode)
        Assert.Equal(ErrorCode.StationDoesNotExist, e.AssetMaster_GetByAssetId(bad, "A0000000047").ErrCode)
        Assert.Equal(ErrorCode.StationDoesNotExist, c.PrintLabel_GetByAssetId(bad, "H0000000002").ErrCode)
        Assert.Equal(ErrorCode.StationDoesNotExist, c.StationMaster_GetAll(bad).ErrCode)

        Dim before = F.Sql("SELECT COUNT(*) FROM ObservationLog")
        ' A valid token with a malformed EPC gives DatabaseError, and the row count before and
        ' after must be equal, so nothing is left half-written.
        Assert.Equal(ErrorCode.DatabaseError, c.LogObservation(F.Token("Station1"), Obs("NOT-AN-EPC", Observation.ObservationType.Visibility)).ErrCode)
        Assert.Equal(before, F.Sql("SELECT COUNT(*) FROM ObservationLog"))
        c.Abort() : e.Abort()
    End Sub

    <Fact>
    Public Sub AssetMaster_ReadsGiveStoredTagType_AndSavingKeepsIt()
        Dim c = Core(), t = F.Token("Station1")
        ' TagType2 must come back from all three reads. Re-saving the read object must store the
        ' text "TagType2" in the column.
        Ok(c.AssetMaster_Upsert(t, New Asset With {.AssetId = "H0000000003", .HN = "H0000000003", .RFIDEPC = Tag("H0000000003"), .Status = "Typed",
                                                   .LoadDate = Date.Today.AddDays(-3), .TagType = QuataRen96.TagType.TagType2}))
        Dim a = c.AssetMaster_GetByAssetId(t, "H0000000003")
        Assert.Equal(QuataRen96.TagType.TagType2, a.TagType)
        Assert.Equal(QuataRen96.TagType.TagType2, c.AssetMaster_GetByStatus(t, "Typed").AssetList.Single().TagType)
        Assert.Equal(QuataRen96.TagType.TagType2, c.AssetMaster_GetByLoadDate(t, Date.Today.AddDays(-3)).AssetList.Single().TagType)
        Ok(c.AssetMaster_Upsert(t, a))
        Assert.Equal("TagType2", F.Sql("SELECT TagType FROM AssetMaster WHERE AssetID = 'H0000000003'"))
        c.Abort()
    End Sub

    <Fact>
    Public Sub AssetMaster_UpdateWithUnsetLoadDate_StoresTheCutoffAsTheInsertDoes()
        Dim c = Core(), t = F.Token("Station1")
        ' LoadDate is left at Date's default. After both the insert and the update, the asset must
        ' be found under 1 Jan 1901.
        Dim a As New Asset With {.AssetId = "H0000000004", .HN = "H0000000004", .RFIDEPC = Tag("H0000000004"), .TagType = QuataRen96.TagType.TagType1}
        Ok(c.AssetMaster_Upsert(t, a))
        Ok(c.AssetMaster_Upsert(t, a))
        Assert.Contains(c.AssetMaster_GetByLoadDate(t, #1/1/1901#).AssetList, Function(x) x.AssetId = "H0000000004")
        c.Abort()
    End Sub

    <Fact>
    Public Sub StationUpdates_WriteNothingAsNull()
        Dim c = Core(), u = UI(New Events), t = F.Token("Station1")
        Dim one = c.StationMaster_GetAll(t).StnMasterList.First(Function(s) s.Name = "Station1")
        ' An AuthToken of Nothing must be stored as NULL. Station3's seeded NULL LicenseKey must
        ' come back as Nothing, and UpdateStation must accept it.
        one.AuthToken = Nothing
        Ok(c.StationMaster_Update(t, one))
        Assert.IsType(Of DBNull)(F.Sql("SELECT AuthToken FROM StationMaster WHERE Name = 'Station1'"))
        Dim three = u.GetStationList().First(Function(s) s.Name = "Station3")
        Assert.Null(three.LicenseKey)
        Assert.True(u.UpdateStation(three))
        c.Abort() : u.Abort()
    End Sub

End Class
