' Tracks one station's identity and session activity. A StationMaster supplies the name,
' description and address, while a StationStatus carries the online flag. Logon and logoff stamp
' the local time, record the transaction text and flip that flag, but LogTransaction updates only
' the time and text.
Imports System.Runtime.Serialization
''' <summary>
''' Information of a particular station
''' </summary>
<DataContract()> Public Class StationInfo
    <DataMember()> Public StnMaster As StationMaster
    <DataMember()> Public StnStatus As StationStatus
    <DataMember()> Public LastTxTime As DateTime
    ''' <summary>
    ''' Last RFID transaction
    ''' </summary>
    ''' <remarks>Or a transaction other than logon or logoff that was processed
    ''' by the station manager</remarks>
    <DataMember()> Public LastTransaction As String
    ''' <summary>
    ''' Both stay at DateTime.MinValue until the matching logon or logoff call runs, so ToString
    ''' shows that default for a station that has never done either.
    ''' </summary>
    <DataMember()> Public LoggedOn As DateTime
    <DataMember()> Public LoggedOff As DateTime
    Public Sub New(StnMaster As StationMaster)
        ' Supplies a fresh StationStatus so that logon and logoff have a status object to update.
        Me.New(StnMaster, New StationStatus)
    End Sub
    Public Sub New(StnMaster As StationMaster, StnStatus As StationStatus)
        Me.StnMaster = StnMaster
        Me.StnStatus = StnStatus
    End Sub
    Public Sub StationLoggedOn()
        LoggedOn = DateTime.Now
        LastTransaction = "Log On"
        ' Reuses the same timestamp so that LastTxTime and LoggedOn match exactly.
        LastTxTime = LoggedOn
        StnStatus.IsOnLine = True
    End Sub
    Public Sub StationLoggedOff()
        LoggedOff = DateTime.Now
        LastTransaction = "Log Off"
        LastTxTime = LoggedOff
        StnStatus.IsOnLine = False
    End Sub
    Public Sub LogTransaction(TransactionType As String)
        LastTxTime = DateTime.Now
        LastTransaction = TransactionType
    End Sub
    Public ReadOnly Property UniqueID As String
        Get
            ' The station name serves as the identifier.
            Return Name
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            Return StnMaster.Name
        End Get
    End Property
    Public ReadOnly Property Description As String
        Get
            Return StnMaster.Description
        End Get
    End Property
    Public ReadOnly Property IPAddress As String
        Get
            Return StnMaster.IPAddress
        End Get
    End Property
    Public ReadOnly Property IsOnLine As Boolean
        Get
            ' A Nothing StnStatus reads as offline instead of throwing.
            Return Not StnStatus Is Nothing AndAlso StnStatus.IsOnLine
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return String.Format("{0} - {1}: Online: {2}; LastTx: {3} - {4}; LoggedOn: {5}; LoggedOff: {6}",
                          Name, IPAddress, IsOnLine.ToString, LastTxTime.ToString, LastTransaction,
                          LoggedOn.ToString, LoggedOff.ToString)
    End Function
End Class
