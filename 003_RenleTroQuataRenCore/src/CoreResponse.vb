Imports System
Imports System.Runtime.Serialization
Imports System.Diagnostics

' The purpose of a SuccessResponse object is to indicate that an object was successfully sent
' or that an operation has been completed. ErrCode will be [Success].
' ErrMsg can be used to hold a success message or err splash errors
<Serializable()> _
<DebuggerDisplay("{ToString(),nq}")> _
<DataContract> _
<CLSCompliant(False)> _
Public Class CoreResponse
    Inherits CoreMessage

    ''' <summary>
    ''' Starts as Success with an empty message and the current time.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)

    End Sub

    ''' <summary>
    ''' Labels the message "Msg" rather than the base class's "ErrMsg", so this output differs
    ''' from CoreMessage.ToString.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("ErrCode: {0} - Msg: {1}",Me.ErrCode.ToString,Me.ErrMsg)
    End Function
End Class
