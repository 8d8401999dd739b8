' Serializable reply that carries station master records as its one data member, or an error code
' and message when built with those.
Imports System.Collections.Generic
Imports RenroVo.QuataRen.TagStructure

<System.Serializable()>
<System.Diagnostics.DebuggerDisplay("{ToString(),nq}")>
<System.Runtime.Serialization.DataContractAttribute()>
<System.CLSCompliant(False)>
Public Class StationMasterListResponse
	Inherits CoreMessage
	Public Sub New()
		StnMasterList = Nothing
	End Sub

          Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
              MyBase.New(ErrCode, ErrMsg)
		StnMasterList = Nothing
		Me.ErrCode = ErrCode
		Me.ErrMsg = ErrMsg
	End Sub

	''' <summary>
	''' Copies into a new list, so later edits to the caller's list don't reach this reply; Nothing
	''' yields an empty list.
	''' </summary>
	Public Sub New(StnMstrLst As List(Of StationMaster))
		StnMasterList = Nothing
		StnMasterList = New List(Of StationMaster)
		If StnMstrLst IsNot Nothing Then
			StnMasterList.AddRange(StnMstrLst)
		End If
	End Sub

	<System.Runtime.Serialization.DataMemberAttribute(Order := 0)>
	Public StnMasterList As List(Of StationMaster)

	Public Overrides Function ToString As String
		Return MyBase.ToString
	End Function
End Class
