''' <summary>
''' Collects a password in a dialog and reports how it closed through MyResult. It is -1 until a
''' button acts, 1 for OK or Enter in the password box, and 0 for Cancel.
''' </summary>
Public Class frmPass
    Public MyResult As Integer = -1

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        MyResult = 1
        Me.Close()
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        MyResult = 0
        Me.Close()
    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.vbCr Then
            btOK_Click(Nothing, Nothing)
        End If
    End Sub
End Class
