Public Class CoreCallbackHandler
    Implements ICoreServiceEvents

    ''' <summary>
    ''' Shared events, as in CoreUICallbackHandler, so listeners subscribe without needing the
    ''' instance held by the InstanceContext.
    ''' </summary>
    Public Shared Event TagReadEvent As RFIDTagReadDelegate
    Public Shared Event LoadStatusEvent As LoadStatusChangedDelegate

    Public Sub New()
    End Sub

    Public Sub placeholder() Implements ICoreServiceEvents.placeholder
    End Sub

    Public Sub RFIDTagRead(ByVal RFIDTagRead_Info As RFIDTagReadInfo) Implements ICoreServiceEvents.RFIDTagRead
        RaiseEvent TagReadEvent(RFIDTagRead_Info)
    End Sub

    Public Sub LoadStatusChanged(ByVal NewLoadStatus As LoadStatus) Implements ICoreServiceEvents.LoadStatusChanged
        RaiseEvent LoadStatusEvent(NewLoadStatus)
    End Sub
End Class
