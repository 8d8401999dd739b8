' Dialog that asks for a password, with an on-screen keyboard, and returns it through Password.
' OnLoad registers the text box with a not-blank validator, and its ControlValidated event keeps
' OK enabled only while every control is valid. OK copies the text into Password and closes with
' DialogResult OK, while Cancel leaves Password unchanged.
Option Strict On
Option Explicit On
Option Infer On

Public Class frmEnterPassword

    #Region "Fields and Their Properties"

    Private mValidator As RenleTro.Windows.Forms.FormValidator

    Private mPassword As String = Nothing
    Public Property Password As String
        Get
            Return mPassword
        End Get
        Set(value As String)
            ' Setting this before the dialog is shown also fills the text box, so a caller can
            ' pre-fill the entry.
            mPassword = value
            Me.txtPassword.Text = mPassword
        End Set
    End Property


    #End Region

    #Region "Methods"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)

        Me.mValidator = New RenleTro.Windows.Forms.FormValidator()
        AddHandler mValidator.ControlValidated, AddressOf Me.mValidator_ControlValidated

        Me.mValidator.AddNotBlank(Me.txtPassword, Me.mPassword)

    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        ' Hides the keyboard on close so it does not stay on screen after the dialog has gone.
        Me.oskbPassword.HideKeyboard()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If (Me.mValidator.AllControlsAreValid()) Then
            Me.mPassword = Me.txtPassword.Text
            ' Setting DialogResult on a modal form closes it, and the caller reads Password
            ' afterward.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub mValidator_ControlValidated(ByVal Ctrl As Control, ByVal IsValid As Boolean)
        Me.btnOK.Enabled = Me.mValidator.AllControlsAreValid()
    End Sub

    Private Sub oskbPassword_Click(sender As Object, e As EventArgs) Handles oskbPassword.Click
        Me.oskbPassword.ShowKeyboard()
    End Sub

    #End Region

End Class
