' Tests of the shared core library (003): observation type codes, CoreMessage error state,
' the on-disk observation store and CoreClientControl while no Core answers and after a Restart.
Public Class CoreTests

    ''' <summary>
    ''' Every observation built here has the same tag and station fields and differs only in HN. HN
    ''' therefore identifies it after a store round trip, and its EPCData can be compared with a
    ''' fresh one.
    ''' </summary>
    Private Shared Function NewObs(HN As String) As Observation
        QuataRen96Factory.Register()
        Dim Tag As New QuataRen96(QuataRen96.FilterValues.Pallet, "A0000000047", QuataRen96.TagType.TagType2, QuataRen96.Plant.Plant_3)
        Return New Observation(Date.Now, Tag.GetHexStringFull(), "", HN, "", "", "Stn1", 1, 2,
                               Observation.ObservationType.ItemLoaded, "", 0, "")
    End Function

    ''' <summary>
    ''' Only TagObs_*.xml files are deleted and the folder is kept. A missing folder is not an
    ''' error. The folder is per machine, so the test clears it both before and after it runs.
    ''' </summary>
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
        ' The expected text is built from the observation's own time, so the test does not depend
        ' on the clock. The empty optional fields still appear as empty slots between separators.
        Assert.Equal(Obs.ObservationTime.ToString() & ", , , , , , , , 0, Unknown, , 0, )", Obs.ToString())
    End Sub

    <Fact>
    Public Sub ObservationTypeCodesRoundTripAndUnknownCodesGiveUnknown()
        Dim Obs As New Observation()
        ' Every type with a code gets it back; "?" (no code) reads as Unknown.
        For Each t As Observation.ObservationType In [Enum].GetValues(GetType(Observation.ObservationType))
            Obs.SetObsType(Observation.ObservationTypeToString(t))
            ' Types whose code is "?" come back as Unknown instead of themselves; every other type
            ' must return unchanged.
            Assert.Equal(If(Observation.ObservationTypeToString(t) = "?", Observation.ObservationType.Unknown, t), Obs.ObsType)
        Next
        Assert.Equal("IL", Observation.ObservationTypeToString(Observation.ObservationType.ItemLoaded))
        Obs.SetObsType("ZZ")
        Assert.Equal(Observation.ObservationType.Unknown, Obs.ObsType)

        Dim Info As New RFIDTagReadInfo()
        For Each t As RFIDTagReadInfo.ObservationType In [Enum].GetValues(GetType(RFIDTagReadInfo.ObservationType))
            ' Here every value, Unknown included, must round-trip through its code, with no "?"
            ' exception.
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
        ' NotFound has the number 5. It is an error but not a transport error, unlike ServerFault
        ' and NoResponse below.
        Assert.Equal(5, CInt(r.ErrCode))
        r.SetError(ErrorCode.ServerFault, "Unable to Connect to Server")
        Assert.True(r.IsTxError)
        r.SetError(ErrorCode.NoResponse, "")
        Assert.True(r.IsTxError)
        r.ClearError()
        Assert.False(r.IsError)
        ' ClearError resets the message as well as the error state.
        Assert.Equal("", r.ErrMsg)
        ' A client starts unauthorised.
        Assert.True(New CoreAuthResponse(ErrorCode.Unknown, "").IsError)

        ' The service's replies reach the branches the clients and the service test.
        Assert.Equal(ErrorCode.NotAuthorized, ErrorCode.StnNotLicensed)
        Assert.Equal(ErrorCode.NotAuthorized, ErrorCode.LicenseNotFound)
        Assert.Equal(ErrorCode.InvalidActivationKey, ErrorCode.ActivationKeyInvalid)
        Assert.Equal(ErrorCode.DatabaseError, ErrorCode.UnableToSql)
        Assert.Equal(ErrorCode.StnNotConfigured, ErrorCode.StationDoesNotExist)
        ' Together with the line above, this makes StnNotConfigured, StationDoesNotExist and
        ' NoRecords all one value, so code that branches on any one of them takes the same path
        ' for the others.
        Assert.Equal(ErrorCode.NoRecords, ErrorCode.StationDoesNotExist)
    End Sub

    <Fact>
    Public Sub TagObservationStoreKeepsOrderAcrossInstances()
        ' A unique folder per run keeps runs apart; the Finally block deletes it.
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "CoreTests_" & Guid.NewGuid().ToString("N"))
        Try
            Dim Store As New TagObservationStore(Folder)
            Store.Open()
            Assert.True(Store.IsEmpty)
            For i As Integer = 1 To 3
                Store.Append(NewObs("HN" & i))
            Next
            Dim Id As Integer, Obs As Observation = Nothing
            ' GetOldest returns the id and observation through ByRef arguments and is True while
            ' any entry remains. The first one appended, HN1, comes out first.
            Assert.True(Store.GetOldest(Id, Obs))
            Assert.Equal("HN1", Obs.HN)
            Store.DeleteTagObservation(Id)

            ' A new instance (as after a restart) sees what is left, oldest first.
            Dim Again As New TagObservationStore(Folder)
            Again.Open()
            ' HN4 is appended after the survivors HN2 and HN3, so reading oldest first gives the
            ' expected order only if the new instance continues the old sequence.
            Again.Append(NewObs("HN4"))
            For Each Expected As String In {"HN2", "HN3", "HN4"}
                Assert.True(Again.GetOldest(Id, Obs))
                Assert.Equal(Expected, Obs.HN)
                Assert.Equal(NewObs("").EPCData, Obs.EPCData)
                Again.DeleteTagObservation(Id)
            Next
            Assert.True(Again.IsEmpty)
            ' Once the store is empty, GetOldest reports False.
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
                ' LogObservation accepts the observation even though nothing is connected.
                Assert.True(Ctl.LogObservation(NewObs("HN1")))
                Dim sw As Stopwatch = Stopwatch.StartNew()
                ' The test polls for up to 15000 ms for the observation file to appear.
                While Directory.GetFiles(DataDir, "TagObs_*.xml").Length = 0 AndAlso sw.ElapsedMilliseconds < 15000
                    Threading.Thread.Sleep(100)
                End While
                ' One logged observation must produce exactly one file.
                Assert.Single(Directory.GetFiles(DataDir, "TagObs_*.xml"))
                Assert.False(Ctl.IsConnected)
                ' The sign-in that could not reach the Core is a failure, not the earlier answer.
                Assert.Equal(ErrorCode.NoResponse, Ctl.LastErrorCode)

                ' After Restart the rebuilt client signs in at the new address, where the Core answers.
                l.Start()
                ' The same trick gives a second free port, this time for the in-process Core.
                Dim CoreUri As String = "net.tcp://127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port & "/RenroVo/Core"
                l.Stop()
                Dim Core As New ServiceModel.ServiceHost(GetType(RenroVo.QuataRen.Core.RenroVoCoreService))
                ' The binding uses SecurityMode.None, the same binding the client side is expected
                ' to dial.
                Core.AddServiceEndpoint(GetType(ICoreService), New ServiceModel.NetTcpBinding(ServiceModel.SecurityMode.None), CoreUri)
                Core.Open()
                Ctl.Restart("netTcp_CoreMain", CoreUri, "SN1")
                sw.Restart()
                ' The wait ends when LastErrorCode leaves NoResponse, which means an answer came
                ' back from the new address.
                While Ctl.LastErrorCode = ErrorCode.NoResponse AndAlso sw.ElapsedMilliseconds < 15000
                    Threading.Thread.Sleep(100)
                End While
                ' Closed first: on Mono, closing the station's open channel would wait a minute.
                Core.Close()
                ' DatabaseError is a reply from the Core itself, not a transport error, so the
                ' rebuilt client did reach it.
                Assert.Equal(ErrorCode.DatabaseError, Ctl.LastErrorCode)
            Finally
                Ctl.Shutdown()
                ' The client is shut down before another store instance opens the same folder
                ' below.
                Ctl.WaitForShutdown(10000)
            End Try
            Dim Store As New TagObservationStore(DataDir)
            Store.Open()
            Dim Id As Integer, Obs As Observation = Nothing
            Assert.True(Store.GetOldest(Id, Obs))
            ' HN1 is still the oldest entry on disk after the client has stopped.
            Assert.Equal("HN1", Obs.HN)

            ' Without its thread nothing drains the queue: 1000 are kept, then refused.
            Dim Idle As New CoreClientControl("netTcp_CoreMain", Uri, "SN1")
            ' The limit counts calls, not distinct observations, so accepting the same Obs 1000
            ' times fills the queue.
            For i As Integer = 1 To 1000
                Assert.True(Idle.LogObservation(Obs))
            Next
            Assert.False(Idle.LogObservation(Obs))
        Finally
            ' The shared folder is cleared even when an assertion fails.
            ClearStore(DataDir)
        End Try
    End Sub
End Class
