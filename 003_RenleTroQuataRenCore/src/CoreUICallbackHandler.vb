''' <summary>
''' Receives duplex callbacks from the UI service and re-raises each one as a Shared event, so any
''' subscriber in the process hears them whichever handler instance the channel holds.
''' </summary>
Public Class CoreUICallbackHandler
    Implements ICoreUIServiceEvents

    Public Shared Event ServiceStateStateChanged As ServiceStateChangedDelegate
    Public Shared Event StationEvent As StationChangedDelegate

    Public Sub New()
    End Sub

    Public Sub ServiceStateChanged(ByVal DBStatus As ServiceStatus) Implements ICoreUIServiceEvents.ServiceStateChanged
        RaiseEvent ServiceStateStateChanged(DBStatus)
    End Sub

    Public Sub StationChanged(ByVal EventType As StationEventType, ByVal StnInfo As StationInfo) Implements ICoreUIServiceEvents.StationChanged
        RaiseEvent StationEvent(EventType, StnInfo)
    End Sub
End Class
