Imports System.Runtime.Serialization
''' <summary>
''' State a station reports (enabled, running) and the Core keeps (on-line).
''' </summary>
<Serializable, DataContract()> Public Class StationStatus
    <DataMember()> Public IsEnabled As Boolean
    <DataMember()> Public IsRunning As Boolean
    <DataMember()> Public IsOnLine As Boolean

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Takes every flag from Source.
    ''' </summary>
    Public Sub Copy(Source As StationStatus)
        Me.IsEnabled = Source.IsEnabled
        Me.IsRunning = Source.IsRunning
        Me.IsOnLine = Source.IsOnLine
    End Sub
End Class
