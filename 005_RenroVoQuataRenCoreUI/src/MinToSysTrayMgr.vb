Imports System.Windows.Forms
Imports System.Drawing

Public Class MinToSysTrayMgr

#Region " Class Members "

	Private mNotifyIcon As NotifyIcon
	Private mDefaultMenu As ContextMenuStrip
	Private mForm As Form

	Private mSysTrayExit As Boolean = False

	Private mEnabled As Boolean = False
	Private mMinimizeOnClose As Boolean = False
	Private mHideIconOnShow As Boolean = False

#End Region

#Region " Construction "

	Public Sub New()
		MyBase.new()
		mDefaultMenu = New ContextMenuStrip()
		Dim mi As ToolStripMenuItem = New ToolStripMenuItem("&Show", Nothing, AddressOf mMenu_Show, "Show")
		' Bold marks Show as the action that double-clicking the icon also performs.
		mi.Font = New Font(mi.Font, FontStyle.Bold)
		mDefaultMenu.Items.Add(mi)
		mDefaultMenu.Items.Add("&Hide", Nothing, AddressOf mMenu_Hide)
		mDefaultMenu.Items.Add(New ToolStripSeparator())
		mDefaultMenu.Items.Add("E&xit", Nothing, AddressOf mMenu_Exit)

		mNotifyIcon = New NotifyIcon()
		mNotifyIcon.Visible = False
		mNotifyIcon.ContextMenuStrip = mDefaultMenu
		AddHandler mNotifyIcon.DoubleClick, AddressOf mNotifyIcon_DoubleClick
	End Sub

	Public Sub New(ByVal Form As Form, Optional ByVal Enabled As Boolean = True)
		' The default constructor must run first so that the menu and icon exist when Install
		' uses them.
		Me.New()
		Install(Form, Enabled)
	End Sub

#End Region

#Region " Properties "

	''' <summary>
	''' Returns true if the form is installed and hidden from the taskbar,
	''' indicating our form is minimized to tray otherwise false.
	''' </summary>
	Public ReadOnly Property FormIsHidden() As Boolean
		Get
			Return (Not mForm Is Nothing AndAlso Not mForm.ShowInTaskbar)
		End Get
	End Property

	''' <summary>
	''' Returns true if the form is installed and Window state is set to Minimized.
	''' </summary>
	Public ReadOnly Property FormIsMinimized() As Boolean
		Get
			Return (Not mForm Is Nothing AndAlso mForm.WindowState = FormWindowState.Minimized)
		End Get
	End Property

	''' <summary>
	''' Returns or changes the enabled state of the tray minimizing function. 
	''' A value of True enables the tray minimizing function while a value of False disables the tray 
	''' minimizing function and returns any previously hidden form back into the taskbar.
	''' </summary>
	''' <remarks>Sets or returns the state of the tray minimizing function.</remarks>
	Public Property Enabled() As Boolean
		Get
			Return mEnabled
		End Get
		Set(ByVal Value As Boolean)
			If (Value <> mEnabled) Then
				mEnabled = Value
				mNotifyIcon.Visible = mEnabled
				' mEnabled must already be True here, because HideForm does nothing while
				' disabled.
				If (mEnabled = True) Then
					If (Me.FormIsMinimized) Then
						HideForm()
					End If
				ElseIf (Me.FormIsHidden) Then
					ShowForm()
				End If
			End If
		End Set
	End Property

	Public Property BalloonTipIcon() As ToolTipIcon
		Get
			Return mNotifyIcon.BalloonTipIcon
		End Get
		Set(ByVal Value As ToolTipIcon)
			mNotifyIcon.BalloonTipIcon = Value
		End Set
	End Property

	Public Property BalloonTipText() As String
		Get
			Return mNotifyIcon.BalloonTipText
		End Get
		Set(ByVal Value As String)
			mNotifyIcon.BalloonTipText = Value
		End Set
	End Property

	Public Property BallonTipTitle() As String
		Get
			Return mNotifyIcon.BalloonTipTitle
		End Get
		Set(ByVal Value As String)
			mNotifyIcon.BalloonTipTitle = Value
		End Set
	End Property

	Public Property Icon() As Icon
		Get
			Return mNotifyIcon.Icon
		End Get
		Set(ByVal Value As Icon)
			mNotifyIcon.Icon = Value
		End Set
	End Property

	Public Property MinimizeOnClose() As Boolean
		Get
			Return mMinimizeOnClose
		End Get
		Set(ByVal Value As Boolean)
			mMinimizeOnClose = Value
		End Set
	End Property

	''' <summary>
	''' If enabled the application tray icon will be hidden when the main form is shown.
	''' </summary>
	Public Property HideIconOnShow() As Boolean
		Get
			Return mHideIconOnShow
		End Get
		Set(ByVal Value As Boolean)
			mHideIconOnShow = Value
		End Set
	End Property

	''' <summary>
	''' Sets or returns the text displayed as a tooltip next to the application tray icon when the mouse hovers over the icon. 
	''' If no value is assigned to the tooltip text then the form's text followed by "Double Click to Show" 
	''' is used when the form is installed.
	''' </summary>
	''' <remarks>Sets and returns the tooltip displayed next to the tray icon.</remarks>
	Public Property Text() As String
		Get
			Return mNotifyIcon.Text
		End Get
		Set(ByVal Value As String)
			mNotifyIcon.Text = Value
		End Set
	End Property

