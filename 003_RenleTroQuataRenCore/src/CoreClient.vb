Imports System
Imports System.Collections.Generic
Imports System.ServiceModel

''' <summary>
''' Duplex proxy for ICoreService, in the form of CoreUIClient. The InstanceContext carries the
''' callback object. A faulted instance must be aborted and replaced, which CoreClientControl does.
''' </summary>
Public Class CoreClient
    Inherits DuplexClientBase(Of ICoreService)
    Implements ICoreService

    ''' <summary>
    ''' Reads the binding and address from the named endpoint in the application configuration.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String)
        ' callbackInstance holds the object that receives the service's duplex calls, such as a
        ' CoreCallbackHandler, which passes them on as its shared events.
        MyBase.New(callbackInstance, endpointConfigurationName)
    End Sub

    ''' <summary>
    ''' Uses the named endpoint's binding, but remoteAddress overrides the configured address, so
    ''' the server can be chosen at run time.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
        MyBase.New(callbackInstance, endpointConfigurationName, remoteAddress)
    End Sub

    ''' <summary>
    ''' Needs no configuration entry: the binding and address are built in code.
    ''' </summary>
    Public Sub New(ByVal callbackInstance As InstanceContext, ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As EndpointAddress)
        MyBase.New(callbackInstance, binding, remoteAddress)
    End Sub

    ''' <summary>
    ''' Each member forwards to MyBase.Channel, which opens the proxy on first use. Once the channel
    ''' has faulted, every call throws, so the same instance cannot be used again.
    ''' </summary>
    Public Sub Subscribe() Implements ICoreService.Subscribe
        MyBase.Channel.Subscribe()
    End Sub

    ''' <summary>
    ''' Returns nothing, so a failure shows only as an exception from the channel.
    ''' </summary>
    Public Sub Unsubscribe() Implements ICoreService.Unsubscribe
        MyBase.Channel.Unsubscribe()
    End Sub

    Public Function GetVersion() As String Implements ICoreService.GetVersion
        Return MyBase.Channel.GetVersion()
    End Function

    ''' <summary>
    ''' The one call made without a token. The returned AuthToken is the first argument of the later
    ''' calls; check IsError and ErrCode before using it.
    ''' </summary>
    Public Function AuthenticateStation(ByVal ActivationKey As String) As CoreAuthResponse Implements ICoreService.AuthenticateStation
        Return MyBase.Channel.AuthenticateStation(ActivationKey)
    End Function

    ''' <summary>
    ''' Returns no reply object, so a token the service rejects can only surface as an exception.
    ''' </summary>
    Public Sub StationLogOff(ByVal AuthToken As String) Implements ICoreService.StationLogOff
        MyBase.Channel.StationLogOff(AuthToken)
    End Sub

    ''' <summary>
    ''' Status travels as its three flags; the reply's ErrCode tells whether it was taken.
    ''' </summary>
    Public Function SetStationStatus(ByVal AuthToken As String, ByVal Status As StationStatus) As CoreResponse Implements ICoreService.SetStationStatus
        Return MyBase.Channel.SetStationStatus(AuthToken, Status)
    End Function

    Public Function GetStationActivity(ByVal Authtoken As String, ByVal Station As String) As RFIDTagReadInfoResponse Implements ICoreService.GetStationActivity
        Return MyBase.Channel.GetStationActivity(Authtoken, Station)
    End Function

    ''' <summary>
    ''' Row replies such as AntennaMaster and Asset inherit CoreMessage, so their ErrCode has to be
    ''' checked before their fields are used.
    ''' </summary>
    Public Function GetAntennaMaster(ByVal Authtoken As String, ByVal AntennaId As Integer) As AntennaMaster Implements ICoreService.GetAntennaMaster
        Return MyBase.Channel.GetAntennaMaster(Authtoken, AntennaId)
    End Function

    ''' <summary>
    ''' When Obs comes from the on-disk TagObservationStore, GetOldest has set its RecordId to the
    ''' store's file id.
    ''' </summary>
    Public Function LogObservation(ByVal AuthToken As String, ByVal Obs As Observation) As CoreResponse Implements ICoreService.LogObservation
        Return MyBase.Channel.LogObservation(AuthToken, Obs)
    End Function

    Public Function AssetMaster_Upsert(ByVal AuthToken As String, ByVal _Asset As Asset) As CoreResponse Implements ICoreService.AssetMaster_Upsert
        Return MyBase.Channel.AssetMaster_Upsert(AuthToken, _Asset)
    End Function

    Public Function AssetMaster_GetByAssetId(ByVal AuthToken As String, ByVal AssetId As String) As Asset Implements ICoreService.AssetMaster_GetByAssetId
        Return MyBase.Channel.AssetMaster_GetByAssetId(AuthToken, AssetId)
    End Function

    ''' <summary>
    ''' AssetListResp marks both members required, so a reply lacking either fails deserialization
    ''' and the call throws instead of returning.
    ''' </summary>
    Public Function AssetMaster_GetByStatus(ByVal AuthToken As String, ByVal Status As String) As AssetListResp Implements ICoreService.AssetMaster_GetByStatus
        Return MyBase.Channel.AssetMaster_GetByStatus(AuthToken, Status)
    End Function

    ''' <summary>
    ''' The DateTime goes out with its Kind, so a local and a UTC value of the same clock time are
    ''' written differently.
    ''' </summary>
    Public Function AssetMaster_GetByLoadDate(ByVal AuthToken As String, ByVal LoadDate As DateTime) As AssetListResp Implements ICoreService.AssetMaster_GetByLoadDate
        Return MyBase.Channel.AssetMaster_GetByLoadDate(AuthToken, LoadDate)
    End Function

    Public Function StationMaster_GetAll(ByVal AuthToken As String) As StationMasterListResponse Implements ICoreService.StationMaster_GetAll
        Return MyBase.Channel.StationMaster_GetAll(AuthToken)
    End Function

    ''' <summary>
    ''' Sends the whole StationMaster row, including AuthToken and LicenseKey, not only the changed
    ''' fields.
    ''' </summary>
    Public Function StationMaster_Update(ByVal AuthToken As String, ByVal _StationMaster As StationMaster) As CoreResponse Implements ICoreService.StationMaster_Update
        Return MyBase.Channel.StationMaster_Update(AuthToken, _StationMaster)
    End Function

    Public Function PrintLabel_Insert(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse Implements ICoreService.PrintLabel_Insert
        Return MyBase.Channel.PrintLabel_Insert(AuthToken, TheLabel)
    End Function

    Public Function PrintLabel_Update(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse Implements ICoreService.PrintLabel_Update
        Return MyBase.Channel.PrintLabel_Update(AuthToken, TheLabel)
    End Function

    ''' <summary>
    ''' Delete is keyed by AssetId alone, while insert and update send the whole LabelPrint.
    ''' </summary>
    Public Function PrintLabel_Delete(ByVal AuthToken As String, ByVal AssetId As String) As CoreResponse Implements ICoreService.PrintLabel_Delete
        Return MyBase.Channel.PrintLabel_Delete(AuthToken, AssetId)
    End Function

    Public Function PrintLabel_GetByPrintLabel(ByVal AuthToken As String, ByVal _PrintLabel As Boolean) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByPrintLabel
        Return MyBase.Channel.PrintLabel_GetByPrintLabel(AuthToken, _PrintLabel)
    End Function

    Public Function PrintLabel_GetByReprintLabel(ByVal AuthToken As String, ByVal _RePrintLabel As Boolean) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByReprintLabel
        Return MyBase.Channel.PrintLabel_GetByReprintLabel(AuthToken, _RePrintLabel)
    End Function

    ''' <summary>
    ''' Even for one AssetId the reply is a list, so zero or several labels can come back.
    ''' </summary>
    Public Function PrintLabel_GetByAssetId(ByVal AuthToken As String, ByVal _AssetId As String) As LabelPrintListResp Implements ICoreService.PrintLabel_GetByAssetId
        Return MyBase.Channel.PrintLabel_GetByAssetId(AuthToken, _AssetId)
    End Function
End Class
