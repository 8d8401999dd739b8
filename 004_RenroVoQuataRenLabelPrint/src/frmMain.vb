Imports System.IO
Imports System.Net.Sockets
Imports RenleTro
Imports RenleTro.Logger
Imports RenleTro.QuataRen.Core
Imports RenleTro.Threading

''' <summary>
''' Main window of the label-print station. The read timer sends every file found in the data
''' folder, as it is, to the label printer's raw print port; a printed file is moved to the success
''' folder and copied to the global success folder (where frmReprint finds it), a file the printer
''' does not take is moved to the failure folder. Options and Reprint sit behind their passwords.
''' </summary>
Public Class frmMain

    Private Const PRINTER_PORT As Integer = 9100

    Private WithEvents mCoreClient As CoreClientControl

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        mCoreClient = New CoreClientControl(App.Configuration.CoreEndPointName, App.Configuration.PrinterSerialNbr)
        mCoreClient.Start()

        setReadTimerInterval(App.Configuration.TimeBetweenReads_Seconds * 1000)
        enableReadTimer()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        disableReadTimer()
        ThreadManager.ShutdownThreads(5000, mCoreClient)
        MyBase.OnFormClosed(e)
    End Sub

#Region "Read Timer"

    Public Sub enableReadTimer()
        tmrRead.Start()
    End Sub

    Public Sub disableReadTimer()
        tmrRead.Stop()
    End Sub

    Public Sub setReadTimerInterval(ms As Integer)
        tmrRead.Interval = ms
    End Sub

    Private Sub tmrRead_Tick(sender As Object, e As EventArgs) Handles tmrRead.Tick
        ' The timer is held while the files are sent, so a slow printer does not stack up ticks.
        tmrRead.Stop()
        Try
            PrintDataFiles()
        Finally
            tmrRead.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Sends each file of the data folder to the printer and files it under success (plus a copy
    ''' in global success) or failure.
    ''' </summary>
    Private Sub PrintDataFiles()
        If Not Directory.Exists(App.Configuration.DataFolderFilePath) Then Return

        For Each FileName As String In Directory.GetFiles(App.Configuration.DataFolderFilePath)
            Dim ShortFileName As String = Path.GetFileName(FileName)
            Try
                Dim Printed As Boolean = False
                Try
                    SendToPrinter(FileName)
                    Printed = True
                Catch ex As Exception
                    AppLogger.LogMsg(LogLevel.Error, "frmMain.PrintDataFiles - Printing {0} failed: {1}", FileName, ex.Message)
                End Try

                If Printed Then
                    Dim SuccessFile As String = MoveToFolder(FileName, App.Configuration.SuccessFolderFilePath)
                    Directory.CreateDirectory(App.Configuration.GlobalSuccessFolderFilePath)
                    File.Copy(SuccessFile, Path.Combine(App.Configuration.GlobalSuccessFolderFilePath, ShortFileName), True)
                    lblLastPrint.Text = String.Format("Last Label: {0} printed {1:G}", ShortFileName, Now)
                Else
                    MoveToFolder(FileName, App.Configuration.FailureFolderFilePath)
                    lblLastPrint.Text = String.Format("Last Label: {0} FAILED {1:G}", ShortFileName, Now)
                End If
            Catch ex As Exception
                ' The file stays in the data folder (e.g. still being written) and is tried again
                ' on the next tick.
                AppLogger.LogMsg(LogLevel.Error, "frmMain.PrintDataFiles - Filing {0} failed: {1}", FileName, ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Moves the file into Folder (created if missing), replacing a file of the same name, and
    ''' returns its new path.
    ''' </summary>
    Private Shared Function MoveToFolder(FileName As String, Folder As String) As String
        Directory.CreateDirectory(Folder)
        Dim NewFileName As String = Path.Combine(Folder, Path.GetFileName(FileName))
        If File.Exists(NewFileName) Then File.Delete(NewFileName)
        File.Move(FileName, NewFileName)
        Return NewFileName
    End Function

#End Region

#Region "Printer"

    ''' <summary>
    ''' Sends the file to the printer again; throws when the printer does not take it.
    ''' </summary>
    Public Sub Reprint(FileName As String)
        SendToPrinter(FileName)
        lblLastPrint.Text = String.Format("Last Label: {0} reprinted {1:G}", Path.GetFileName(FileName), Now)
    End Sub

    ''' <summary>
    ''' Sends the file's bytes, as they are, to the printer's raw print port.
    ''' </summary>
    Private Sub SendToPrinter(FileName As String)
        Dim Data As Byte() = File.ReadAllBytes(FileName)
        Using Client As New TcpClient()
            Dim Connecting As IAsyncResult = Client.BeginConnect(App.Configuration.PrinterIPAddress, PRINTER_PORT, Nothing, Nothing)
            If Not Connecting.AsyncWaitHandle.WaitOne(App.Configuration.MessageTimeOut_Seconds * 1000) Then
                Throw New TimeoutException(String.Format("Printer {0} did not answer", App.Configuration.PrinterIPAddress))
            End If
            Client.EndConnect(Connecting)
            Client.SendTimeout = App.Configuration.WriteTimeOut_sec * 1000
            Client.GetStream().Write(Data, 0, Data.Length)
        End Using
    End Sub

#End Region

#Region "Buttons"

    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnOptions.Click
        If CheckPassword(App.Configuration.InstalledResourceCode) Then
            Using frm As New frmOptions(Me, False)
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

    Private Sub btnReprint_Click(sender As Object, e As EventArgs) Handles btnReprint.Click
        If CheckPassword(App.Configuration.InstalledResourceCode2) Then
            ' frmReprint starts the timer again when it closes or after a reprint.
            disableReadTimer()
            Using frm As New frmReprint(Me, False)
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Asks for a password and compares its HMAC with the stored code, as frmOptions does.
    ''' </summary>
    Private Function CheckPassword(ResourceCode As String) As Boolean
        Using frm As New frmEnterPassword()
            If frm.ShowDialog(Me) <> DialogResult.OK Then Return False
            If Utility.Security.EncryptStringHMACSHA256AsBase64(frm.Password, "YOUR_HMAC_KEY") = ResourceCode Then Return True
        End Using
        MessageBox.Show("Invalid Password!", "Security", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

#End Region

#Region "Core Connection"

    Private Sub mCoreClient_ConnectionStatusChanged(sender As Object, IsConnected As Boolean) Handles mCoreClient.ConnectionStatusChanged
        ShowOnForm(Sub() lblConnection.Text = If(IsConnected, "Core: Connected", "Core: Not Connected"))
    End Sub

    Private Sub mCoreClient_AuthenticationChanged(sender As Object, AuthRsp As CoreAuthResponse) Handles mCoreClient.AuthenticationChanged
        Dim Text As String = If(AuthRsp.IsError, String.Format("Authentication: {0} {1}", AuthRsp.ErrCode, AuthRsp.ErrMsg), "Authentication: OK")
        ShowOnForm(Sub() lblAuthentication.Text = Text)
    End Sub

    ''' <summary>
    ''' The control raises its events on its own thread; labels are set on the form's thread.
    ''' </summary>
    Private Sub ShowOnForm(Action As MethodInvoker)
        If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(Action)
    End Sub

#End Region

End Class
