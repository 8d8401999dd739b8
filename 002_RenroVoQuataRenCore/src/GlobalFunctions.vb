Imports System.IO
Imports System.Data.SqlClient

Module GlobalFunctions

    ''' <summary>
    ''' Builds CommonApplicationData\Company\Product.
    ''' </summary>
    Public Function GetCommonAppDataPath() As String

        Static ret As String = Nothing

        If ret Is Nothing Then
            ret = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            ret = Path.Combine(ret, CleanFileName(My.Application.Info.CompanyName))
            ret = Path.Combine(ret, CleanFileName(My.Application.Info.ProductName))
        End If

        Return ret

    End Function

    Public Function CleanFileName(fileName As String) As String

        Return Path.GetInvalidFileNameChars.Aggregate(fileName,
                                                      Function(current, c) current.Replace(c.ToString(), String.Empty))

    End Function

    ''' <summary>
    ''' Connection string of the RenroVo database, from the configured server, database and login.
    ''' </summary>
    Public Function GetRenroVoSqlConnectionString() As String

        With App.Configuration
            Return GetSqlConnectionString(.SQLServer, .SQLRenroVoDataSource, .SQLIntegratedSecurity, .SQLUser, .SQLPassword)
        End With

    End Function

    Private Function GetSqlConnectionString(DataSource As String, InitialCatalog As String,
                                            IntegratedSecurity As Boolean, User As String, Password As String) As String

        Dim sqlConnection As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()

        sqlConnection.ApplicationName = My.Application.Info.ProductName
        sqlConnection.ConnectTimeout = 5
        sqlConnection.DataSource = DataSource
        sqlConnection.InitialCatalog = InitialCatalog

        If IntegratedSecurity Then
            sqlConnection.IntegratedSecurity = True
        Else
            sqlConnection.IntegratedSecurity = False
            sqlConnection.UserID = User
            sqlConnection.Password = Password
        End If

        Return sqlConnection.ConnectionString

    End Function

End Module
