' Delegate types whose signatures match the one-way callback operations in ICoreServiceEvents and
' ICoreUIServiceEvents, one delegate per callback.
Option Strict On
Option Explicit On

Public Delegate Sub RFIDTagReadDelegate(ByVal TagInfo As RFIDTagReadInfo)
Public Delegate Sub LoadStatusChangedDelegate(ByVal NewLoadStatus As LoadStatus)
Public Delegate Sub StationChangedDelegate(ByVal EventType As StationEventType, ByVal StnInfo As StationInfo)
Public Delegate Sub ServiceStateChangedDelegate(ByVal Status As ServiceStatus)
