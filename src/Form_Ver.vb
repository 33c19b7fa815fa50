''' <summary>
''' Dialog for entering a registration key and switching between the registered and unregistered
''' layouts. Clicking the register button passes the typed text to knk.regist_proc and then reads
''' knk.registkey. On success it thanks the user; on failure it clears the box and disables the
''' button. Either way regist_change_proc shows or hides the labels, text box and register button
''' and moves the close button. The register button is enabled only while the text box is non-empty.
''' </summary>
Public Class Form_Ver

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_regist.Click
        Dim wkey As String = Text_regist.Text
        knk.regist_proc(wkey)
        If knk.registkey Then
            MsgBox("ご登録ありがとうございます。末長くご利用ください。")
        Else
            Text_regist.Text = ""
            Button_regist.Enabled = False
        End If
        regist_change_proc(knk.registkey)
    End Sub
    Public Sub regist_change_proc(ByVal iregistkey As Boolean)
        If iregistkey Then
            Label_msg_r.Visible = True
            Label_msg.Visible = False
            Label2.Visible = False
            Text_regist.Visible = False
            Button_regist.Visible = False
            Button1.Location = New Point(93, 211)
        Else
            Label_msg.Visible = True
            Label_msg_r.Visible = False
            Label2.Visible = True
            Text_regist.Visible = True
            Button1.Location = New Point(33, 211)
        End If
    End Sub

    Private Sub Text_regist_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text_regist.TextChanged
        If Text_regist.Text = "" Then
            Button_regist.Enabled = False
        Else
            Button_regist.Enabled = True
        End If
    End Sub
End Class
