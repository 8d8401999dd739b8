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

    Private _CoreEndpointName As String
    Private _StationViewOrder As String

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

    Public Sub SetDefaults()
        CoreEndpointName = Default_CoreEndpointName
        StationViewOrder = Default_StationViewOrder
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
