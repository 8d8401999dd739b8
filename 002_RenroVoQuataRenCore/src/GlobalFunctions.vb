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

        Dim ConnStrBuilder As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()

        ConnStrBuilder.ApplicationName = My.Application.Info.ProductName
        ConnStrBuilder.ConnectTimeout = 5
        ConnStrBuilder.DataSource = DataSource
        ConnStrBuilder.InitialCatalog = InitialCatalog

        If IntegratedSecurity Then
            ConnStrBuilder.IntegratedSecurity = True
        Else
            ConnStrBuilder.IntegratedSecurity = False
            ConnStrBuilder.UserID = User
            ConnStrBuilder.Password = Password
        End If

        Return ConnStrBuilder.ConnectionString

    End Function

End Module
