Imports System.ServiceModel
Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.QuataRen.Core

''' <summary>
''' Each call opens a new service client and aborts it on success. On any exception it logs, aborts
''' the client and keeps the failure value.
''' </summary>
Public Class DBManager

#Region " Variables and Constants "

    ''' <summary>
    ''' One callback context shared by every client this class creates.
    ''' </summary>
    Private Shared ReadOnly mInstance As New InstanceContext(New CoreUICallbackHandler())
    ' Each finished client is aborted, not closed: Mono's duplex Close always waits out its
    ' timeout and throws, which would turn every answer into a failure.

#End Region

#Region "Classes And Passthroughs "

#Region "Passthroughs"

    Public Shared Function GetStationList() As List(Of StationMaster)
        Dim client As CoreUIClient = Nothing

        Try
            client = New CoreUIClient(mInstance, App.Configuration.CoreEndpointName)
            GetStationList = client.GetStationList
            client.Abort()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception in DBManager.GetStationList: {0}", ex)
            ' Abort, not Close, because a faulted channel cannot be closed cleanly.
            If client IsNot Nothing Then client.Abort()

            ' Nothing, not an empty list, means failure, including a failure in Abort after the
            ' list arrived.
            GetStationList = Nothing
        End Try
    End Function

    Public Shared Function UpdateStation(ByVal StnInfo As StationMaster) As Boolean
        Dim client As CoreUIClient = Nothing
        ' False until the service answers. If Abort then throws, the service's answer is still
        ' returned.
        UpdateStation = False

        Try
            client = New CoreUIClient(mInstance, App.Configuration.CoreEndpointName)
            UpdateStation = client.UpdateStation(StnInfo)
            client.Abort()
        Catch ex As Exception
            If client IsNot Nothing Then client.Abort()
            AppLogger.LogMsg(LogLevel.Error, "Exception in DBManager.UpdateStation: {0}", ex)
        End Try
    End Function

    Private Shared Function InsertStation(ByVal StnInfo As StationMaster) As Boolean
        Dim client As CoreUIClient = Nothing
        InsertStation = False

        Try
            client = New CoreUIClient(mInstance, App.Configuration.CoreEndpointName)
            InsertStation = client.InsertStation(StnInfo)
            client.Abort()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception in DBManager.InsertStation: {0}", ex)
            If client IsNot Nothing Then client.Abort()
        End Try
    End Function

    Public Shared Function DeleteStation(ByVal LineNumber As String) As Boolean
        Dim client As CoreUIClient = Nothing
        DeleteStation = False

        Try
            client = New CoreUIClient(mInstance, App.Configuration.CoreEndpointName)
            DeleteStation = client.DeleteStation(LineNumber)
            client.Abort()
        Catch ex As Exception
            AppLogger.LogMsg(LogLevel.Error, "Exception in DBManager.DeleteStation: {0}", ex)
            If client IsNot Nothing Then client.Abort()
        End Try
    End Function

    Public Shared Function AddStation(ByVal StnInfo As StationMaster,
                                      ByVal SeqNum As Integer) As Boolean

        AddStation = InsertStation(StnInfo)
    End Function
#End Region

#End Region

End Class
