' Lets the user view, add, edit, delete and reorder stations in a list view whose rows carry each
' StationMaster in their Tag. On load, the rows are filled from the database station list, ordered
' by the comma-separated StationViewOrder in the application configuration. Buttons, keys,
' double-click and the context menu all route into the same few edit, add, delete and move
' methods. Add, edit and delete write to DBManager at once and raise the config-changed flag.
' Moves only change row order, which is written back to the configuration when the form closes.
Imports System.ComponentModel
Imports RenleTro.QuataRen.Core

Public Class frmEditStations
    Inherits Form

#Region "Members"

    ''' <summary>
    ''' Set only after DBManager accepts an add, edit or delete; never cleared after load.
    ''' </summary>
    Private mStnConfigChanged As Boolean
    ''' <summary>
    ''' Set only by SaveStationViewOrder when the form closes, so it is meaningful only after the
    ''' form has closed.
    ''' </summary>
    Private mStnViewOrderChanged As Boolean

    ''' <summary>
    ''' Last mouse-up position in list-view coordinates, kept so DoubleClick, which carries no
    ''' position, can hit-test it.
    ''' </summary>
    Private lvwStations_MouseUp_X As Integer
    Private lvwStations_MouseUp_Y As Integer

#End Region

#Region "Properties"

    Public ReadOnly Property StnConfigChanged As Boolean
        Get
            Return mStnConfigChanged
        End Get
    End Property

    Public ReadOnly Property StnViewOrderChanged As Boolean
        Get
            Return mStnViewOrderChanged
        End Get
    End Property

    Public ReadOnly Property AnyChange As Boolean
        Get
            ' Or is non-short-circuit here, which is harmless since both operands are plain
            ' fields.
            Return mStnConfigChanged Or mStnViewOrderChanged
        End Get
    End Property

#End Region

#Region "Form Events"

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' Flags are reset before the grid is filled so each showing of the form reports only its
        ' own changes.
        mStnConfigChanged = False
        mStnViewOrderChanged = False
        FillStationGrid()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        ' The on-screen order is saved on every close, whether the close comes from btnClose or
        ' any other path.
        SaveStationViewOrder()
    End Sub

#End Region

#Region "Station List Control Events"

    Private Sub lvwStations_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvwStations.SelectedIndexChanged
        UpdateControls()
    End Sub

    Private Sub lvwStations_MouseUp(sender As Object, e As MouseEventArgs) Handles lvwStations.MouseUp
        lvwStations_MouseUp_X = e.X
        lvwStations_MouseUp_Y = e.Y
    End Sub

    Private Sub lvwStations_DoubleClick(sender As Object, e As EventArgs) Handles lvwStations.DoubleClick
        ' Editing happens only when the double-click lands on a row, so double-clicking blank
        ' space below the items does nothing.
        If (lvwStations.HitTest(lvwStations_MouseUp_X, lvwStations_MouseUp_Y).Item IsNot Nothing) Then EditSelectedStation()
    End Sub

    Private Sub lvwStations_KeyDown(sender As Object, e As KeyEventArgs) Handles lvwStations.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                EditSelectedStation()
                ' Enter is suppressed after editing so the key press gets no further handling.
                e.SuppressKeyPress = True
            Case Keys.Insert
                AddNewStation()
            Case Keys.Delete
                DeleteSelectedStation()
            Case Keys.Up
                ' Only Shift+Up/Down reorder; plain arrows keep normal list navigation.
                If ((e.Modifiers And Keys.Shift) <> 0) Then
                    MoveSelectedStationUp()
                    e.SuppressKeyPress = True
                End If
            Case Keys.Down
                If ((e.Modifiers And Keys.Shift) <> 0) Then
                    MoveSelectedStationDown()
                    e.SuppressKeyPress = True
                End If
        End Select
    End Sub

#End Region

#Region "Command Button Events"

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        EditSelectedStation()
    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        AddNewStation()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        DeleteSelectedStation()
    End Sub

    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        MoveSelectedStationUp()
    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        MoveSelectedStationDown()
    End Sub

#End Region

#Region "Context Menu Events"

    Private Sub mnuStationGrid_Opening(sender As Object, e As CancelEventArgs) Handles mnuStationGrid.Opening
        Dim StationSelected As Boolean = (lvwStations.SelectedItems.Count > 0)
        ' Mirrors the button, whose state UpdateControls already derived from the selection.
        cmiEdit.Enabled = btnEdit.Enabled
        cmiNew.Enabled = True
        cmiDelete.Enabled = StationSelected
        cmiEnabled.Enabled = StationSelected
        ' This item is always hidden and so never offered to the user.
        cmiEnabled.Visible = False
        If (StationSelected) Then
            Dim SelectedItemIndex As Integer = lvwStations.SelectedItems(0).Index
            cmiMoveUp.Enabled = (SelectedItemIndex > 0)
            ' The last row cannot move down: with 5 rows, index 4 gives 4 < 4 = False.
            cmiMoveDown.Enabled = (SelectedItemIndex < (lvwStations.Items.Count - 1))
        Else
            cmiMoveUp.Enabled = False
            cmiMoveDown.Enabled = False
        End If
    End Sub

    Private Sub cmiEdit_Click(sender As Object, e As EventArgs) Handles cmiEdit.Click
        EditSelectedStation()
    End Sub

    Private Sub cmiNew_Click(sender As Object, e As EventArgs) Handles cmiNew.Click
        AddNewStation()
    End Sub

    Private Sub cmiDelete_Click(sender As Object, e As EventArgs) Handles cmiDelete.Click
        DeleteSelectedStation()
    End Sub

    Private Sub cmiMoveUp_Click(sender As Object, e As EventArgs) Handles cmiMoveUp.Click
        MoveSelectedStationUp()
    End Sub

    Private Sub cmiMoveDown_Click(sender As Object, e As EventArgs) Handles cmiMoveDown.Click
        MoveSelectedStationDown()
    End Sub

#End Region

#Region "Command Button Events"

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

#Region "Methods"

    Private Sub FillStationGrid()
        Dim Stations As List(Of StationMaster) = DBManager.GetStationList()
        ' Empty entries are dropped, so an empty setting or a stray ",," adds no names and every
        ' station falls through to the append loop below.
        Dim StationNames As New List(Of String)(App.Configuration.StationViewOrder.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))
        For Each StationName As String In StationNames
            For Each Station As StationMaster In Stations
                ' Names in the saved order that match no station are skipped. A duplicated name
                ' adds its station only once, because the first match removes it from Stations.
                If (Station.Name = StationName) Then
                    ' The inner loop exits right after this removal, so the enumeration never
                    ' resumes over the changed list.
                    Stations.Remove(Station)
                    lvwStations.Items.Add(StationConfigToListViewItem(Station))
                    Exit For
                End If
            Next
        Next
        ' Stations missing from the saved order are appended in the order the database returned
        ' them.
        For Each Station As StationMaster In Stations
            lvwStations.Items.Add(StationConfigToListViewItem(Station))
        Next
        UpdateControls()
    End Sub

    Private Function StationConfigToListViewItem(StnConfig As StationMaster) As ListViewItem
        ' Column order is Name, Description, IPAddress. EditSelectedStation writes SubItems 0 to 2
        ' in this order.
        Return New ListViewItem(New String() {StnConfig.Name, StnConfig.Description, StnConfig.IPAddress}) With {.Tag = StnConfig}
    End Function

    Private Sub UpdateControls()
        Dim StationSelected As Boolean = (lvwStations.SelectedItems.Count > 0)
        btnEdit.Enabled = StationSelected
        btnNew.Enabled = True
        btnDelete.Enabled = StationSelected
        If (StationSelected) Then
            ' Only the first selected item decides the move buttons.
            btnMoveUp.Enabled = (lvwStations.SelectedItems(0).Index > 0)
            btnMoveDown.Enabled = (lvwStations.SelectedItems(0).Index < (lvwStations.Items.Count - 1))
        Else
            btnMoveUp.Enabled = False
            btnMoveDown.Enabled = False
        End If
    End Sub

    Private Function EditSelectedStation() As Boolean
        If (lvwStations.SelectedItems.Count = 0) Then Return False
        Dim SelectedItem As ListViewItem = lvwStations.SelectedItems(0)
        ' The station is looked up again in the database by the row's displayed name rather than
        ' taken from Tag.
        Dim StationName As String = SelectedItem.SubItems(0).Text
        Dim StnConfig As StationMaster = LookupStationConfig(StationName)
        If (StnConfig Is Nothing) Then Return False
        Dim ConfigChanged As Boolean = False
        Using frmStnEdit As New frmEditStation(StnConfig, DBManager.GetStationList())
            If (frmStnEdit.ShowDialog() = DialogResult.OK) Then
                StnConfig = frmStnEdit.StnConfig
                ' The row and the change flag are updated only when the database update succeeds.
                ' A cancelled dialog or a failed update returns False and leaves the row
                ' unchanged.
                If (DBManager.UpdateStation(StnConfig)) Then
                    SelectedItem.SubItems(0).Text = StnConfig.Name
                    SelectedItem.SubItems(1).Text = StnConfig.Description
                    SelectedItem.SubItems(2).Text = StnConfig.IPAddress
                    SelectedItem.Tag = StnConfig
                    mStnConfigChanged = True
                    UpdateControls()
                    ConfigChanged = True
                End If
            End If
        End Using
        Return ConfigChanged
    End Function

    Private Function AddNewStation() As Boolean
        Dim OK As Boolean = False
        Using frmStnEdit As New frmEditStation(Nothing, DBManager.GetStationList())
            frmStnEdit.StnConfig = Nothing
            If (frmStnEdit.ShowDialog() = DialogResult.OK) Then
                Dim StnConfig As StationMaster = frmStnEdit.StnConfig
                ' The new station's display order is the current row count, placing it last: with
                ' 3 rows it gets order 3 and is inserted at index 3.
                Dim DisplayOrder As Integer = lvwStations.Items.Count
                If (DBManager.AddStation(StnConfig, DisplayOrder)) Then
                    Dim ListViewItem As ListViewItem = StationConfigToListViewItem(StnConfig)
                    Dim NewIndex As Integer = lvwStations.Items.Count ' Add to End
                    lvwStations.Items.Insert(NewIndex, ListViewItem)
                    ' Selects and scrolls to the new row at the end of the list.
                    SetStationFocus(NewIndex)
                    mStnConfigChanged = True
                    UpdateControls()
                    OK = True
                End If
            End If
        End Using
        Return OK
    End Function

    Private Function DeleteSelectedStation() As Boolean
        If (lvwStations.SelectedItems.Count = 0) Then Return False
        Dim ItemIndex As Integer = lvwStations.SelectedItems(0).Index
        Dim StnConfig As StationMaster = TryCast(lvwStations.Items.Item(ItemIndex).Tag, StationMaster)
        If (StnConfig Is Nothing) Then Return False
        Dim OK As Boolean = False
        Dim AreYouSure As DialogResult = MessageBox.Show($"Are you sure you want to delete Station '{StnConfig.Name}'",
                                                         "Delete Station", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If (AreYouSure = DialogResult.Yes) Then
            ' The delete is keyed by name. The row is removed only if the database call returns
            ' True.
            If (DBManager.DeleteStation(StnConfig.Name)) Then
                lvwStations.Items(ItemIndex).Remove()
                ' Keeps the selection at the same position, clamped by SetStationFocus: deleting
                ' index 3 of 4 rows leaves 3 rows and selects index 2.
                SetStationFocus(ItemIndex)
                mStnConfigChanged = True
                UpdateControls()
                OK = True
            End If
        End If
        Return OK
    End Function

    Private Sub SetStationFocus(Index As Integer)
        ' Clamps to the last row. On an empty list this gives -1, and the next check then selects
        ' nothing.
        If (Index >= (lvwStations.Items.Count - 1)) Then Index = lvwStations.Items.Count - 1
        If (Index >= 0) Then
            lvwStations.Items(Index).EnsureVisible()
            lvwStations.Items(Index).Selected = True
            lvwStations.Items(Index).Focused = True
        End If
    End Sub

    Private Function MoveSelectedStationUp() As Boolean
        If (lvwStations.SelectedItems.Count = 0) Then Return False
        Dim SelectedIndex As Integer = lvwStations.SelectedItems(0).Index
        ' Index 0 cannot move up, so this returns False without touching the list.
        If (SelectedIndex <= 0) Then Return False
        SwapStations(SelectedIndex, SelectedIndex - 1)
        UpdateControls()
        Return True
    End Function

    Private Function MoveSelectedStationDown() As Boolean
        If (lvwStations.SelectedItems.Count = 0) Then Return False
        Dim SelectedIndex As Integer = lvwStations.SelectedItems(0).Index
        If (SelectedIndex >= (lvwStations.Items.Count - 1)) Then Return False
        SwapStations(SelectedIndex, SelectedIndex + 1)
        UpdateControls()
        Return True
    End Function

    Private Function SwapStations(Index1 As Integer, Index2 As Integer) As Boolean
        ' Only the upper bounds are checked. Both callers pass indexes that are already
        ' non-negative.
        If (Index1 >= lvwStations.Items.Count) Then Return False
        If (Index2 >= lvwStations.Items.Count) Then Return False
        ' Index2 is the destination of the moved item, so it is captured before the two indexes
        ' are put in order.
        Dim FocusIndex As Integer = Index2
        ' The swap relies on Index1 being the lower index, which the following steps need.
        If (Index2 < Index1) Then
            Dim TempIndex As Integer = Index1
            Index1 = Index2
            Index2 = TempIndex
        End If
        Dim Item1 As ListViewItem = lvwStations.Items(Index1)
        Dim Item2 As ListViewItem = lvwStations.Items(Index2)
        Me.SuspendLayout()
        ' The higher index is removed first so the lower index still points at the same item.
        ' Re-inserting lower-first then restores both positions: swapping 2 and 3 removes 3, then
        ' 2, inserts Item2 at 2, then Item1 at 3.
        lvwStations.Items.RemoveAt(Index2)
        lvwStations.Items.RemoveAt(Index1)
        lvwStations.Items.Insert(Index1, Item2)
        lvwStations.Items.Insert(Index2, Item1)
        ' Scrolls to the moved item's new position so it stays in view.
        lvwStations.Items(FocusIndex).EnsureVisible()
        Me.ResumeLayout()
        Return True
    End Function

    Private Function SaveStationViewOrder() As Boolean
        '' Generate New StationViewOrder (comma-separated list of station names)
        Dim StationNames As New List(Of String)
        Dim NewStationViewOrder As String
        For Each Item As ListViewItem In lvwStations.Items
            Dim Station As StationMaster = TryCast(Item.Tag, StationMaster)
            ' Rows whose Tag is not a StationMaster are left out of the saved order.
            If (Station IsNot Nothing) Then StationNames.Add(Station.Name)
        Next
        NewStationViewOrder = String.Join(",", StationNames.ToArray())
        '' Update Configuration (if necessary)
        If (NewStationViewOrder <> App.Configuration.StationViewOrder) Then
            App.Configuration.StationViewOrder = NewStationViewOrder
            mStnViewOrderChanged = True
        End If
        ' Always returns True, whether or not the order changed.
        Return True
    End Function

    Private Function LookupStationConfig(StationName As String) As StationMaster
        ' Reads a fresh list on each call and returns the first station whose name matches
        ' exactly, or Nothing when none match.
        Dim Stations As List(Of StationMaster) = DBManager.GetStationList()
        For Each StnConfig As StationMaster In Stations
            If (StnConfig.Name = StationName) Then
                Return StnConfig
            End If
        Next
        Return Nothing
    End Function

#End Region

End Class
