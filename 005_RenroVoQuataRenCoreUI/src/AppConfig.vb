Imports System.IO
Imports Westwind.Utilities.Configuration

''' <summary>
''' Settings for the Core admin UI, persisted through Westwind AppConfiguration. The constructor
''' fills every default before any file is read, and OnCreateDefaultProvider decides where the file
''' lives.
''' </summary>
Public Class AppConfig
    Inherits AppConfiguration

    ''' <summary>
    ''' App uses this name for the file it sets aside after a parse failure.
    ''' </summary>
    Friend Const CONFIG_NAME As String = "RenroVo.QuataRen.CoreUI"
    Private Const Default_CoreEndpointName As String = "NetTcp_CoreUIService"
    Private Const Default_StationViewOrder As String = ""
    Private Const Default_SQLServer As String = "localhost"
    Private Const Default_SQLRenroVoDataSource As String = "RenroVo_QuataRen"
    Private Const Default_SQLIntegratedSecurity As Boolean = True
    Private Const Default_SQLUser As String = ""
    Private Const Default_SQLPassword As String = ""

    Private _CoreEndpointName As String
    Private _StationViewOrder As String
    Private _SQLServer As String
    Private _SQLRenroVoDataSource As String
    Private _SQLIntegratedSecurity As Boolean
    Private _SQLUser As String
    Private _SQLPassword As String

    ''' <summary>
    ''' Name of the client endpoint in App.config that CoreUIClient connects through.
    ''' </summary>
    Public Property CoreEndpointName As String
        Get
            Return _CoreEndpointName
        End Get
        Set(ByVal value As String)
            _CoreEndpointName = value
        End Set
    End Property

    ''' <summary>
    ''' Comma-separated station names in the order the station list shows them.
    ''' </summary>
    Public Property StationViewOrder As String
        Get
            Return _StationViewOrder
        End Get
        Set(ByVal value As String)
            _StationViewOrder = value
        End Set
    End Property

    ''' <summary>
    ''' The RenroVo database settings the Options dialog's Database tab shows, under the names and
    ''' defaults of the Core's own settings.
    ''' </summary>
    Public Property SQLServer As String
        Get
            Return _SQLServer
        End Get
        Set(ByVal value As String)
            _SQLServer = value
        End Set
    End Property

    Public Property SQLRenroVoDataSource As String
        Get
            Return _SQLRenroVoDataSource
        End Get
        Set(ByVal value As String)
            _SQLRenroVoDataSource = value
        End Set
    End Property

    Public Property SQLIntegratedSecurity As Boolean
        Get
            Return _SQLIntegratedSecurity
        End Get
        Set(ByVal value As Boolean)
            _SQLIntegratedSecurity = value
        End Set
    End Property

    Public Property SQLUser As String
        Get
            Return _SQLUser
        End Get
        Set(ByVal value As String)
            _SQLUser = value
        End Set
    End Property

    Public Property SQLPassword As String
        Get
            Return _SQLPassword
        End Get
        Set(ByVal value As String)
            _SQLPassword = value
        End Set
    End Property

    Public Sub SetDefaults()
        CoreEndpointName = Default_CoreEndpointName
        StationViewOrder = Default_StationViewOrder
        SQLServer = Default_SQLServer
        SQLRenroVoDataSource = Default_SQLRenroVoDataSource
        SQLIntegratedSecurity = Default_SQLIntegratedSecurity
        SQLUser = Default_SQLUser
        SQLPassword = Default_SQLPassword
    End Sub

    Public Sub New()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Stores the settings in a per-machine folder under CommonApplicationData, so every user
    ''' shares one file.
    ''' </summary>
    Protected Overrides Function OnCreateDefaultProvider(sectionName As String, configData As Object) As IConfigurationProvider
        Dim provider = New ConfigurationFileConfigurationProvider(Of AppConfig)()
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RenroVo")

        If Not Directory.Exists(folder) Then
            Directory.CreateDirectory(folder)
        End If
        provider.ConfigurationSection = sectionName
        provider.ConfigurationFile = Path.Combine(folder, CONFIG_NAME & ".config")
        provider.EncryptionKey = "ENCRYPTION_KEY_PLACEHOLDER"
        provider.PropertiesToEncrypt = ""

        Return provider

    End Function

End Class
