Public Class frmMifareKey

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim res As Integer

        res = MsgBox("Close Form ?", MsgBoxStyle.YesNo, Me.Text)
        If res = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub txtKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKey.TextChanged
        lbCount.Text = txtKey.Text.Length.ToString()
    End Sub

    Private Sub btChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChange.Click

        ' MaxLength already stops input beyond 12 characters, so this check rejects keys that are
        ' too short or hold a character that is not a hex digit.
        If (txtKey.Text.Length <> 12) Or Not System.Text.RegularExpressions.Regex.IsMatch(txtKey.Text, "^[0-9A-Fa-f]*$") Then
            MsgBox("Error. Text need 12 digits Hex")
        Else
            ' The key is stored only after the check passes, and the form then closes.
            fc.RFID.MifareKey = txtKey.Text
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shows the length of the default key at startup, for example 12 for "000000000000".
    ''' </summary>
    Private Sub frmMifareKey_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbCount.Text = txtKey.Text.Length.ToString()
    End Sub


End Class
