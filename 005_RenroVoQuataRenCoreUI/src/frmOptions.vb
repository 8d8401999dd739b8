Imports System.Data.SqlClient
Imports System.ServiceProcess
Imports RenleTro
Imports RenleTro.Extensions

''' <summary>
''' Options dialog for editing the SQL Server connection settings held in App.Configuration. OnLoad
''' copies the stored values into the fields. OK saves only when VerifySettings passes, persisting
''' through Configuration.Write before closing, and Cancel closes without saving. The test button
''' builds a connection from the fields as they stand, without saving them. The SQL login checkbox
''' is the inverse of the stored integrated-security flag and controls the panel that holds the user
''' and password boxes.
''' </summary>
Public Class frmOptions
    Inherits Form

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        Me.LoadAppSettings()
    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Failed verification leaves the dialog open with the entered values kept.
        If Me.VerifySettings Then
            Me.SaveAppSettings()
            Me.Close()
        End If
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub LoadAppSettings()
        With App.Configuration
            Me.txtRenroVoSQLDataSource.Text = .SQLServer
            Me.txtRenroVoInitialCatalog.Text = .SQLRenroVoDataSource
            ' The checkbox inverts the stored flag, so a stored IntegratedSecurity of True shows
            ' as unchecked.
            Me.chkRenroVoUseSqlLogin.Checked = Not .SQLIntegratedSecurity
            Me.txtRenroVoSqlUser.Text = .SQLUser
            Me.txtRenroVoSQLPassword.Text = .SQLPassword
        End With
        ' This is set directly because assigning Checked raises CheckedChanged only when the value
        ' changes, so an unchecked box loaded over the default would leave the panel untouched.
        Me.pnlSnapshotSQLLogin.Enabled = Me.chkRenroVoUseSqlLogin.Checked
    End Sub
    Private Function VerifySettings() As Boolean
        ' The checks stop at the first blank field, so only one name is reported: blank Data
        ' Source and Initial Catalog give just "Data Source must not be blank." User Id is
        ' required only with SQL login, and the password may be blank.
        Dim Missing As String = ""
        If Me.txtRenroVoSQLDataSource.Text.Trim() = "" Then
            Missing = "Data Source"
        ElseIf Me.txtRenroVoInitialCatalog.Text.Trim() = "" Then
            Missing = "Initial Catalog"
        ElseIf Me.chkRenroVoUseSqlLogin.Checked AndAlso Me.txtRenroVoSqlUser.Text.Trim() = "" Then
            Missing = "User Id"
        End If
        If Missing <> "" Then
            MessageBox.Show(String.Format("{0} must not be blank.", Missing), "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return (Missing = "")
    End Function
    Private Sub SaveAppSettings()
        With App.Configuration
            .SQLServer = Me.txtRenroVoSQLDataSource.Text.Trim()
            .SQLRenroVoDataSource = Me.txtRenroVoInitialCatalog.Text.Trim()
            .SQLIntegratedSecurity = Not Me.chkRenroVoUseSqlLogin.Checked
            .SQLUser = Me.txtRenroVoSqlUser.Text.Trim()
            ' The password is stored as typed, without trimming. The user and password are saved
            ' even when integrated security is chosen.
            .SQLPassword = Me.txtRenroVoSQLPassword.Text
        End With
        ' All properties are assigned first, and the single Write call then persists them
        ' together.
        App.Configuration.Write()
    End Sub

    ''' <summary>
    ''' Opens a connection built from the fields on screen, as the Core builds its own.
    ''' </summary>
    Private Sub btnRenroVoTestSqlConnectionString_Click(sender As Object, e As EventArgs) Handles btnRenroVoTestSqlConnectionString.Click
        Dim ConnStrBuilder As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()

        ConnStrBuilder.ApplicationName = My.Application.Info.ProductName
        ' ConnectTimeout is in seconds, so an unreachable server fails within about five seconds
        ' while the UI thread waits.
        ConnStrBuilder.ConnectTimeout = 5
        ConnStrBuilder.DataSource = Me.txtRenroVoSQLDataSource.Text.Trim()
        ConnStrBuilder.InitialCatalog = Me.txtRenroVoInitialCatalog.Text.Trim()
        ConnStrBuilder.IntegratedSecurity = Not Me.chkRenroVoUseSqlLogin.Checked
        ' Credentials are added only for SQL login, so an integrated test never sends the user or
        ' password.
        If Me.chkRenroVoUseSqlLogin.Checked Then
            ConnStrBuilder.UserID = Me.txtRenroVoSqlUser.Text.Trim()
            ConnStrBuilder.Password = Me.txtRenroVoSQLPassword.Text
        End If

        Try
            ' The Using block closes the connection right after Open, so only opening is tested.
            ' Any failure, such as a bad server name or a rejected login, goes to the Catch block.
            Using Conn As New SqlConnection(ConnStrBuilder.ConnectionString)
                Conn.Open()
            End Using
            MessageBox.Show("The connection opened.", "Success", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("The connection did not open." & vbCrLf & ex.Message, "Error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub chkRenroVoUseSqlLogin_CheckedChanged(sender As Object, e As EventArgs) Handles chkRenroVoUseSqlLogin.CheckedChanged
        ' Disabling the panel also disables the user and password boxes inside it, so they take
        ' input only while SQL login is checked.
        Me.pnlSnapshotSQLLogin.Enabled = Me.chkRenroVoUseSqlLogin.Checked
    End Sub
End Class
