Imports System.ServiceModel

''' <summary>
''' This callback contract means the service must be hosted on a duplex-capable binding. Each caller
''' must also supply an object that implements ICoreServiceEvents. Callbacks can only reach callers
''' that opened such a channel.
''' </summary>
<ServiceContract(CallbackContract:=GetType(ICoreServiceEvents))>
Public Interface ICoreService

    ''' <summary>
    ''' Subscribe the caller to all events in the service.
    ''' </summary>
    <OperationContract()>
    Sub Subscribe()


    ''' <summary>
    ''' Unsubscribe the caller to all events in the service.
    ''' </summary>
    <OperationContract()>
    Sub Unsubscribe()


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
    ''' Remove the station from subscription, service will no longer send events.
    ''' </summary>
    <OperationContract()>
    Sub StationLogOff(ByVal AuthToken As String)


    ''' <summary>
    ''' Informs the central server the station status (GREEN|RED|YELLOW|BLUE|BLACK)
    ''' </summary>
    <OperationContract()>
    Function SetStationStatus(ByVal AuthToken As String, ByVal Status As StationStatus) As CoreResponse


    ''' <summary>
    ''' Retrieve info about RFID activity at the Station.
    ''' </summary>
    <OperationContract()>
    Function GetStationActivity(ByVal Authtoken As String, ByVal Station As String) As RFIDTagReadInfoResponse


    ''' <summary>
    ''' The parameter is spelled Authtoken here but AuthToken in ICoreServiceEmbedded. WCF uses
    ''' parameter names as message element names, and XML names are case-sensitive. Renaming the
    ''' parameter therefore changes the wire contract for existing clients.
    ''' </summary>
    <OperationContract()>
    Function GetAntennaMaster(ByVal Authtoken As String, ByVal AntennaId As Integer) As AntennaMaster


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

    ''' <summary>
    ''' Retrieves the printer stations.
    ''' </summary>
    <OperationContract()>
    Function StationMaster_GetAll(ByVal AuthToken As String) As StationMasterListResponse

    ''' <summary>
    ''' Updates a StationMaster record.
    ''' </summary>
    <OperationContract()>
    Function StationMaster_Update(ByVal AuthToken As String, ByVal _StationMaster As StationMaster) As CoreResponse

    ''' <summary>
    ''' Adds a print label record.
    ''' </summary>
    <OperationContract()>
    Function PrintLabel_Insert(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse

    ''' <summary>
    ''' Updates a print label record.
    ''' </summary>
    <OperationContract()>
    Function PrintLabel_Update(ByVal AuthToken As String, ByVal TheLabel As LabelPrint) As CoreResponse

    ''' <summary>
    ''' Deletes the print label records of an asset.
    ''' </summary>
    <OperationContract()>
    Function PrintLabel_Delete(ByVal AuthToken As String, ByVal AssetId As String) As CoreResponse

    ''' <summary>
    ''' Retrieves the print labels with the given PrintLabel flag.
    ''' </summary>
    <OperationContract()>
    Function PrintLabel_GetByPrintLabel(ByVal AuthToken As String, ByVal _PrintLabel As Boolean) As LabelPrintListResp

    ''' <summary>
    ''' Retrieves the print labels with the given ReprintLabel flag.
    ''' </summary>
    <OperationContract()>
    Function PrintLabel_GetByReprintLabel(ByVal AuthToken As String, ByVal _RePrintLabel As Boolean) As LabelPrintListResp

    ''' <summary>
    ''' Retrieves the print labels of an asset.
    ''' </summary>
    <OperationContract()>
    Function PrintLabel_GetByAssetId(ByVal AuthToken As String, ByVal _AssetId As String) As LabelPrintListResp

End Interface
