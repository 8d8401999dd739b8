' WCF proxy for the station-side core service. Each method forwards its arguments unchanged to the
' ClientBase channel and returns the service's reply, with no caching, retry or checking of its
' own. The constructors only choose how the endpoint is resolved: from named configuration, from
' an explicit address, or from a supplied binding. Transport failures come back as exceptions
' thrown from the channel call, since nothing here catches them.
Imports System
Imports System.ServiceModel
Imports RenroVo.QuataRen.TagStructure

''' <summary>
''' DebuggerStepThrough makes the debugger step over these pass-through members instead of into
''' them.
''' </summary>
<DebuggerStepThrough()> _
<System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")> _
Public Class CoreServiceEmbeddedClient
   Inherits ClientBase(Of ICoreServiceEmbedded)
   Implements ICoreServiceEmbedded

   ''' <summary>
   ''' With no name given, ClientBase takes the configured client endpoint for this contract, and it
   ''' throws if there is none or more than one.
   ''' </summary>
   Public Sub New()
      MyBase.New()
   End Sub

   Public Sub New(ByVal endpointConfigurationName As String)
      MyBase.New(endpointConfigurationName)
   End Sub

   ''' <summary>
   ''' The remoteAddress string replaces the address of the named endpoint configuration while its
   ''' binding is kept.
   ''' </summary>
   Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
      MyBase.New(endpointConfigurationName, remoteAddress)
   End Sub

   Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As EndpointAddress)
      MyBase.New(endpointConfigurationName, remoteAddress)
   End Sub

   Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As EndpointAddress)
      MyBase.New(binding, remoteAddress)
   End Sub

   Public Function AuthenticateStation(ByVal ActivationKey As String) As CoreAuthResponse Implements ICoreServiceEmbedded.AuthenticateStation
      ' Channel is created on first access, and WCF opens it automatically on the first call.
      Return MyBase.Channel.AuthenticateStation(ActivationKey)
   End Function

   ' Authenticate a Station with CoreServices.
   Public Function AuthenticateStationDorado(ByVal ActivationKey As String) As CoreAuthResponseDorado Implements ICoreServiceEmbedded.AuthenticateStationDorado
      Return MyBase.Channel.AuthenticateStationDorado(ActivationKey)
   End Function

   ' Station will terminate its connection to CoreServices
   Public Sub StationLogOff(ByVal AuthToken As String) Implements ICoreServiceEmbedded.StationLogOff
      MyBase.Channel.StationLogOff(AuthToken)
   End Sub

   ''' <summary>
   ''' Like every other AuthToken method here, this passes the token through as given; this class
   ''' neither obtains nor checks one.
   ''' </summary>
   Public Function SetStationStatus(ByVal AuthToken As String, ByVal Status As StationStatus) As CoreResponse Implements ICoreServiceEmbedded.SetStationStatus
      Return MyBase.Channel.SetStationStatus(AuthToken, Status)
   End Function

   Public Function GetAntennaMaster(ByVal AuthToken As String, ByVal AntennaId As Integer) As AntennaMaster Implements ICoreServiceEmbedded.GetAntennaMaster
      Return MyBase.Channel.GetAntennaMaster(AuthToken, AntennaId)
   End Function

   ' Station sends a Observation(s) object to CoreService for logging/inventory processing
   Public Function LogObservation(ByVal AuthToken As String, ByVal Obs As Observation) As CoreResponse Implements ICoreServiceEmbedded.LogObservation
      Return MyBase.Channel.LogObservation(AuthToken, Obs)
   End Function

   Public Function AssetMaster_Upsert(ByVal AuthToken As String, ByVal _Asset As Asset) As CoreResponse Implements ICoreServiceEmbedded.AssetMaster_Upsert
      Return MyBase.Channel.AssetMaster_Upsert(AuthToken, _Asset)
   End Function

   Public Function AssetMaster_GetByAssetId(ByVal AuthToken As String, ByVal AssetId As String) As Asset Implements ICoreServiceEmbedded.AssetMaster_GetByAssetId
      Return MyBase.Channel.AssetMaster_GetByAssetId(AuthToken, AssetId)
   End Function

   Public Function AssetMaster_GetByStatus(ByVal AuthToken As String, ByVal Status As String) As AssetListResp Implements ICoreServiceEmbedded.AssetMaster_GetByStatus
      Return MyBase.Channel.AssetMaster_GetByStatus(AuthToken, Status)
   End Function
   Public Function AssetMaster_GetByLoadDate(ByVal AuthToken As String, ByVal LoadDate As DateTime) As AssetListResp Implements ICoreServiceEmbedded.AssetMaster_GetByLoadDate
      Return MyBase.Channel.AssetMaster_GetByLoadDate(AuthToken, LoadDate)
   End Function

   ' Firmare Version Management
   Public Function GetVersion() As String Implements ICoreServiceEmbedded.GetVersion
      ' Unlike the other operations, this takes no AuthToken.
      Return MyBase.Channel.GetVersion()
   End Function
End Class
