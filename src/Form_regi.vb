''' <summary>
''' Asks for a license key and hands it to knk.regist_proc, then reads knk.registkey to decide
''' whether to close the form or ask again. The program ends after repeated failures or when Cancel
''' is confirmed.
''' </summary>
Public Class Form_regi
    ''' <summary>
    ''' Counts failed attempts for as long as this form instance exists.
    ''' </summary>
    Dim gretry_cnt As Integer = 0

    Private Sub Button_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_cancel.Click
        Dim res = MsgBox("ナンプレエイドを終了しますか？", MsgBoxStyle.YesNo)
        If res = vbYes Then
            End
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' OK stays disabled while the box is empty, so an empty key is never submitted.
        If TextBox1.Text <> "" Then
            Button_OK.Enabled = True
        Else
            Button_OK.Enabled = False
        End If

    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Dim msgresult

        '登録処理(knk_classで行う)
        knk.regist_proc(TextBox1.Text)

        '結果を判定し、登録成功ならフォームを閉じる。
        '失敗ならば5回まで再入力を促す。
        If knk.registkey = True Then
            Me.Close()
        Else
            gretry_cnt = gretry_cnt + 1
            ' The count is checked after it is incremented, so failures 1 to 5 ask for the key
            ' again and the sixth ends the program through End.
            If gretry_cnt > 5 Then
                msgresult = MsgBox("ライセンスキーが一致しません。プログラムを終了します。")
                End
            End If
            MsgBox("ライセンスキーが一致しません。もう一度、入力して下さい。")
            ' Clears the box, which also disables OK through TextChanged, and puts the focus back
            ' for the next attempt.
            TextBox1.Text = ""
            TextBox1.Focus()
        End If
    End Sub
End Class
