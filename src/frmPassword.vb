''' <summary>
''' Changes a transponder's password after the user confirms. It uses the Titan routine when
''' fc.TagType is 7 and the Hitag2 routine when it is 5, and does nothing for any other type. Each
''' routine sends the old and new passwords from the two text boxes through fc.MyBTLF and judges the
''' reply text.
''' </summary>
Public Class frmPassword

    Private Sub CloseItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseItem.Click
        Dim res As Integer

        res = MsgBox("Close Form ?", MsgBoxStyle.YesNo, Me.Text)
        If res = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub ChangePasswordHitag2()
        Dim res As String
        res = fc.MyBTLF.ChangeHitag2Password(txtPassword1.Text, txtPassword2.Text)
        ' The reply is tested for a plus sign first, so a reply holding both a plus sign and "- 4"
        ' counts as success. On success the new password is stored and copied into the first box,
        ' ready for the next change.
        If res Like "*+*" Then
            MsgBox("OK")
            fc.MyBTLF.Hitag2Password = txtPassword2.Text
            txtPassword1.Text = txtPassword2.Text
        ElseIf res Like "*- 4*" Then
            MsgBox("No Transponder selected")
        Else
            MsgBox("[" + res + "]Error")
        End If
    End Sub

    Private Sub ChangePasswordTitan()
        Dim res As String
        res = fc.MyBTLF.ChangeTitanPassword(txtPassword1.Text, txtPassword2.Text)
        If res Like "*+*" Then
            MsgBox("OK")
            fc.MyBTLF.TitanPassword = txtPassword2.Text
            txtPassword1.Text = txtPassword2.Text
        ElseIf res Like "*- 4*" Then
            MsgBox("No Transponder selected")
        Else
            MsgBox("[" + res + "]Error")
        End If

    End Sub

    Private Sub btChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btChange.Click
        Dim res As Integer

        res = MsgBox("Do you want to change the password ?", MsgBoxStyle.YesNo, Me.Text)
        If (res = MsgBoxResult.Yes) Then
            If (fc.TagType = 7) Then ChangePasswordTitan()
            If (fc.TagType = 5) Then ChangePasswordHitag2()
        End If


    End Sub


End Class
