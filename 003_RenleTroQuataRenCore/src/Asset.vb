Imports System.Runtime.Serialization
Imports RenroVo.QuataRen.TagStructure

''' <summary>
''' One row of the AssetMaster table.
''' </summary>
<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
<CLSCompliant(False)>
Public Class Asset
    Inherits CoreMessage

    ''' <summary>
    ''' TagType starts as Unknown: WCF cannot write an enum value that has no member.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.TagType = QuataRen96.TagType.Unknown
    End Sub

    ''' <summary>
    ''' Error replies take the same Unknown start, so one that carries only ErrCode and ErrMsg can
    ''' still be written.
    ''' </summary>
    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
        Me.TagType = QuataRen96.TagType.Unknown
    End Sub

    ''' <summary>
    ''' All members are optional, so a reply that sets only the CoreMessage error fields still reads
    ''' back, with every row field at its default.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=0)>
    Public RecordId As Int64

    <DataMember(IsRequired:=False, Order:=1)>
    Public RFIDEPC As String

    <DataMember(IsRequired:=False, Order:=2)>
    Public RFIDTID As String

    <DataMember(IsRequired:=False, Order:=3)>
    Public TagFilterValue As Short

    ''' <summary>
    ''' Sent by member name. TagTypeToString and TagTypeFromString turn that same name into the
    ''' stored column text and back.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=4)>
    Public TagType As QuataRen96.TagType

    <DataMember(IsRequired:=False, Order:=5)>
    Public AssetId As String

    <DataMember(IsRequired:=False, Order:=6)>
    Public CreateDate As DateTime

    <DataMember(IsRequired:=False, Order:=7)>
    Public LastSeenStation As String

    <DataMember(IsRequired:=False, Order:=8)>
    Public LastSeen As DateTime

    <DataMember(IsRequired:=False, Order:=9)>
    Public Location As String

    <DataMember(IsRequired:=False, Order:=10)>
    Public Description As String

    <DataMember(IsRequired:=False, Order:=11)>
    Public Notes As String

    <DataMember(IsRequired:=False, Order:=12)>
    Public Status As String

    <DataMember(IsRequired:=False, Order:=13)>
    Public HN As String

    <DataMember(IsRequired:=False, Order:=14)>
    Public LoadDate As DateTime

    <DataMember(IsRequired:=False, Order:=15)>
    Public LoadNumber As String

    <DataMember(IsRequired:=False, Order:=16)>
    Public LoadStatus As String

    ''' <summary>
    ''' A date that is never set stays DateTime.MinValue, on the wire as in memory.
    ''' </summary>
    <DataMember(IsRequired:=False, Order:=17)>
    Public CompleteDate As DateTime

    <DataMember(IsRequired:=False, Order:=18)>
    Public TimeStamp As DateTime

    <DataMember(IsRequired:=False, Order:=19)>
    Public Field1Name As String

    <DataMember(IsRequired:=False, Order:=20)>
    Public Field1Value As String

    <DataMember(IsRequired:=False, Order:=21)>
    Public Field2Name As String

    <DataMember(IsRequired:=False, Order:=22)>
    Public Field2Value As String

    ''' <summary>
    ''' Text stored in the TagType column; the same form the insert writes (TagType.ToString).
    ''' </summary>
    Public Shared Function TagTypeToString(ByVal TagType As QuataRen96.TagType) As String
        ' Enum.ToString gives the member name, e.g. Unknown becomes "Unknown". A value with no
        ' member comes out as its number instead, and TagTypeFromString reads that back to the
        ' same value.
        Return TagType.ToString()
    End Function

    ''' <summary>
    ''' TagType from the text of the TagType column, as TagTypeToString writes it.
    ''' </summary>
    Public Shared Function TagTypeFromString(ByVal Text As String) As QuataRen96.TagType
        ' Enum.Parse is case-sensitive in this form. It throws ArgumentNullException on Nothing
        ' and ArgumentException on text that is neither a member name nor a number. A numeric text
        ' parses even when no member has that value.
        Return CType([Enum].Parse(GetType(QuataRen96.TagType), Text), QuataRen96.TagType)
    End Function
End Class
