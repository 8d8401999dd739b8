Imports System.Runtime.Serialization

''' <summary>
''' Reply to AuthenticateStation: the token later calls carry, and the station's type.
''' </summary>
<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
<CLSCompliant(False)>
Public Class CoreAuthResponse
    Inherits CoreMessage

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    <DataMember(IsRequired:=False, Order:=0)>
    Public AuthToken As String

    <DataMember(IsRequired:=False, Order:=1)>
    Public StationType As String
End Class

''' <summary>
''' Reply to AuthenticateStationDorado on the embedded contract, with CoreAuthResponse's fields.
''' </summary>
<Serializable()>
<DebuggerDisplay("{ToString(),nq}")>
<DataContract>
<CLSCompliant(False)>
Public Class CoreAuthResponseDorado
    Inherits CoreAuthResponse

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub
End Class
