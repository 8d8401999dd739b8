' Defines the application's persisted settings as plain properties, each backed by a private
' field. The constructor fills them from constant defaults before anything is read. The Westwind
' AppConfiguration base then loads them through the provider built in OnCreateDefaultProvider.
' That provider targets a .config file in the common application data folder that Globals
' computes, and it creates that folder if it is missing. App drives the sequence by constructing
' the object and calling Initialize, so the defaults are what the object holds before the file's
' values are applied.
Imports RenleTro.SQL
Imports System.Configuration
Imports System.IO
Imports Westwind.Utilities.Configuration
Imports RenleTro.Logger

Public Class AppConfig
    Inherits AppConfiguration

    ''' <summary>
    ''' The settings file is this name plus ".config"; App also uses this name for the file it
    ''' sets aside after a parse failure.
    ''' </summary>
    Friend Const CONFIG_NAME As String = "RenroVo.QuataRen.LabelPrint"
    Private Const DEFAULT_VERBOSELOGGINGENABLED As Boolean = False
    ''' <summary>
    ''' Both installed resource codes default to the same constant string.
    ''' </summary>
    Private Const DEFAULT_INSTALLEDRESOURCECODE As String = "rWtWhiQwDjsxlhV3KgjlyEwUx+SE67r7qFkQG9Vu1cY="
    Private Const DEFAULT_INSTALLEDRESOURCECODE2 As String = "rWtWhiQwDjsxlhV3KgjlyEwUx+SE67r7qFkQG9Vu1cY="
    ''' <summary>
    ''' Both purge settings default to 180 days.
    ''' </summary>
    Private Const Default_PortalObservationsPurgeDays As Integer = 180
    Private Const Default_ObservationLogPurgeDays As Integer = 180
    Private Const Default_Location As String = ""
    Private Const Default_CoreEndPointName As String = "netTcp_CoreMain"
    Private Const Default_PrinterIPAddress As String = "172.16.0.5"
    Private Const Default_MessageTimeOut_Seconds As Integer = 10
    Private Const Default_DataFolderFilePath As String = "C:\Data"
    Private Const Default_SuccessFolderFilePath As String = "C:\Success"
    Private Const Default_FailureFolderFilePath As String = "C:\Failure"
    Private Const Default_DisplacedFolderFilePath As String = "C:\Displaced"
    Private Const Default_GlobalSuccessFolderFilePath As String = "C:\GlobalSuccess"
    ''' <summary>
    ''' 1073741824 = 1024 × 1024 × 1024, so the default threshold is 1 GiB.
    ''' </summary>
    Private Const Default_LowStorageThresholdinBytes As Long = 1073741824
    Private Const Default_TimeBetweenReads_Seconds As Integer = 10
    Private Const Default_FileAgeLimit_Days As Integer = 7
    Private Const Default_OverrideProduct As Boolean = False
    Private Const Default_WriteTimeOut_sec As Integer = 60

    ''' <summary>
    ''' Each field below is read and written only through its matching public property.
    ''' </summary>
    Private _VerboseLoggingEnabled As Boolean
    Private _InstalledResourceCode As String
    Private _InstalledResourceCode2 As String
    Private _PortalObservationsPurgeDays As Integer
    Private _ObservationLogPurgeDays As Integer
    Private _Location As String
    Private _CoreEndPointName As String
    Private _PrinterIPAddress As String
    Private _MessageTimeOut_Seconds As Integer
    ''' <summary>
    ''' PrinterSerialNbr and PrinterMAC_Addr have no default constant and are not set by
    ''' SetDefaults, so they stay Nothing unless the settings file supplies them.
    ''' </summary>
    Private _PrinterSerialNbr As String
    Private _PrinterMAC_Addr As String
    Private _WriteTimeOut_sec As Integer
    Private _OverrideProduct As Boolean
    Private _LowStorageThresholdinBytes As Long
    Private _DataFolderFilePath As String
    Private _SuccessFolderFilePath As String
    Private _FailureFolderFilePath As String
    Private _DisplacedFolderFilePath As String
    Private _GlobalSuccessFolderFilePath As String
    Private _FileAgeLimit_Days As Integer
    Private _TimeBetweenReads_Seconds As Integer

    Public Property VerboseLoggingEnabled() As Boolean
        Get
            Return _VerboseLoggingEnabled
        End Get
        Set(ByVal Value As Boolean)
            _VerboseLoggingEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' InstalledResourceCode and InstalledResourceCode2 are stored as given, with no check or
    ''' transformation here.
    ''' </summary>
    Public Property InstalledResourceCode() As String
        Get
            Return _InstalledResourceCode
        End Get
        Set(ByVal Value As String)
            _InstalledResourceCode = Value
        End Set
    End Property

    Public Property InstalledResourceCode2() As String
        Get
            Return _InstalledResourceCode2
        End Get
        Set(ByVal Value As String)
            _InstalledResourceCode2 = Value
        End Set
    End Property

    Public Property PortalObservationsPurgeDays() As Integer
        Get
            Return _PortalObservationsPurgeDays
        End Get
        Set(ByVal Value As Integer)
            _PortalObservationsPurgeDays = Value
        End Set
    End Property

    Public Property ObservationLogPurgeDays() As Integer
        Get
            Return _ObservationLogPurgeDays
        End Get
        Set(ByVal Value As Integer)
            _ObservationLogPurgeDays = Value
        End Set
    End Property

    ''' <summary>
    ''' Location's default is a zero-length string rather than Nothing.
    ''' </summary>
    Public Property Location As String
        Get
            Return _Location
        End Get
        Set(ByVal value As String)
            _Location = value
        End Set
    End Property

    Public Property CoreEndPointName As String
        Get
            Return _CoreEndPointName
        End Get
        Set(ByVal value As String)
            _CoreEndPointName = value
        End Set
    End Property

    ''' <summary>
    ''' PrinterIPAddress is kept as a string and is not parsed or validated in this class.
    ''' </summary>
    Public Property PrinterIPAddress As String
        Get
            Return _PrinterIPAddress
        End Get
        Set(ByVal value As String)
            _PrinterIPAddress = value
        End Set
    End Property

    ''' <summary>
    ''' MessageTimeOut_Seconds is counted in seconds and defaults to 10.
    ''' </summary>
    Public Property MessageTimeOut_Seconds As Integer
        Get
            Return _MessageTimeOut_Seconds
        End Get
        Set(ByVal value As Integer)
            _MessageTimeOut_Seconds = value
        End Set
    End Property

    Public Property PrinterSerialNbr() As String
        Get
            Return _PrinterSerialNbr
        End Get
        Set(ByVal Value As String)
            _PrinterSerialNbr = Value
        End Set
    End Property

    Public Property PrinterMAC_Addr() As String
        Get
            Return _PrinterMAC_Addr
        End Get
        Set(ByVal Value As String)
            _PrinterMAC_Addr = Value
        End Set
    End Property

    ''' <summary>
    ''' WriteTimeOut_sec is counted in seconds and defaults to 60, which differs from
    ''' MessageTimeOut_Seconds.
    ''' </summary>
    Public Property WriteTimeOut_sec() As Integer
        Get
            Return _WriteTimeOut_sec
        End Get
        Set(ByVal Value As Integer)
            _WriteTimeOut_sec = Value
        End Set
    End Property

    Public Property OverrideProduct() As Boolean
        Get
            Return _OverrideProduct
        End Get
        Set(ByVal Value As Boolean)
            _OverrideProduct = Value
        End Set
    End Property

    ''' <summary>
    ''' LowStorageThresholdinBytes is a Long, so values above Integer's range, such as the 1 GiB
    ''' default, fit.
    ''' </summary>
    Public Property LowStorageThresholdinBytes() As Long
        Get
            Return _LowStorageThresholdinBytes
        End Get
        Set(ByVal Value As Long)
            _LowStorageThresholdinBytes = Value
        End Set
    End Property

    ''' <summary>
    ''' The folder paths are stored as given; nothing here checks that they exist or creates them.
    ''' </summary>
    Public Property DataFolderFilePath() As String
        Get
            Return _DataFolderFilePath
        End Get
        Set(ByVal Value As String)
            _DataFolderFilePath = Value
        End Set
    End Property

    Public Property SuccessFolderFilePath() As String
        Get
            Return _SuccessFolderFilePath
        End Get
        Set(ByVal Value As String)
            _SuccessFolderFilePath = Value
        End Set
    End Property

    Public Property FailureFolderFilePath() As String
        Get
            Return _FailureFolderFilePath
        End Get
        Set(ByVal Value As String)
            _FailureFolderFilePath = Value
        End Set
    End Property

    Public Property DisplacedFolderFilePath() As String
        Get
            Return _DisplacedFolderFilePath
        End Get
        Set(ByVal Value As String)
            _DisplacedFolderFilePath = Value
        End Set
    End Property

    Public Property GlobalSuccessFolderFilePath() As String
        Get
            Return _GlobalSuccessFolderFilePath
        End Get
        Set(ByVal Value As String)
            _GlobalSuccessFolderFilePath = Value
        End Set
    End Property

    ''' <summary>
    ''' FileAgeLimit_Days is counted in days and defaults to 7.
    ''' </summary>
    Public Property FileAgeLimit_Days() As Integer
        Get
            Return _FileAgeLimit_Days
        End Get
        Set(ByVal Value As Integer)
            _FileAgeLimit_Days = Value
        End Set
    End Property

    ''' <summary>
    ''' TimeBetweenReads_Seconds is counted in seconds and defaults to 10.
    ''' </summary>
    Public Property TimeBetweenReads_Seconds() As Integer
        Get
            Return _TimeBetweenReads_Seconds
        End Get
        Set(ByVal Value As Integer)
            _TimeBetweenReads_Seconds = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigns a constant default to every property except PrinterSerialNbr and PrinterMAC_Addr. No
    ''' assignment depends on another, so their order does not matter. Calling this on an already
    ''' loaded object resets the other settings but keeps those two printer values.
    ''' </summary>
    Public Sub SetDefaults()

        'Init Default values
        InstalledResourceCode = DEFAULT_INSTALLEDRESOURCECODE
        InstalledResourceCode2 = DEFAULT_INSTALLEDRESOURCECODE2
        PortalObservationsPurgeDays = Default_PortalObservationsPurgeDays
        ObservationLogPurgeDays = Default_ObservationLogPurgeDays
        Location = Default_Location
        VerboseLoggingEnabled = DEFAULT_VERBOSELOGGINGENABLED
        CoreEndPointName = Default_CoreEndPointName
        PrinterIPAddress = Default_PrinterIPAddress
        MessageTimeOut_Seconds = Default_MessageTimeOut_Seconds
        OverrideProduct = Default_OverrideProduct
        WriteTimeOut_sec = Default_WriteTimeOut_sec
        DataFolderFilePath = Default_DataFolderFilePath
        SuccessFolderFilePath = Default_SuccessFolderFilePath
        FailureFolderFilePath = Default_FailureFolderFilePath
        TimeBetweenReads_Seconds = Default_TimeBetweenReads_Seconds
        LowStorageThresholdinBytes = Default_LowStorageThresholdinBytes
        FileAgeLimit_Days = Default_FileAgeLimit_Days
        GlobalSuccessFolderFilePath = Default_GlobalSuccessFolderFilePath
        DisplacedFolderFilePath = Default_DisplacedFolderFilePath

    End Sub

    ''' <summary>
    ''' Setting defaults in the constructor means any new object starts with those values, including
    ''' the one App builds after a parse failure.
    ''' </summary>
    Public Sub New()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' The base class calls this to obtain a provider. The section name is passed through, and
    ''' configData is not used.
    ''' </summary>
    Protected Overrides Function OnCreateDefaultProvider(sectionName As String, configData As Object) As IConfigurationProvider
        Dim provider = New ConfigurationFileConfigurationProvider(Of AppConfig)()

        ' The file provider needs the folder in order to write the file. CreateDirectory also
        ' builds any missing parent folder, such as the company level.
        If Not Directory.Exists(Globals.GetCommonAppDataPath) Then
            Directory.CreateDirectory(Globals.GetCommonAppDataPath)
        End If
        provider.ConfigurationSection = sectionName
        ' Example: CommonApplicationData\<Company>\<Product>\RenroVo.QuataRen.LabelPrint.config.
        ' App relies on this being a file provider when it renames the file.
        provider.ConfigurationFile = Path.Combine(Globals.GetCommonAppDataPath, CONFIG_NAME & ".config")
        ' EncryptionKey is the key the provider applies to whichever properties are listed for
        ' encryption.
        provider.EncryptionKey = "ENCRYPTION_KEY_PLACEHOLDER"
        ' The list of properties to encrypt is empty, so the key above is applied to none of them.
        provider.PropertiesToEncrypt = ""

        Return provider

    End Function

End Class
