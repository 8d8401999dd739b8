' Implements a dialog that creates a new StationMaster or edits an existing one. The constructor
' stores the station and the list of configured stations, and OnLoad sets the title and calls
' InitializeFormControls, which creates the FormValidator and registers each input with its rule.
' The validator's ControlValidated event toggles the OK button. OK saves only when every control
' is valid and the name is unique; the values are then copied into StnConfig, which the caller
' reads after DialogResult.OK.
Imports System.Text
Imports RenleTro.Logger

Imports RenleTro.QuataRen.Core
Imports RenleTro.Windows.Forms

''' <summary>
''' Dialog for editing the Station
''' </summary>
Partial Public Class frmEditStation
    
    ''' <summary>
    ''' A name must start with a letter, followed by up to 17 letters, digits, underscores or
    ''' hyphens, so 1 to 18 characters in all: "A1" passes and "1A" fails.
    ''' </summary>
    Const StationName_REGEX As String = "^[A-Za-z][A-Za-z0-9_-]{0,17}$"
    Const ActivationKey_REGEX As String = "^[A-Za-z0-9/+]{1,100}$"
    ''' <summary>
    ''' Accepts 1 to 1250 Base64 characters, including padding '='.
    ''' </summary>
    Const LicenseKey_REGEX As String = "^[A-Za-z0-9+/=]{1,1250}$"


  'private properties
  Private mStnConfig As StationMaster
  Private ReadOnly mStnList As List(Of StationMaster)

  Private mValidator As FormValidator
  Private mStationAliasValidator As FormValidator

  ''' <summary>
  ''' Get or set the Station Configuration being edited
  ''' </summary>
  Public Property StnConfig() As StationMaster
    Get
      Return mStnConfig
    End Get
    Set
      mStnConfig = Value
    End Set
  End Property

  ''' <summary>
  ''' Constructor
  ''' </summary>
  ''' <param name="StnConfig">Station Configuration to edit</param>
  ''' <param name="StnList">List of Configured Stations</param>
  Public Sub New(ByVal StnConfig As StationMaster, ByVal StnList As List(Of StationMaster))
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'set properties
    mStnConfig = StnConfig
    mStnList = StnList
  End Sub

  Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    MyBase.OnLoad(e)
    ' Nothing means a new station, giving the title "New Station"; otherwise it is "Edit Station".
    Text = If(mStnConfig Is Nothing, "New", "Edit") & " Station"
    InitializeFormControls()
  End Sub

  Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnOK.Click
    If mValidator.AllControlsAreValid AndAlso ValidateControls() Then
      Me.GetDataFromFormControls()
      Me.DialogResult = DialogResult.OK
      Me.Close()
    End If
  End Sub

  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  Private Sub mValidator_ControlValidated(Ctrl As Control, IsValid As Boolean)
    ' The button follows the result of whichever control was validated last, so the save handler
    ' checks AllControlsAreValid again before saving.
    Me.btnOK.Enabled = IsValid
  End Sub

#Region "Methods: Station Setup"
  ''' <summary>
  ''' Initialize Form Controls
  ''' </summary>
  Private Sub InitializeFormControls()


    'create the validator
    mValidator = New FormValidator
    AddHandler mValidator.ControlValidated, AddressOf mValidator_ControlValidated

    ' The name can be typed only for a new station, and ValidateControls checks for duplicates
    ' only while this box is enabled.
    Me.txtName.Enabled = (mStnConfig Is Nothing)

    'Set default value if mStnConfig is null
    Dim Stn As StationMaster = New StationMaster()
    ' For a new station the blank StationMaster seeds the controls; an edited station seeds them
    ' with its own values.
    If (Not mStnConfig Is Nothing) Then
      Stn = mStnConfig
    End If

    'set controls
    mValidator.AddCustomRegEx(Me.txtName, Stn.Name, StationName_REGEX, True)
    ' The pattern has no anchors, so any text containing at least one non-space character passes.
    mValidator.AddCustomRegEx(Me.txtDescription, Stn.Description, "[^ ]+", True)

    If String.IsNullOrEmpty(Stn.StationType) Then
      txtStationType.Text = String.Empty
    Else
      txtStationType.Text = Stn.StationType
    End If


    ' The IP address is shown without a validator and is not copied back on save.
    Me.txtIPAddress.Text = Stn.IPAddress
    mValidator.AddCustom(Me.rtxActivationKey, Stn.ActivationKey, AddressOf ValidateActivationKey, True)
    mValidator.AddCustomRegEx(Me.rtxLicenseKey, Stn.LicenseKey, LicenseKey_REGEX, True)


  End Sub

  Protected Function ValidateActivationKey(Ctrl As Control) As Boolean
    Dim IsValid As Boolean
    Dim SerialNumber As String

    If String.IsNullOrEmpty(Ctrl.Text) Then
      IsValid = False
    Else
      ' The trimmed key is written back into the control, so the saved key has no surrounding
      ' whitespace.
      Dim NewActivationKey As String = Ctrl.Text.Trim()
      Ctrl.Text = NewActivationKey
      SerialNumber = GetSerialNumberFromActivationKey(NewActivationKey)
      If (Not String.IsNullOrEmpty(SerialNumber)) Then
        IsValid = True
      Else
        IsValid = False
      End If
    End If

    Return IsValid
  End Function

  Private Function GetSerialNumberFromActivationKey(ActivationKey As String) As String
    Dim SerialNumber As String = Nothing
    Try
      Dim KeyData() As Byte = Convert.FromBase64String(ActivationKey)
      Dim DataSplit() As String = Encoding.UTF8.GetString(KeyData).Split(New Char() {"|"c})
      ' "SN1|x" splits into two parts and returns "SN1", while "a|b|c" gives three parts and
      ' returns Nothing. Text that is not Base64 throws, is logged below, and also returns
      ' Nothing.
      If DataSplit.Count <= 2 Then
        SerialNumber = DataSplit(0)
      Else
        SerialNumber = Nothing
      End If
    Catch ex As Exception
      AppLogger.LogMsg(LogLevel.Error, "Failed to Decrypt ActivationKey: {0}-{1}", ActivationKey, ex.Message)
    End Try
    Return SerialNumber
  End Function

  Private Function ValidateControls() As Boolean
    Dim StnName As String = Me.txtName.Text.Trim()

    If Me.txtName.Enabled Then
      For Each Station As StationMaster In mStnList
        ' The first listed station with the same trimmed name shows the message and blocks the
        ' save.
        If (StnName = Station.Name) Then
          MessageBox.Show(String.Format("Station Name '{0}' is already defined.", StnName), "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Return False
        End If
      Next
    End If
    Return True
  End Function
  Private Sub GetDataFromFormControls()
    If mValidator.AllControlsAreValid Then

      ' A new station gets a new object; an edited one keeps the fields this form does not set,
      ' such as its IP address. The caller reads StnConfig after OK to get the result.
      If mStnConfig Is Nothing Then mStnConfig = New StationMaster()

      mStnConfig.Name = txtName.Text.Trim()
      mStnConfig.Description = txtDescription.Text.Trim()

      mStnConfig.StationType = txtStationType.Text.Trim()
      mStnConfig.ActivationKey = rtxActivationKey.Text

      mStnConfig.LicenseKey = rtxLicenseKey.Text

    End If
  End Sub

#End Region

End Class
