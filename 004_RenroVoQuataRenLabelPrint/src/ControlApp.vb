' Starts the Windows Forms application through the Visual Basic application framework and keeps
' one shared instance that other code reaches through Instance. Main builds that instance and
' hands the command line to Run, which drives the OnInitialize, OnStartup and OnCreateMainForm
' overrides in turn. The main form is frmMain, and the process ends once that form closes. Shared
' helpers close the splash screen from any thread, report whether the process is 64-bit, and make
' a form borderless and maximized.
Option Strict On
Option Explicit On
Option Infer On

Friend Class ControlApp
    Inherits Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

    Friend Const SaltyDogCafe As String = "REPLACE_WITH_SALT"

    ''' <summary>
    ''' Set once in Main before Run, so Instance and CloseSplashScreen return or use Nothing if they
    ''' are reached before Main.
    ''' </summary>
    Private Shared mCtrlApp As ControlApp

    <STAThread()>
    Public Shared Sub Main(ByVal CommandLine As String())
        mCtrlApp = New ControlApp()
        mCtrlApp.Run(CommandLine)
        Return
    End Sub

    Public Shared ReadOnly Property Instance As ControlApp
        Get
            Return mCtrlApp
        End Get
    End Property


    Public Sub New()
        MyBase.New(Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
        Me.EnableVisualStyles = True
        ' A later launch is passed to this running instance instead of opening a second window.
        Me.IsSingleInstance = True
        Me.SaveMySettingsOnExit = True
        Me.ShutdownStyle = Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
    End Sub

    Shared Sub CloseSplashScreen()
        Try
            If (mCtrlApp.MainForm Is Nothing OrElse Not mCtrlApp.MainForm.IsHandleCreated()) Then MessageBox.Show("Main Form is Null or Handle is Null")
            If (mCtrlApp.SplashScreen IsNot Nothing) Then
                ' Invoke moves the call onto the splash screen's own thread, where this method
                ' runs again with InvokeRequired False and reaches Close.
                If (mCtrlApp.SplashScreen.InvokeRequired) Then
                    mCtrlApp.SplashScreen.Invoke(New MethodInvoker(AddressOf CloseSplashScreen))
                Else
                    mCtrlApp.SplashScreen.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Splash Screen Exception: " & ex.Message)
        End Try
    End Sub

    Public Shared Function IsRunningIn64BitMode() As Boolean
        ' IntPtr is 8 bytes in a 64-bit process and 4 bytes in a 32-bit one.
        Return IntPtr.Size = 8
    End Function

    Public Shared Sub SetupFormForFullScreen(ByVal Form As Form)
        Form.AutoScaleMode = AutoScaleMode.None
        Form.FormBorderStyle = FormBorderStyle.None
        Form.ControlBox = False
        Form.MaximizeBox = False
        Form.MinimizeBox = False
        Form.StartPosition = FormStartPosition.CenterScreen
        Form.WindowState = FormWindowState.Maximized
    End Sub


    Protected Overrides Sub OnCreateMainForm()
        Application.EnableVisualStyles()
        MyBase.MainForm = New frmMain
    End Sub

    ''' <summary>
    ''' Empty override, so no splash screen is created here and SplashScreen stays unset.
    ''' </summary>
    Protected Overrides Sub OnCreateSplashScreen()
    End Sub

    Protected Overrides Function OnInitialize(commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
        Threading.Thread.CurrentThread.Name = "Main App"
        ' Mask value 1 sets only bit 0, which pins the whole process to the first logical
        ' processor.
        Process.GetCurrentProcess.ProcessorAffinity = New IntPtr(CLng(1))

        Return MyBase.OnInitialize(commandLineArgs)
    End Function

    Protected Overrides Function OnStartup(eventArgs As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) As Boolean
        Return MyBase.OnStartup(eventArgs)
    End Function

    Protected Overrides Function OnUnhandledException(e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) As Boolean
        MessageBox.Show("An Unhandled Exception has occurred" & vbCrLf & vbCrLf & e.Exception.Message, "Unhandled Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ' The message is shown first, and the base handler then decides the outcome.
        Return MyBase.OnUnhandledException(e)
    End Function


End Class
