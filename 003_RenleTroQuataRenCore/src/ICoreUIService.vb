Option Strict On
Option Explicit On

Imports System.ServiceModel

''' <summary>
''' The callback contract requires a duplex binding for UI clients. Unlike the station contracts, no
''' operation here takes an auth token.
''' </summary>
<ServiceContract(CallbackContract:=GetType(ICoreUIServiceEvents))>
Public Interface ICoreUIService

    ''' <summary>
    ''' Retreive the version string of the server software.
    ''' </summary>
    <OperationContract()>
    Function GetVersion() As String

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
    ''' Retreives all the stations
    ''' </summary>
    <OperationContract()>
    Function GetAllStations() As List(Of StationInfo)

    ''' <summary>
    ''' Updates the centralized Station List from the database.
    ''' </summary>
    <OperationContract()>
    Function UpdateStationList() As Boolean

    ''' <summary>
    ''' Retrieves all monitored Services and their status information.
    ''' </summary>
    <OperationContract()>
    Function GetServiceStatuses() As List(Of ServiceStatus)

    ''' <summary>
    ''' Retrieves the list of all Stations from the database.
    ''' </summary>
    <OperationContract()>
    Function GetStationList() As List(Of StationMaster)

    ''' <summary>
    ''' Updates the given Station record in the database.
    ''' </summary>
    <OperationContract()>
    Function UpdateStation(ByVal StnMaster As StationMaster) As Boolean

    ''' <summary>
    ''' Inserts the given Station record in the database.
    ''' </summary>
    <OperationContract()>
    Function InsertStation(ByVal StnMaster As StationMaster) As Boolean

    ''' <summary>
    ''' Deletes the given Station record in the database.
    ''' </summary>
    <OperationContract()>
    Function DeleteStation(ByVal LineNumber As String) As Boolean

    ''' <summary>
    ''' Retrieves a list of all Antenna Definitions for the given station.
    ''' </summary>
    <OperationContract()>
    Function GetAntennaMasterList(ByVal StationName As String) As List(Of AntennaMaster)


    ''' <summary>
    ''' Updates a given Antenna Definition for the given station.
    ''' </summary>
    <OperationContract()>
    Function UpdateAntennaMaster(ByVal AntMaster As AntennaMaster) As Boolean


    ''' <summary>
    ''' Inserts a given Antenna Definition for the given station.
    ''' </summary>
    <OperationContract()>
    Function InsertAntennaMaster(ByVal AntMaster As AntennaMaster) As Boolean


    ''' <summary>
    ''' Deletes a given Antenna Definition for the given station.
    ''' </summary>
    <OperationContract()>
    Function DeleteAntennaMaster(ByVal StationName As String, ByVal AntID As Integer) As Boolean


End Interface
