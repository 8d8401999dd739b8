' Base class for service replies. Each reply carries a timestamp, an error code and a message, all
' three required and serialized in that order. A new reply starts as Success with an empty
' message, stamped with the time it was built.
Imports System
Imports System.Runtime.Serialization

<DataContract> _
Public MustInherit Class CoreMessage
	Public Sub New()
		Me.CurrentTime = Date.Now
		Me.ErrCode = ErrorCode.Success
		Me.ErrMsg = ""
	End Sub

	Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
		Me.New()
		Me.ErrCode = ErrCode
		Me.ErrMsg = ErrMsg
	End Sub

	''' <summary>
	''' Copies all three fields and keeps the source timestamp; a Nothing Msg throws
	''' NullReferenceException.
	''' </summary>
	Public Sub New(ByVal Msg As CoreMessage)
		Me.CurrentTime = Msg.CurrentTime
		Me.ErrCode = Msg.ErrCode
		Me.ErrMsg = Msg.ErrMsg
	End Sub

	<DataMember(IsRequired:=True, Order:=0)>
	Public CurrentTime As Date

	<DataMember(IsRequired:=True,Order:=1)>
	Public ErrCode As ErrorCode

	<DataMember(IsRequired:=True,Order:=2)>
	Public ErrMsg As String

	Public Sub SetError(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
		Me.ErrCode = ErrCode
		Me.ErrMsg = ErrMsg
	End Sub

	''' <summary>
	''' Unlike SetError, this also restamps CurrentTime.
	''' </summary>
	Public Sub ClearError()
		Me.CurrentTime = Date.Now
		Me.ErrCode = ErrorCode.Success
		Me.ErrMsg = ""
	End Sub

	Public ReadOnly Property IsError() As Boolean
		Get
			Return (Me.ErrCode <> ErrorCode.Success)
		End Get
	End Property

	''' <summary>
	''' Relies on how ErrorCode values are ordered: any code numerically at or above ServerFault
	''' counts, while lower non-Success codes make IsError true but leave this false.
	''' </summary>
	Public ReadOnly Property IsTxError() As Boolean
		Get
			Return (Me.ErrCode >= ErrorCode.ServerFault)
		End Get
	End Property

	Public Overrides Function ToString() As String
		Return String.Format("ErrCode: {0} - ErrMsg: {1}",ErrCode.ToString(),ErrMsg)
	End Function
	
End Class
