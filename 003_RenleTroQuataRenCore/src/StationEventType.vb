''' <summary>
''' Kinds of station change sent through StationChanged callbacks, each with an explicitly fixed
''' integer value.
''' </summary>
Public Enum StationEventType As Integer
    Added = 0
    ConnectionStatusChanged = 1
    Modified = 2
    Removed = 3
    StatusChanged = 4
    ErrorStateChanged = 5
End Enum
