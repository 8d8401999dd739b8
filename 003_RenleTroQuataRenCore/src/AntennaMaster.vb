Imports System.Runtime.Serialization

''' <summary>
''' One row of the AntennaMaster table: an antenna of a station's portal.
''' </summary>
<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
<CLSCompliant(False)>
Public Class AntennaMaster
    Inherits CoreMessage

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' For an error reply the code and message go to CoreMessage and every row field keeps its
    ''' default, e.g. AntennaID 0 and Enabled False.
    ''' </summary>
    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    ''' <summary>
    ''' Every member is optional on the wire, so a reply that leaves one out reads back as the
    ''' type's default (0, Nothing, False, DateTime.MinValue). Order sets the element order after
    ''' CoreMessage's own members.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=0)>
    Public _id As Integer

    <DataMember(IsRequired:=False, Order:=1)>
    Public StationName As String

    <DataMember(IsRequired:=False, Order:=2)>
    Public PortalName As String

    <DataMember(IsRequired:=False, Order:=3)>
    Public AntennaID As Integer

    <DataMember(IsRequired:=False, Order:=4)>
    Public RFIDAntenna As Integer

    <DataMember(IsRequired:=False, Order:=5)>
    Public TxPower As Double

    <DataMember(IsRequired:=False, Order:=6)>
    Public RxSensitivity As Integer

    <DataMember(IsRequired:=False, Order:=7)>
    Public Enabled As Boolean

    <DataMember(IsRequired:=False, Order:=8)>
    Public TimeStamp As DateTime
End Class
