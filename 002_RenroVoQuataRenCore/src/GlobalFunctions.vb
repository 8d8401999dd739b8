Imports System.Data.SqlClient

Module GlobalFunctions

    ''' <summary>
    ''' Connection string of the RenroVo database, from the configured server, database and login.
    ''' </summary>
    Public Function GetRenroVoSqlConnectionString() As String

        With App.Configuration
            Return GetSqlConnectionString(.SQLServer, .SQLRenroVoDataSource, .SQLIntegratedSecurity, .SQLUser, .SQLPassword)
        End With

    End Function

    ''' <summary>
    ''' Connection string of the customer database, on the same server and login as the RenroVo database.
    ''' </summary>
    Public Function GetCustomerSqlConnectionString() As String

        With App.Configuration
            Return GetSqlConnectionString(.SQLServer, .SQLCustomerDataSource, .SQLIntegratedSecurity, .SQLUser, .SQLPassword)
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