#End Region

#Region " Methods "

	''' <summary>
	''' Installs the form in the tray minimizer. Once installed the tray minimizing function is available to the form.
	''' </summary>
	''' <param name="Form">Required. A form to install in the tray minimizer.</param>
	''' <param name="EnabledOnInstall">Optional. Default is True. Enables the tray minimizer on install. 
	''' If set to false the form is installed in the tray minimizer but the tray minimizer is not enabled, 
	''' and the tray minimizer Enabled property is used to enable/disable the tray minimizing function for the form.</param>
	''' <remarks>Installs a form into the tray minimizer, optionally enabling it on install.</remarks>
	Public Sub Install(ByVal Form As Form, Optional ByVal EnabledOnInstall As Boolean = True)
		If (Not Form Is Nothing) Then
			mForm = Form
			AddHandler mForm.FormClosed, AddressOf mForm_FormClosed
			AddHandler mForm.FormClosing, AddressOf mForm_FormClosing
			AddHandler mForm.Resize, AddressOf mForm_Resize

			' An icon or text set before Install is kept. The form's values only fill in what
			' is still empty.
			If (mNotifyIcon.Icon Is Nothing) Then
				mNotifyIcon.Icon = mForm.Icon
			End If

			If (String.IsNullOrEmpty(mNotifyIcon.Text)) Then
				' NotifyIcon.Text takes at most 63 characters, so the form caption is cut to
				' the 41 that leave room for this suffix.
				mNotifyIcon.Text = Left(mForm.Text, 41) & vbCrLf & "Double Click to Show"
			End If

			' Set directly rather than through Enabled, so the form is then brought to match
			' by hiding it if minimised and showing it otherwise.
			mEnabled = EnabledOnInstall
			mNotifyIcon.Visible = EnabledOnInstall
			If (mForm.WindowState = FormWindowState.Minimized) Then
				HideForm()
			Else
				ShowForm()
			End If
		End If
	End Sub

	''' <summary>
	''' Uninstalls the current form installed in the tray minimizer. If no forms are installed calling this method is a harmless call.
	''' </summary>
	''' <remarks>Uninstalls a form from the tray minimizer.</remarks>
	Public Sub Uninstall()
		mEnabled = False
		mNotifyIcon.Visible = False

		If (Not mForm Is Nothing) Then
			RemoveHandler mForm.FormClosed, AddressOf mForm_FormClosed
			RemoveHandler mForm.FormClosing, AddressOf mForm_FormClosing
			RemoveHandler mForm.Resize, AddressOf mForm_Resize
			mForm = Nothing
		End If
	End Sub

	''' <summary>
	''' Shows the form thats installed in the tray minimizer if previously hidden from the taskbar.
	''' </summary>
	''' <remarks>Shows the form thats installed in the tray minimizer.</remarks>
	Public Sub ShowForm()
		If Not mForm Is Nothing Then
			' Restored first: on Mono, showing a form that is still minimised raises Resize, which
			' would hide it again.
			If mForm.WindowState = FormWindowState.Minimized Then
				mForm.WindowState = FormWindowState.Normal
			End If

			If (Not mForm.ShowInTaskbar) Then
				mForm.Visible = True
				mForm.ShowInTaskbar = True
				mForm.FormBorderStyle = FormBorderStyle.Sizable
			End If

			' The icon stays only if enabled and HideIconOnShow is off.
			mNotifyIcon.Visible = (mEnabled AndAlso Not mHideIconOnShow)
		End If
	End Sub

	''' <summary>
	''' Hides the form thats installed in the tray minimizer if shown.
	''' </summary>
	''' <remarks>Hides the form thats installed in the tray minimizer.</remarks>
	Public Sub HideForm()
		If (Not mForm Is Nothing) Then
			' Does nothing while disabled, so the Hide menu item and minimising leave the form
			' on the taskbar.
			If (mEnabled) Then

				If (mForm.WindowState <> FormWindowState.Minimized) Then
					mForm.WindowState = FormWindowState.Minimized
				End If

				' Setting WindowState above raises Resize, which calls HideForm again while
				' the form is still visible. The inner call does the hiding, and this check
				' makes the outer call skip it.
				If (mForm.ShowInTaskbar) Then
					mForm.FormBorderStyle = FormBorderStyle.FixedToolWindow
					' A form with ShowInTaskbar False counts as in the tray for FormIsHidden
					' and ShowForm, even if the form cleared it itself.
					mForm.ShowInTaskbar = False
					mForm.Visible = False
				End If

				' Brings the icon back if HideIconOnShow hid it on show.
				mNotifyIcon.Visible = mEnabled
			End If
		End If
	End Sub

	Public Sub ShowBalloonTip(ByVal Timeout As Integer)
		mNotifyIcon.ShowBalloonTip(Timeout)
	End Sub

	Public Sub ShowBalloonTip(ByVal Timeout As Integer, ByVal TipTitle As String, ByVal TipText As String, ByVal TipIcon As ToolTipIcon)
		mNotifyIcon.ShowBalloonTip(Timeout, TipTitle, TipText, TipIcon)
	End Sub

