' Holds an asset's load status; the two-argument constructor stamps TimeStamp with the local
' creation time.
Imports System

Public Class LoadStatus
   Public AssetId As String
   Public LoadStatus As String
   Public TimeStamp As DateTime

   Public Sub New()

   End Sub
   Public Sub New(ByVal AssetId As String, ByVal LoadStatus As String)
      Me.AssetId = AssetId
      Me.LoadStatus = LoadStatus
      Me.TimeStamp = Now
   End Sub
End Class 
