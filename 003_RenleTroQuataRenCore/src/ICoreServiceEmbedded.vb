Imports System.ServiceModel

''' <summary>
''' There is no callback contract, so this works over plain request-reply bindings, but stations
''' using it get no pushed events. It shares data types with ICoreService, so changing Observation,
''' Asset or the response types affects both contracts.
''' </summary>
<ServiceContract()>
Public Interface ICoreServiceEmbedded

    ''' <summary>
    ''' Retreive the version string of the server software.
    ''' </summary>
    <OperationContract()>
    Function GetVersion() As String
    ''' <summary>
    ''' Register a station and begin subscriptions.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateStation(ByVal ActivationKey As String) As CoreAuthResponse
    ''' <summary>
    ''' Register a station and begin subscriptions.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateStationDorado(ByVal ActivationKey As String) As CoreAuthResponseDorado

    ''' <summary>
    ''' Remove the station from subscription, service will no longer send events.
    ''' </summary>
    <OperationContract()>
    Sub StationLogOff(ByVal AuthToken As String)

    ''' <summary>
    ''' Informs the server the station status (Error|Good)
    ''' </summary>
    <OperationContract()>
    Function SetStationStatus(ByVal AuthToken As String, ByVal Status As StationStatus) As CoreResponse

    ''' <summary>
    ''' AuthToken here differs in case from Authtoken in ICoreService, so this operation has a
    ''' different message shape in each contract. A proxy built for one will not match the other.
    ''' </summary>
    <OperationContract()>
    Function GetAntennaMaster(ByVal AuthToken As String, ByVal AntennaId As Integer) As AntennaMaster

    ''' <summary>
    ''' Allows node to write to the database.  Station must be validated.
    ''' </summary>
    <OperationContract()>
    Function LogObservation(ByVal AuthToken As String, ByVal Obs As Observation) As CoreResponse

    ''' <summary>
    ''' Adds or updates the AssetMaster table.
    ''' </summary>
    <OperationContract()>
    Function AssetMaster_Upsert(ByVal AuthToken As String, ByVal _Asset As Asset) As CoreResponse

    ''' <summary>
    ''' Gets an Asset record by Asset ID.
    ''' </summary>
    <OperationContract()>
    Function AssetMaster_GetByAssetId(ByVal AuthToken As String, ByVal AssetId As String) As Asset

    ''' <summary>
    ''' Retrieves all assets at a given status.
    ''' </summary>
    <OperationContract()>
    Function AssetMaster_GetByStatus(ByVal AuthToken As String, ByVal Status As String) As AssetListResp

    ''' <summary>
    ''' Retrieves all assets where the LoadDate is equal to the given date.
    ''' </summary>
    <OperationContract()>
    Function AssetMaster_GetByLoadDate(ByVal AuthToken As String, ByVal LoadDate As DateTime) As AssetListResp

End Interface