#End Region

#Region " Dialog Event Handlers "

	Private Sub mNotifyIcon_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
		ShowForm()
	End Sub

	Private Sub mMenu_Show(ByVal sender As Object, ByVal e As EventArgs)
		ShowForm()
	End Sub

	Private Sub mMenu_Hide(ByVal sender As Object, ByVal e As EventArgs)
		HideForm()
	End Sub

	Private Sub mMenu_Exit(ByVal sender As Object, ByVal e As EventArgs)
		If (Not mForm Is Nothing) Then
			' The flag lets FormClosing pass this close through even when MinimizeOnClose is
			' set. Close raises FormClosing before it returns, so clearing the flag afterwards
			' means a later close by the user is again sent to the tray.
			mSysTrayExit = True
			mForm.Close()
			mSysTrayExit = False
		End If
	End Sub

	Private Sub mForm_Resize(ByVal sender As Object, ByVal e As EventArgs)
		' Events from any form other than the installed one are ignored.
		If (sender Is mForm AndAlso mEnabled = True) Then
			Select Case mForm.WindowState
				Case FormWindowState.Minimized
					If (mForm.Visible) Then
						HideForm()
					End If
				Case Else
					If (Not mForm.Visible) Then
						ShowForm()
					End If
			End Select
		End If
	End Sub

	Private Sub mForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
		' Only closes by the user are turned into a hide, and only while enabled, because HideForm
		' does nothing while disabled. Other close reasons, such as Windows shutting down or the
		' application exiting, go ahead.
		If (sender Is mForm AndAlso e.CloseReason = CloseReason.UserClosing AndAlso mMinimizeOnClose AndAlso mEnabled AndAlso Not mSysTrayExit) Then
			HideForm()
			e.Cancel = True
		End If
	End Sub

	Private Sub mForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
		If (sender Is mForm) Then
			' Detaches the handlers and hides the tray icon, so a closed form no longer drives
			' this manager.
			Uninstall()
		End If
	End Sub

#End Region

End Class
