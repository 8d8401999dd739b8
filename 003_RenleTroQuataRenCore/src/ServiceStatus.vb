Imports System.Runtime.Serialization
''' <summary>
''' For communicating the status of an open service
''' </summary>
''' <remarks>Used by IsOpen() and by lifecycle management</remarks>
<Serializable,DataContract()> Public Class ServiceStatus
    ''' <summary>
    ''' UnKnown is 0, so it is the value of any status whose state was never assigned.
    ''' </summary>
    Public Enum ServiceState As Integer
        UnKnown = 0
        Open = 1
        Closed = 2
    End Enum
    ''' <summary>
    ''' The service's reporting name
    ''' </summary>
    ''' <remarks>From service name or overridden value</remarks>
    <DataMember()> Public ServiceName As String
    ''' <summary>
    ''' True is the service is currently open
    ''' </summary>
    <DataMember()> Public IsOpen As Boolean
    ''' <summary>
    ''' Whether the service is currently Open or Closed
    ''' </summary>
    <DataMember()> Public state As ServiceState
    ''' <summary>
    ''' Contains the descriptive text or error message that indicates why the service is not open
    ''' </summary>
    ''' <remarks>When the service is open, this may contain a success or status message, or a warning message regarding
    ''' a condition that should be attended to before whatever fatal condition that would otherwise cause the service to close</remarks>
    <DataMember()> Public ErrMsg As String
    ''' <summary>
    ''' Required for serialization
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' state is not set here and stays UnKnown. Nothing in this class keeps it in step with
    ''' IsOpen.
    ''' </summary>
    Public Sub New(ServiceName As String, IsOpen As Boolean, ErrMsg As String)
        Me.ServiceName = ServiceName
        Me.IsOpen = IsOpen
        Me.ErrMsg = ErrMsg
    End Sub
    ''' <summary>
    ''' Updates IsOpen and ErrMsg only. state and ServiceName are unchanged.
    ''' </summary>
    Public Sub SetState(IsOpen As Boolean, ErrMsg As String)
        Me.IsOpen = IsOpen
        Me.ErrMsg = ErrMsg
    End Sub
End Class
