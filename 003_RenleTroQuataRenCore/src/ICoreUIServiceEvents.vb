Option Strict On
Option Explicit On

Imports System.ServiceModel

''' <summary>
''' All callbacks are one-way, so the service does not wait for UI clients and receives no reply or
''' fault.
''' </summary>
Public Interface ICoreUIServiceEvents


    ''' <summary>
    ''' Event fired when stations are added/dropped/updated/etc
    ''' </summary>
    <OperationContract(IsOneWay:=True)>
    Sub StationChanged(ByVal EventType As StationEventType, ByVal StnInfo As StationInfo)

    ''' <summary>
    ''' Event to share monitored service health/status/etc.
    ''' </summary>
    <OperationContract(IsOneWay:=True)>
    Sub ServiceStateChanged(ByVal DBStatus As ServiceStatus)


End Interface
