' Reply carrying Personnel records beside the inherited error fields.
Imports System
Imports System.Diagnostics
Imports System.Runtime.Serialization

<Serializable()> _
<DebuggerDisplay("{ToString(),nq}")> _
<DataContract> _
<CLSCompliant(False)> _
Public Class PeopleListResponse
    Inherits CoreMessage

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ErrCode As ErrorCode, ByVal ErrMsg As String)
        MyBase.New(ErrCode, ErrMsg)
    End Sub

    ''' <summary>
    ''' The base parameterless constructor still runs first and marks the reply Success. People
    ''' becomes a new list holding the same elements, and a Nothing value throws from AddRange.
    ''' </summary>
    Public Sub New(ByVal value As List(Of Personnel))
        Me.People = New List(Of Personnel)
        If (Not Me.People Is Nothing) Then
            Me.People.AddRange(value)
        End If
    End Sub

    <DataMember(Order:=0)> _
    Public People As List(Of Personnel)
    ''' <summary>
    ''' Returns zero when People is unset, as after the other constructors.
    ''' </summary>
    Public Function NumberOfEmployees() As Integer
        If (Me.People Is Nothing) Then Return 0
        Return Me.People.Count
    End Function

    Public Overrides Function ToString() As String
        Return MyBase.ToString

    End Function
End Class
