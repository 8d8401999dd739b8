Imports System.ServiceProcess
Imports RenleTro
Imports RenleTro.Extensions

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
    End Sub
    Private Function VerifySettings() As Boolean
        Return True
    End Function
    Private Sub SaveAppSettings()
        App.Configuration.Write()
    End Sub

    Private Sub btnRenroVoTestSqlConnectionString_Click(sender As Object, e As EventArgs) Handles btnRenroVoTestSqlConnectionString.Click

    End Sub

    Private Sub chkRenroVoUseSqlLogin_CheckedChanged(sender As Object, e As EventArgs) Handles chkRenroVoUseSqlLogin.CheckedChanged
        ' Disabling the panel also disables the user and password boxes inside it, so they take
        ' input only while SQL login is checked.
        Me.pnlSnapshotSQLLogin.Enabled = Me.chkRenroVoUseSqlLogin.Checked
    End Sub
End Class
