' Tests of the shared core library (003): observation type codes, CoreMessage error state,
' the on-disk observation store and CoreClientControl while no Core answers or against a stand-in Core.
Public Class CoreTests

    ' The part of the Core's contract a station's control uses to sign in and keep its link.
    <ServiceModel.ServiceContract(Name:="ICoreService", CallbackContract:=GetType(ICoreServiceEvents))>
    Public Interface IStationCore
        <ServiceModel.OperationContract()> Sub Subscribe()
        <ServiceModel.OperationContract()> Function AuthenticateStation(ActivationKey As String) As CoreAuthResponse
        <ServiceModel.OperationContract()> Sub StationLogOff(AuthToken As String)
        <ServiceModel.OperationContract()> Function SetStationStatus(AuthToken As String, Status As StationStatus) As CoreResponse
    End Interface

    ' A Core that signs every station in; it notes the port of each sign-in and counts statuses.
    <ServiceModel.ServiceBehavior(InstanceContextMode:=ServiceModel.InstanceContextMode.Single, ConcurrencyMode:=ServiceModel.ConcurrencyMode.Multiple)>
    Public Class StationCore
        Implements IStationCore
        Public ReadOnly SignInPorts As New Concurrent.ConcurrentBag(Of Integer)
        Public Statuses As Integer

        Public Sub Subscribe() Implements IStationCore.Subscribe
        End Sub
        Public Function AuthenticateStation(ActivationKey As String) As CoreAuthResponse Implements IStationCore.AuthenticateStation
            SignInPorts.Add(ServiceModel.OperationContext.Current.IncomingMessageHeaders.To.Port)
            Return New CoreAuthResponse(ErrorCode.Success, "") With {.AuthToken = "T1"}
        End Function
        Public Sub StationLogOff(AuthToken As String) Implements IStationCore.StationLogOff
        End Sub
        Public Function SetStationStatus(AuthToken As String, Status As StationStatus) As CoreResponse Implements IStationCore.SetStationStatus
            Threading.Interlocked.Increment(Statuses)
            Return New CoreResponse()
        End Function

        Public Function Host(ParamArray Ports() As Integer) As ServiceModel.ServiceHost
            Host = New ServiceModel.ServiceHost(Me)
            For Each Port As Integer In Ports
                Host.AddServiceEndpoint(GetType(IStationCore), New ServiceModel.NetTcpBinding(ServiceModel.SecurityMode.None), CoreUri(Port))
            Next
            Host.Open()
        End Function
    End Class

    Private Shared Function CoreUri(Port As Integer) As String
        Return "net.tcp://127.0.0.1:" & Port & "/RenroVo/Core"
    End Function

    Private Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    Private Shared Function WaitFor(Condition As Func(Of Boolean)) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not Condition() AndAlso sw.ElapsedMilliseconds < 10000
            Threading.Thread.Sleep(50)
        End While
        Return Condition()
    End Function

    Private Shared Function NewObs(HN As String) As Observation
        QuataRen96Factory.Register()
        Dim Tag As New QuataRen96(QuataRen96.FilterValues.Pallet, "A0000000047", QuataRen96.TagType.TagType2, QuataRen96.Plant.Plant_3)
        Return New Observation(Date.Now, Tag.GetHexStringFull(), "", HN, "", "", "Stn1", 1, 2,
                               Observation.ObservationType.ItemLoaded, "", 0, "")
    End Function

    Private Shared Sub ClearStore(Folder As String)
        If Directory.Exists(Folder) Then
            For Each f As String In Directory.GetFiles(Folder, "TagObs_*.xml")
                File.Delete(f)
            Next
        End If
    End Sub

    <Fact>
    Public Sub ObservationWithoutOptionalTextConvertsToText()
        Dim Obs As New Observation()
        Assert.Equal(Obs.ObservationTime.ToString() & ", , , , , , , , 0, Unknown, , 0, )", Obs.ToString())
    End Sub

    <Fact>
    Public Sub ObservationTypeCodesRoundTripAndUnknownCodesGiveUnknown()
        Dim Obs As New Observation()
        ' Every type with a code gets it back; "?" (no code) reads as Unknown.
        For Each t As Observation.ObservationType In [Enum].GetValues(GetType(Observation.ObservationType))
            Obs.SetObsType(Observation.ObservationTypeToString(t))
            Assert.Equal(If(Observation.ObservationTypeToString(t) = "?", Observation.ObservationType.Unknown, t), Obs.ObsType)
        Next
        Assert.Equal("IL", Observation.ObservationTypeToString(Observation.ObservationType.ItemLoaded))
        Obs.SetObsType("ZZ")
        Assert.Equal(Observation.ObservationType.Unknown, Obs.ObsType)

        Dim Info As New RFIDTagReadInfo()
        For Each t As RFIDTagReadInfo.ObservationType In [Enum].GetValues(GetType(RFIDTagReadInfo.ObservationType))
            Info.SetObsType(RFIDTagReadInfo.ObservationTypeToCode(t))
            Assert.Equal(t, Info.ObsType)
        Next
        ' "R" (Reprint) is an Observation code only.
        Info.SetObsType("R")
        Assert.Equal(RFIDTagReadInfo.ObservationType.Unknown, Info.ObsType)
    End Sub

    <Fact>
    Public Sub CoreMessageErrorStateAndTransportErrors()
        Dim r As New CoreResponse()
        Assert.False(r.IsError)
        r.SetError(ErrorCode.NotFound, "Not Found")
        Assert.True(r.IsError)
        Assert.False(r.IsTxError)
        Assert.Equal(5, CInt(r.ErrCode))
        r.SetError(ErrorCode.ServerFault, "Unable to Connect to Server")
        Assert.True(r.IsTxError)
        r.SetError(ErrorCode.NoResponse, "")
        Assert.True(r.IsTxError)
        r.ClearError()
        Assert.False(r.IsError)
        Assert.Equal("", r.ErrMsg)
        ' A client starts unauthorised.
        Assert.True(New CoreAuthResponse(ErrorCode.Unknown, "").IsError)

        ' The service's replies reach the branches the clients and the service test.
        Assert.Equal(ErrorCode.NotAuthorized, ErrorCode.StnNotLicensed)
        Assert.Equal(ErrorCode.NotAuthorized, ErrorCode.LicenseNotFound)
        Assert.Equal(ErrorCode.InvalidActivationKey, ErrorCode.ActivationKeyInvalid)
        Assert.Equal(ErrorCode.DatabaseError, ErrorCode.UnableToSql)
        Assert.Equal(ErrorCode.StnNotConfigured, ErrorCode.StationDoesNotExist)
        Assert.Equal(ErrorCode.NoRecords, ErrorCode.StationDoesNotExist)
    End Sub

    <Fact>
    Public Sub TagObservationStoreKeepsOrderAcrossInstances()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "CoreTests_" & Guid.NewGuid().ToString("N"))
        Try
            Dim Store As New TagObservationStore(Folder)
            Store.Open()
            Assert.True(Store.IsEmpty)
            For i As Integer = 1 To 3
                Store.Append(NewObs("HN" & i))
            Next
            Dim Id As Integer, Obs As Observation = Nothing
            Assert.True(Store.GetOldest(Id, Obs))
            Assert.Equal("HN1", Obs.HN)
            Store.DeleteTagObservation(Id)

            ' A new instance (as after a restart) sees what is left, oldest first.
            Dim Again As New TagObservationStore(Folder)
            Again.Open()
            Again.Append(NewObs("HN4"))
            For Each Expected As String In {"HN2", "HN3", "HN4"}
                Assert.True(Again.GetOldest(Id, Obs))
                Assert.Equal(Expected, Obs.HN)
                Assert.Equal(NewObs("").EPCData, Obs.EPCData)
                Again.DeleteTagObservation(Id)
            Next
            Assert.True(Again.IsEmpty)
            Assert.False(Again.GetOldest(Id, Obs))
        Finally
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ClientControlWithoutCoreKeepsObservationOnDiskAndRefusesWhenQueueFull()
        Dim DataDir As String = Path.Combine(CoreClientControl.GetCommonAppDataPath(), "Data")
        ClearStore(DataDir)
        ' A port nobody listens on.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim Uri As String = "net.tcp://127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port & "/RenroVo/Core"
        l.Stop()
        Try
            Dim Ctl As New CoreClientControl("netTcp_CoreMain", Uri, "SN1")
            Ctl.Start()
            Try
                Assert.True(Ctl.LogObservation(NewObs("HN1")))
                Dim sw As Stopwatch = Stopwatch.StartNew()
                While Directory.GetFiles(DataDir, "TagObs_*.xml").Length = 0 AndAlso sw.ElapsedMilliseconds < 15000
                    Threading.Thread.Sleep(100)
                End While
                Assert.Single(Directory.GetFiles(DataDir, "TagObs_*.xml"))
                Assert.False(Ctl.IsConnected)
            Finally
                Ctl.Shutdown()
                Ctl.WaitForShutdown(10000)
            End Try
            Dim Store As New TagObservationStore(DataDir)
            Store.Open()
            Dim Id As Integer, Obs As Observation = Nothing
            Assert.True(Store.GetOldest(Id, Obs))
            Assert.Equal("HN1", Obs.HN)

            ' Without its thread nothing drains the queue: 1000 are kept, then refused.
            Dim Idle As New CoreClientControl("netTcp_CoreMain", Uri, "SN1")
            For i As Integer = 1 To 1000
                Assert.True(Idle.LogObservation(Obs))
            Next
            Assert.False(Idle.LogObservation(Obs))
        Finally
            ClearStore(DataDir)
        End Try
    End Sub

    <Fact>
    Public Sub ClientControlSignsInAgainOnceTheCoreIsBackAtTheRestartAddress()
        Dim PortA As Integer = FreePort(), PortB As Integer = FreePort()
        Dim Core As New StationCore()
        Dim Host As ServiceModel.ServiceHost = Core.Host(PortA, PortB)
        Dim Ctl As New CoreClientControl("netTcp_CoreMain", CoreUri(PortA), "SN1")
        Ctl.Start()
        Try
            Assert.True(WaitFor(Function() Ctl.IsConnected AndAlso Core.Statuses > 0), "signed in")
            ' The Core goes away; on Mono the channel still shows Opened until a call on it fails.
            Host.Close()
            Assert.Equal("Error Getting Version.", Ctl.GetVersion())
            ' A status set while off-line keeps the worker trying to sign in.
            Ctl.SetStationStatus(True, True)
            Assert.True(WaitFor(Function() Ctl.LastErrorCode = ErrorCode.NoResponse), "a sign-in while the Core is away fails")
            Assert.False(Ctl.IsConnected)

            Ctl.Restart("netTcp_CoreMain", CoreUri(PortB), "SN1")
            Host = Core.Host(PortA, PortB)
            Assert.True(WaitFor(Function() Ctl.IsConnected AndAlso Core.SignInPorts.Contains(PortB)), "signed in again at the restart address")
        Finally
            ' Closed first: on Mono, closing the station's open channel waits a minute.
            Host.Close()
            Ctl.Shutdown()
            Ctl.WaitForShutdown(10000)
        End Try
    End Sub
End Class
