Imports RenleTro.QuataRen.Core
Imports RenleTro.Logger
Imports RenroVo.QuataRen.TagStructure
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Discovery
Imports RenleTro.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class SvcMain
    Inherits System.ServiceProcess.ServiceBase

    Public Const EVENTLOGGER_SOURCE As String = "RenroVo.QuataRenCore"
    Public Const EVENTLOGGER_LOGNAME As String = "RenroVo"

    Protected mSysMgr As SystemManager
    Protected mCoreEmbeddedHost As ServiceHost
    Protected mCoreHost As ServiceHost
    Protected mCoreUIHost As ServiceHost

    Public Sub New()
        Try

            Me.InitializeComponent()

            EventLog.Log = EVENTLOGGER_LOGNAME
            EventLog.Source = EVENTLOGGER_SOURCE

            AppLogger.Add(New FileLogger(LogLevel.Notice))

            AppLogger.LogMsgUncond(LogLevel.Notice, "RenroVo.svcMain.New")

            ' Creating an event source requires administrator rights; a failure is caught below
            ' and written to the event log.
            If Not (EventLog.SourceExists(EVENTLOGGER_SOURCE)) Then
                AppLogger.LogMsgUncond(LogLevel.Notice, "RenroVo.svcMain.New- EventLog Don't exist - Ready to create")
                EventLog.CreateEventSource(EVENTLOGGER_SOURCE, EVENTLOGGER_LOGNAME)
            End If

            ' Raises the log size to at least 10240 KB; larger settings are left alone.
            If (EventLog.MaximumKilobytes < 10240) Then
                AppLogger.LogMsgUncond(LogLevel.Notice, "RenroVo.svcMain.New- Not EventLog.MaximumKilobytes >= 10240- Ready to change")
                EventLog.MaximumKilobytes = 10240
            End If

        Catch ex As Exception
            EventLog.WriteEntry("Error Integer SvcMain.New: " & ex.Message)
        End Try

    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        ' An exception from any step skips all later steps, so remaining hosts stay closed and
        ' SystemManager is not started. It is logged and thrown on, so the service fails to start.
        Try
            '#Region "Initial Code"

            '#Region "Trying To Do Logger Stuff - Begining"
            AppLogger.LogMsgUncond(LogLevel.Notice, "RenroVo QuataRen Core: SvcMain: OnStart (Beginning)")
            ' Clear drops the file logger added in New; from here on, logging goes to the Windows
            ' event log.
            AppLogger.Clear()
            AppLogger.Add(New WindowsEventLogLogger(LogLevel.Notice, EVENTLOGGER_SOURCE, EVENTLOGGER_LOGNAME))
            AppLogger.LogMsgUncond(LogLevel.Notice, "OnStart - {0} v{1}", My.Application.Info.Title, My.Application.Info.Version.ToString)
            '#End Region

            QuataRen96Factory.Register()

            '#End Region

            mCoreHost = New ServiceHost(GetType(RenroVoCoreService))
            mCoreEmbeddedHost = New ServiceHost(GetType(RenroVoCoreServiceEmbedded))
            mCoreUIHost = New ServiceHost(GetType(RenroVoCoreUIService))

            ' The discovery behavior plus a UDP discovery endpoint make this host answer discovery
            ' probes on the local network. The UI host gets neither, so it can only be reached by
            ' known address.
            mCoreHost.Description.Behaviors.Add(New ServiceDiscoveryBehavior())
            AddDiscoveryEndpoint(mCoreHost)

            mCoreHost.Open()

            mCoreEmbeddedHost.Description.Behaviors.Add(New ServiceDiscoveryBehavior())
            AddDiscoveryEndpoint(mCoreEmbeddedHost)

            mCoreEmbeddedHost.Open()
            mCoreUIHost.Open()

            mSysMgr = New SystemManager
            mSysMgr.Start()

        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Warning, "RenroVo Customer Core: SvcMain: OnStart Error: {0}", ex.Message)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Mono refuses the UDP discovery endpoint ("Contract 'TargetService' is not implemented");
    ''' the host then opens without it and is reached by its known address.
    ''' </summary>
    Private Sub AddDiscoveryEndpoint(Host As ServiceHost)
        Try
            Host.AddServiceEndpoint(New UdpDiscoveryEndpoint())
        Catch ex As Exception
            AppLogger.LogMsgUncond(LogLevel.Warning, "RenroVo QuataRen Core: SvcMain: no UDP discovery endpoint: {0}", ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnStop()
        EventLog.WriteEntry("OnStop", EventLogEntryType.Information)

        ' Hosts are closed before the worker threads stop, so no new client calls arrive while
        ' managers shut down.
        mCoreHost.Close()
        mCoreEmbeddedHost.Close()
        mCoreUIHost.Close()

        ' Waits up to 5000 ms for the threads to stop.
        ThreadManager.ShutdownThreads(5000, mSysMgr)

    End Sub

    'UserService overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
        System.ServiceProcess.ServiceBase.Run(New System.ServiceProcess.ServiceBase() {New SvcMain()})
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.ServiceName = "Service1"
    End Sub

End Class
