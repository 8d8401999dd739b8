Imports System.IO
Imports RenleTro.QuataRen.Core
Imports Westwind.Utilities.Configuration

''' <summary>
''' Settings of the Core service, persisted through Westwind AppConfiguration. SQLRenroVoDataSource
''' and SQLCustomerDataSource name the two databases (OpenConnection matches a connection's
''' Database against them); SQLServer and the login settings complete the connection string.
''' </summary>
Public Class AppConfig
    Inherits AppConfiguration

    ''' <summary>
    ''' CONFIG_NAME gives the settings file its name (CONFIG_NAME &amp; ".config"), and App's shared
    ''' constructor uses it as the prefix when it renames a file that failed to parse. Changing it
    ''' makes the service look for a different file, so it would no longer find the existing one.
    ''' </summary>
    Friend Const CONFIG_NAME As String = "RenroVo.QuataRen.Core"
    Private Const Default_SQLServer As String = "localhost"
    Private Const Default_SQLRenroVoDataSource As String = "RenroVo_QuataRen"
    Private Const Default_SQLCustomerDataSource As String = "RenroVo_CustomerDataBase"
    ''' <summary>
    ''' With integrated security True, GetSqlConnectionString never reads SQLUser or SQLPassword.
    ''' The login defaults below only matter once this is set to False.
    ''' </summary>
    Private Const Default_SQLIntegratedSecurity As Boolean = True
    Private Const Default_SQLUser As String = ""
    Private Const Default_SQLPassword As String = ""

    Private _SQLServer As String
    Private _SQLRenroVoDataSource As String
    Private _SQLCustomerDataSource As String
    Private _SQLIntegratedSecurity As Boolean
    Private _SQLUser As String
    Private _SQLPassword As String

    Public Property SQLServer() As String
        Get
            Return _SQLServer
        End Get
        Set(ByVal Value As String)
            _SQLServer = Value
        End Set
    End Property

    Public Property SQLRenroVoDataSource() As String
        Get
            Return _SQLRenroVoDataSource
        End Get
        Set(ByVal Value As String)
            _SQLRenroVoDataSource = Value
        End Set
    End Property

    Public Property SQLCustomerDataSource() As String
        Get
            Return _SQLCustomerDataSource
        End Get
        Set(ByVal Value As String)
            _SQLCustomerDataSource = Value
        End Set
    End Property

    Public Property SQLIntegratedSecurity() As Boolean
        Get
            Return _SQLIntegratedSecurity
        End Get
        Set(ByVal Value As Boolean)
            _SQLIntegratedSecurity = Value
        End Set
    End Property

    Public Property SQLUser() As String
        Get
            Return _SQLUser
        End Get
        Set(ByVal Value As String)
            _SQLUser = Value
        End Set
    End Property

    Public Property SQLPassword() As String
        Get
            Return _SQLPassword
        End Get
        Set(ByVal Value As String)
            _SQLPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' SetDefaults overwrites all six settings, including any already loaded from the file. Calling
    ''' it after Initialize replaces the stored values held in memory.
    ''' </summary>
    Public Sub SetDefaults()

        SQLServer = Default_SQLServer
        SQLRenroVoDataSource = Default_SQLRenroVoDataSource
        SQLCustomerDataSource = Default_SQLCustomerDataSource
        SQLIntegratedSecurity = Default_SQLIntegratedSecurity
        SQLUser = Default_SQLUser
        SQLPassword = Default_SQLPassword

    End Sub

    ''' <summary>
    ''' Defaults are set here, before any Initialize. A fresh instance, such as the one App builds
    ''' after a parse error, therefore already holds the values listed above.
    ''' </summary>
    Public Sub New()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Stores the settings in a per-machine folder under CommonApplicationData.
    ''' </summary>
    Protected Overrides Function OnCreateDefaultProvider(sectionName As String, configData As Object) As IConfigurationProvider
        Dim provider = New ConfigurationFileConfigurationProvider(Of AppConfig)()

        ' The provider writes its file inside this folder, so the folder is created first when it
        ' does not exist yet.
        If Not Directory.Exists(CoreClientControl.GetCommonAppDataPath()) Then
            Directory.CreateDirectory(CoreClientControl.GetCommonAppDataPath())
        End If
        provider.ConfigurationSection = sectionName
        ' App reads this same path back from the provider to move an unreadable file aside before
        ' it retries.
        provider.ConfigurationFile = Path.Combine(CoreClientControl.GetCommonAppDataPath(), CONFIG_NAME & ".config")
        provider.EncryptionKey = "ENCRYPTION_KEY_PLACEHOLDER"
        ' SQLPassword is the only property named for encryption. The other settings, SQLUser
        ' included, are not listed here.
        provider.PropertiesToEncrypt = "SQLPassword"

        Return provider

    End Function

End Class
