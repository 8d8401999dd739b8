' Keeps one shared settings object and loads it the first time App is used. If loading throws, the
' settings file is renamed aside under a timestamped name. A new object is then initialized with
' that file out of the way, and the original exception is logged.
Imports System.IO
Imports RenleTro.Logger
Imports Westwind.Utilities.Configuration

Public Class App
    Public Shared Property Configuration() As AppConfig
        Get
            Return _Configuration
        End Get
        Set(ByVal Value As AppConfig)
            _Configuration = Value
        End Set
    End Property
    Private Shared _Configuration As AppConfig

    Shared Sub New()

        Configuration = New AppConfig
        Try
            Configuration.Initialize()
        Catch ex As Exception
            Dim fnm As String = CType(Configuration.Provider, ConfigurationFileConfigurationProvider(Of AppConfig)).ConfigurationFile
            ' The millisecond timestamp keeps each set-aside file distinct when failures repeat.
            Dim newfnm = Path.Combine(Path.GetDirectoryName(fnm), String.Format("{0}-PARSE_ERROR-{1}.config", AppConfig.CONFIG_NAME, Now.ToString("yyyy-MM-dd HH_mm_ss_fff")))
            System.IO.File.Move(fnm, newfnm)
            Configuration = New AppConfig
            Configuration.Initialize()
            AppLogger.LogMsgUncond(LogLevel.ERROR, "Exception in Configuration Init: {0}", ex)
        End Try

    End Sub
End Class
