<Serializable()> _
<System.Runtime.Serialization.DataContract> _
<CLSCompliant(False)> _
Public Class AssetListResp
    Inherits CoreMessage

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)

    End Sub
    ''' <summary>
    ''' Both members are required on the wire. Nothing here ties AssetListCnt to
    ''' AssetList.Count.
    ''' </summary>
    <System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=0)> _
    Public AssetList As List(Of Asset)

    <System.Runtime.Serialization.DataMember(IsRequired:=True, Order:=1)>
    Public AssetListCnt As Integer

End Class
