' Starts the Windows Forms program through the Visual Basic application framework. Main builds the
' single shared instance and calls Run, and the framework then calls the overrides below to
' initialize, start up and create the main form. Instance and CloseSplashScreen read the shared
' field, so they rely on Main having run. Closing the main form ends the program, and unhandled
' exceptions are shown to the user before the base handling runs.
Imports RenroVo

Friend Class ControlApp
Inherits Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

    Private Shared mCtrlApp As ControlApp

    <STAThread>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Shared Sub Main(ByVal CommandLine() As String)
        ' The field is set before Run, which blocks until the program shuts down, so Instance
        ' returns Nothing before this point.
        mCtrlApp = New ControlApp()
        mCtrlApp.Run(CommandLine)
    End Sub

    Public Shared ReadOnly Property Instance As ControlApp
        Get
            Return mCtrlApp
        End Get
    End Property

    Public Sub New()
        MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
        EnableVisualStyles = True  'enable XP look
        ' A second launch passes its command line to this running instance instead of starting
        ' another process.
        IsSingleInstance = True
        SaveMySettingsOnExit = True
        ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
    End Sub

    Public Shared Sub CloseSplashScreen()
        'Close the splash
        If mCtrlApp.SplashScreen IsNot Nothing Then
            ' A caller on another thread re-enters this method through Invoke on the splash's own
            ' thread, where it takes the Else branch.
            If mCtrlApp.SplashScreen.InvokeRequired Then
                mCtrlApp.SplashScreen.Invoke(New Global.System.Windows.Forms.MethodInvoker(AddressOf CloseSplashScreen))
            Else
                mCtrlApp.SplashScreen.Close()
            End If
        End If
    End Sub

    Public Shared Function IsRunningIn64BitMode() As Boolean
        ' A pointer is 8 bytes in a 64-bit process and 4 bytes in a 32-bit one.
        Return (IntPtr.Size = 8)
    End Function

    '***************************************************************
    ' This proc is used to create the main form for the app.
    '***************************************************************
    Protected Overrides Sub OnCreateMainForm()
        Me.MainForm = New frmMain()
    End Sub

    Protected Overrides Sub OnCreateSplashScreen()
    End Sub

    Protected Overrides Function OnInitialize(ByVal commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
        System.Threading.Thread.CurrentThread.Name = "Main App"
        ' Mask 1 sets only bit 0, so the whole process, not just this thread, is limited to the
        ' first core.
        System.Diagnostics.Process.GetCurrentProcess.ProcessorAffinity = New System.IntPtr(1)      'ensure winforms app runs in first CPU core

        ' The base call must still run, because returning False stops startup.
        Return MyBase.OnInitialize(commandLineArgs)
    End Function

    Protected Overrides Function OnStartup(ByVal eventArgs As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) As Boolean
        Return MyBase.OnStartup(eventArgs)
    End Function

    '****************************************************************************************************
    ' For unhandled exceptions.  Show the error in a message box.
    '****************************************************************************************************
    Protected Overrides Function OnUnhandledException(ByVal e As Global.Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) As Boolean
        MessageBox.Show(
            "An Unhandled Exception has occurred" & vbNewLine & vbNewLine & e.Exception.Message,
            "Unhandled Exception",
            MessageBoxButtons.OK, MessageBoxIcon.Error
            )

        ' The base result decides whether the program keeps running after the message box.
        Return MyBase.OnUnhandledException(e)
    End Function

End Class
