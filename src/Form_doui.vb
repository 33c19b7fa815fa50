Public Class Form_doui

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        ' False stores this machine's adapter key and rewrites the data file, so the dialog is not
        ' shown again.
        knk.p_1st_proc_flg = False
        Me.Close()
    End Sub

    Private Sub Button_cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_cancel.Click
        Dim res = MsgBox("ナンプレエイドを終了しますか？", MsgBoxStyle.YesNo)
        If res = vbYes Then
            End
        End If
    End Sub
End Class
