Imports System.Runtime.Serialization
Imports RenleTro.RFID.EPCglobal
Imports RenleTro.RFID.EPCglobal.TDS

<Serializable, DataContract(), CLSCompliant(False), DebuggerDisplay("{ToString(),nq}")> Public Class RFIDTagReadInfoResponse
    Inherits CoreMessage
    <DataMember(Order:=0)> Public RFIDTagReadInfoList As List(Of RFIDTagReadInfo)
    ''' <summary>
    ''' Parameterless constructor required for serialization
    ''' </summary>
    Public Sub New()
        ' RFIDTagReadInfoList stays Nothing here and in the error constructor.
        ' NumberOfTagReads counts that as 0.
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Set the ErrorCode and ErrorMessage to indicate failure
    ''' </summary>
    Public Sub New(ErrCode As ErrorCode, ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub
    ''' <summary>
    ''' Indicate Success with passed tag read list
    ''' </summary>
    ''' <param name="value">List of tag read items to be returned</param>
    Public Sub New(value As List(Of RFIDTagReadInfo))
        ' Copies the entries into a new list, so later changes to the caller's list are not
        ' seen here. A Nothing argument gives an empty list. The base is built with its
        ' parameterless constructor.
        Me.RFIDTagReadInfoList = New List(Of RFIDTagReadInfo)
        If value IsNot Nothing Then
            Me.RFIDTagReadInfoList.AddRange(value)
        End If
    End Sub
    ''' <summary>
    ''' Returns the number of tag reads in the list.
    ''' </summary>
    Public Function NumberOfTagReads() As Integer
        If Me.RFIDTagReadInfoList Is Nothing Then
            Return 0
        Else
            Return Me.RFIDTagReadInfoList.Count
        End If
    End Function
    ''' <summary>
    ''' Provide an easy to read string value for debugging
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Only the base text is returned; the list is not included.
        Return MyBase.ToString
    End Function
End Class
