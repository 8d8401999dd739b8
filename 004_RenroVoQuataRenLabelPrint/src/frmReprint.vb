''' <summary>
''' Reprints the label for a handling unit number typed by the user by finding a matching file in
''' the global success folder and passing that file's path to frmMain.Reprint. The owning frmMain is
''' supplied to the constructor. Its read timer is turned back on after a reprint succeeds or when
''' the user closes the form.
''' </summary>
Public Class frmReprint

    Public mfrmMain As frmMain
    Private mViewOnly As Boolean = False

    Public Sub New(ByVal frmMain1 As frmMain, ByVal ViewOnly As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        AddHandler FormClosing, AddressOf frmReprint_OnClose
        ' Add any initialization after the InitializeComponent() call.
        mViewOnly = ViewOnly
        mfrmMain = frmMain1
    End Sub

    Private Sub btnReprint_Click(sender As Object, e As EventArgs) Handles btnReprint.Click
        oskbHN.HideKeyboard()

        If IO.Directory.Exists(App.Configuration.GlobalSuccessFolderFilePath) Then
            ' The number must be H followed by exactly ten digits, such as H0123456789, and the
            ' anchors reject any extra characters.
            Dim Pattern As String = "^H[0-9]{10}$"
            Dim PatternRegex As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex(Pattern)
            Dim Reprint As Boolean
            Reprint = False
            If PatternRegex.IsMatch(txtHN.Text) Then
                Dim Files As String() = IO.Directory.GetFiles(App.Configuration.GlobalSuccessFolderFilePath)
                For Each FileName As String In Files
                    Dim ShortFileName As String = IO.Path.GetFileName(FileName)
                    ' Files are matched by name prefix, so any name that begins with the typed
                    ' number, whatever follows it, counts as a match.
                    If ShortFileName.StartsWith(txtHN.Text) Then
                        ' This is set before the Try, so the not-found message is skipped even if
                        ' this reprint throws.
                        Reprint = True
                        Try
                            mfrmMain.Reprint(App.Configuration.GlobalSuccessFolderFilePath & "\" & ShortFileName)

                        Catch ex As Exception
                            MessageBox.Show("Reprint Failed")
                            RenleTro.Logger.AppLogger.LogMsg(RenleTro.Logger.LogLevel.Error, "Exception in mfrmMain.Reprint:  Error={0}", ex.Message)
                            ' No success is reported and the form stays open; reading resumes when
                            ' the user closes it.
                            Continue For
                        End Try
                        If Reprint = True Then
                            ' Reading on the main form restarts before this form closes and the
                            ' success message is shown.
                            mfrmMain.enableReadTimer()
                            Me.Close()
                            MessageBox.Show("Tag Successfully Reprinted")
                        End If
                    End If
                Next
                If Reprint = False Then
                    MessageBox.Show("Handling Unit # Could Not Be Found In Global Success Folder")
                End If

            Else
                MessageBox.Show("Invalid Handling Unit #")
            End If
        Else
            MessageBox.Show("Global Success Reads Folder File Path Does Not Exist")
        End If
    End Sub

    Private Sub oskbHN_Load(sender As Object, e As EventArgs) Handles oskbHN.Load
        ' Places the keyboard just below the form, aligned with its left edge.
        oskbHN.PositionKeyboard(Left, Top + Height)
    End Sub

    Private Sub oskbHN_Click(sender As Object, e As EventArgs) Handles oskbHN.Click
        oskbHN.ShowKeyboard()
    End Sub

    Private Sub frmReprint_OnClose(sender As Object, e As FormClosingEventArgs)
        ' Only a close with the UserClosing reason turns reading back on from here.
        If e.CloseReason = CloseReason.UserClosing Then
            mfrmMain.enableReadTimer()
        End If
    End Sub

End Class
