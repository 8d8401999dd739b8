Imports RenleTro.QuataRen.Core
Imports RenleTro.Threading

''' <summary>
''' Main window: the live station list in the saved view order, the database statuses and the
''' connection state, with Edit Stations, Options and Exit. It minimises to the tray.
''' </summary>
Public Class frmMain
    Inherits Form

    Private WithEvents mCtrl As CoreUIClientControl
    Private mTrayMgr As MinToSysTrayMgr

    ''' <summary>
    ''' Each item's Name is set to the station name in StationItem, so Items(name) finds a station's
    ''' row; the lookup returns Nothing when no row has that key.
    ''' </summary>
    Private lvwStations As New ListView With {.Name = "lvwStations", .Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
    ''' <summary>
    ''' Service rows are keyed by ServiceName, so ShowService can replace a service's row in place
    ''' instead of adding a second one.
    ''' </summary>
    Private lvwServices As New ListView With {.Name = "lvwServices", .Dock = DockStyle.Bottom, .Height = 90, .View = View.Details}
    Private lblConnection As New ToolStripStatusLabel("Not connected")

    Public Sub New()
        Text = "RenroVo QuataRen Core"
        Size = New Size(760, 420)
        ' The column order matches the order in which StationItem builds its sub-items, so
        ' sub-item 3 is the On-line or Off-line state.
        For Each Col As String In {"Station", "Description", "IP Address", "State", "Last Transaction", "Last Tx Time"}
            lvwStations.Columns.Add(Col, 120)
        Next
        For Each Col As String In {"Service", "State", "Message"}
            lvwServices.Columns.Add(Col, 200)
        Next
        Dim mnuMain As New MenuStrip()
        ' The menu items keep this order, so item 0 is always Edit Stations.
        mnuMain.Items.Add("&Edit Stations", Nothing, AddressOf mnuEditStations_Click)
        mnuMain.Items.Add("&Options", Nothing, AddressOf mnuOptions_Click)
        mnuMain.Items.Add("E&xit", Nothing, Sub() Close())
        Dim stsMain As New StatusStrip()
        stsMain.Items.Add(lblConnection)
        ' WinForms docks controls from the last in the collection to the first, so the strips and
        ' the bottom service list take their space first and the station list, added first, fills
        ' what is left.
        Controls.AddRange(New Control() {lvwStations, lvwServices, mnuMain, stsMain})
        MainMenuStrip = mnuMain
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' Mono raises Load again each time the window is recreated (the tray manager changes
        ' ShowInTaskbar), so the one-time setup runs on the first Load only.
        If mTrayMgr IsNot Nothing Then Return
        ' mTrayMgr is also the first-Load marker tested above, so it is assigned before any other
        ' setup.
        mTrayMgr = New MinToSysTrayMgr(Me)
        ' These are shared events, so the delegates keep this form reachable until OnFormClosed
        ' removes them. They are attached before mCtrl starts, so callbacks that arrive as soon as
        ' it connects are not missed.
        AddHandler CoreUICallbackHandler.StationEvent, AddressOf StationEvent
        AddHandler CoreUICallbackHandler.ServiceStateStateChanged, AddressOf ServiceStateChanged
        mCtrl = New CoreUIClientControl(App.Configuration.CoreEndpointName)
        mCtrl.Start()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' The handlers are removed before mCtrl is shut down, so no callback posts work to a form
        ' that is closing.
        RemoveHandler CoreUICallbackHandler.StationEvent, AddressOf StationEvent
        RemoveHandler CoreUICallbackHandler.ServiceStateStateChanged, AddressOf ServiceStateChanged
        ThreadManager.ShutdownThreads(5000, mCtrl)
        MyBase.OnFormClosed(e)
    End Sub

#Region "Core Events"

    ''' <summary>
    ''' The control thread and the service callbacks raise these; the work is posted to the UI thread.
    ''' </summary>
    Private Sub Post(Work As MethodInvoker)
        ' BeginInvoke needs a window handle, so events that arrive before the handle exists or
        ' after disposal are dropped instead of throwing. Because the call is asynchronous, the
        ' raising thread never waits on the UI thread.
        If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(Work)
    End Sub

    Private Sub mCtrl_ConnectionStatusChanged(sender As Object, IsConnected As Boolean) Handles mCtrl.ConnectionStatusChanged
        ' Both lists are rebuilt from the Core each time the connection comes up, so a reconnect
        ' brings them back in step. Losing the connection changes only the label.
        Post(Sub()
                 lblConnection.Text = If(IsConnected, "Connected", "Not connected")
                 If IsConnected Then
                     FillStations()
                     FillServices()
                 End If
             End Sub)
    End Sub

    Private Sub StationEvent(EventType As StationEventType, StnInfo As StationInfo)
        Post(Sub()
                 Dim Item As ListViewItem = lvwStations.Items(StnInfo.Name)
                 If EventType = StationEventType.Removed Then
                     If Item IsNot Nothing Then Item.Remove()
                 ElseIf Item Is Nothing Then
                     ' A new station takes its place in the saved view order.
                     FillStations()
                 Else
                     ' Replacing the item at the same index keeps its row position. For example,
                     ' when S2 goes on-line in the list S3,S1,S2 it stays third.
                     lvwStations.Items(Item.Index) = StationItem(StnInfo)
                 End If
             End Sub)
    End Sub

    Private Sub ServiceStateChanged(Status As ServiceStatus)
        Post(Sub() ShowService(Status))
    End Sub

#End Region

#Region "Menu"

    Private Sub mnuEditStations_Click(sender As Object, e As EventArgs)
        Using frm As New frmEditStations()
            frm.ShowDialog(Me)
            ' The three checks are independent. The Core is told only about configuration changes,
            ' the settings file is written only when the order changed, and the list is refilled
            ' after any change.
            If frm.StnConfigChanged Then mCtrl.UpdateStationList()
            If frm.StnViewOrderChanged Then App.Configuration.Write()
            If frm.AnyChange Then FillStations()
        End Using
    End Sub

    Private Sub mnuOptions_Click(sender As Object, e As EventArgs)
        Using frm As New frmOptions()
            frm.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Stations named in StationViewOrder come first in that order, the rest follow as the Core
    ''' lists them.
    ''' </summary>
    Private Sub FillStations()
        ' Stations is consumed below. Each station placed by the view order is removed from it, so
        ' the second loop adds only the ones the order does not name.
        Dim Stations As List(Of StationInfo) = mCtrl.GetAllStations()
        lvwStations.Items.Clear()
        ' Names are compared exactly, with no trimming. An empty order gives no names, so the
        ' Core's own order is kept. Names the Core does not have are skipped, and a repeated name
        ' finds nothing the second time. Example: order "S3,S1" with Core stations S1,S2,S3 lists
        ' S3,S1,S2.
        For Each StationName As String In App.Configuration.StationViewOrder.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim Station As StationInfo = Stations.Find(Function(s) s.Name = StationName)
            If Station IsNot Nothing Then
                Stations.Remove(Station)
                lvwStations.Items.Add(StationItem(Station))
            End If
        Next
        For Each Station As StationInfo In Stations
            lvwStations.Items.Add(StationItem(Station))
        Next
    End Sub

    Private Function StationItem(Stn As StationInfo) As ListViewItem
        ' Date.MinValue is shown as an empty cell, so a station with no transaction has a blank
        ' time.
        Return New ListViewItem(New String() {Stn.Name, Stn.Description, Stn.IPAddress, If(Stn.IsOnLine, "On-line", "Off-line"),
                                              Stn.LastTransaction, If(Stn.LastTxTime = Date.MinValue, "", Stn.LastTxTime.ToString())}) With {.Name = Stn.Name}
    End Function

    Private Sub FillServices()
        lvwServices.Items.Clear()
        Dim Statuses As List(Of ServiceStatus) = mCtrl.GetServiceStatuses()
        ' The list is cleared before the fetch, so a Nothing result leaves it empty.
        If Statuses Is Nothing Then Return
        For Each Status As ServiceStatus In Statuses
            ShowService(Status)
        Next
    End Sub

    Private Sub ShowService(Status As ServiceStatus)
        Dim Item As New ListViewItem(New String() {Status.ServiceName, If(Status.IsOpen, "Open", "Closed"), Status.ErrMsg}) With {.Name = Status.ServiceName}
        Dim Old As ListViewItem = lvwServices.Items(Status.ServiceName)
        If Old Is Nothing Then
            lvwServices.Items.Add(Item)
        Else
            lvwServices.Items(Old.Index) = Item
        End If
    End Sub

#End Region

End Class
