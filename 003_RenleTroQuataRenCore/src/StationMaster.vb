Imports System.Runtime.Serialization

''' <summary>
''' One row of the StationMaster table.
''' </summary>
<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
<CLSCompliant(False)>
Public Class StationMaster
    Inherits CoreMessage

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' For an error reply the code and message go to CoreMessage and every row field keeps its
    ''' default.
    ''' </summary>
    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    ''' <summary>
    ''' Members are optional on the wire; a missing one reads back as Nothing or DateTime.MinValue.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=0)>
    Public Name As String

    <DataMember(IsRequired:=False, Order:=1)>
    Public StationType As String

    <DataMember(IsRequired:=False, Order:=2)>
    Public Description As String

    <DataMember(IsRequired:=False, Order:=3)>
    Public CreationDate As DateTime

    <DataMember(IsRequired:=False, Order:=4)>
    Public ActivationKey As String

    <DataMember(IsRequired:=False, Order:=5)>
    Public IPAddress As String

    <DataMember(IsRequired:=False, Order:=6)>
    Public AuthToken As String

    <DataMember(IsRequired:=False, Order:=7)>
    Public AuthTimestamp As DateTime

    <DataMember(IsRequired:=False, Order:=8)>
    Public LicenseKey As String

    Public Overrides Function ToString() As String
        ' Gives e.g. "Gate1 (Reader) - " followed by CoreMessage's own text. A Nothing Name or
        ' StationType leaves that part blank. The class's DebuggerDisplay shows this string
        ' unquoted.
        Return String.Format("{0} ({1}) - {2}", Name, StationType, MyBase.ToString)
    End Function
End Class
