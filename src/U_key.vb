Public Class U_key
	Dim ghyojicyu As Boolean = False
	Dim gproccell As Point
	''' <summary>
	''' Not read or written anywhere in this class.
	''' </summary>
	Dim gctrlsu As Integer
	Dim gjisuu(2) As Integer
	Dim gmax_suu As Integer

	'***************************************************
	'機能：　設定は、数字の升目数と位置で設定
	'入力：　jisuu(0)x方向マス数
	'　　　　jisuu(1)y方向マス数
	'***************************************************
	Public WriteOnly Property jisuu() As Integer()
		Set(ByVal Value As Integer())
			' Keeps the caller's array reference. Element 0 is the column count and element 1 is
			' the row count.
			gjisuu = Value

			'マス目設定
			gmax_suu = Value(0) * Value(1)
			set_btnpos_proc(Value)

		End Set
	End Property

	Public Property proccell() As Point
		Get
			Return gproccell
		End Get
		Set(ByVal Value As Point)
			gproccell = Value

		End Set
	End Property

	Public Property hyouji() As Boolean
		Get
			Return ghyojicyu
		End Get
		Set(ByVal Value As Boolean)
			ghyojicyu = Value

		End Set
	End Property

	'*****************************************
	'機能：　ボタンの位置設定

	'出力：　なし

	'*****************************************
	Private Sub set_btnpos_proc(ByVal ijisuu() As Integer)
		' Lays the keys out row by row, 26 px apart across and 21 px apart down, then sizes the
		' control to fit the grid exactly.
		Dim i As Integer, j As Integer
		Dim ip As Integer, jp As Integer, btnsu As Integer
		Dim maxsu As Integer
		Dim btnpos(81) As Point
		Dim btnvis(81) As Boolean

		' Example: {3,3} gives 9 keys at (0,0), (26,0), (52,0), (0,21) and so on, and a 78 x 63
		' control.
		maxsu = ijisuu(0) * ijisuu(1)
		'ボタンの大きさ
		ip = 26
		jp = 21
		btnsu = 0
		' Index btnsu counts row-major, so key k lands at column k Mod x and row k \ x.
		For j = 0 To ijisuu(1) - 1
			For i = 0 To ijisuu(0) - 1
				btnpos(btnsu).X = i * ip
				btnpos(btnsu).Y = j * jp
				btnvis(btnsu) = True
				btnsu = btnsu + 1
			Next
		Next

		' Entries past the last filled index already default to False and (0,0), so unused keys
		' end up hidden either way.
		If maxsu < 25 Then
			For i = btnsu To 25
				btnvis(btnsu) = False
				btnpos(btnsu).X = 0
				btnpos(btnsu).Y = 0
			Next

		End If

		' Only the first 25 child controls are positioned, in Controls collection order. The grid
		' must therefore not exceed 25 cells, and the first 25 controls must be the number keys.
		For i = 0 To 24
			Me.Controls(i).Visible = btnvis(i)
			Me.Controls(i).Location = btnpos(i)
		Next

		Me.Width = ijisuu(0) * ip
		Me.Height = ijisuu(1) * jp

	End Sub

	'****************************************************************
	'機能：　入力されたOK.QUEENボタンの値を該当する桝目に設定
	'入力；　isuuji；入力用のキーの数字
	'****************************************************************
	Private Sub suujiset(ByVal isuuji As Integer)
		Dim oldsuuji As Integer

		' The cell's current value is read before the guards, so the toggle below compares against
		' the value as it was when the key was pressed.
		oldsuuji = dsu.suuji(gproccell.X, gproccell.Y)

		' Clicks made while the pad is not marked as shown are ignored.
		If Not ghyojicyu Then
			Exit Sub
		End If
		' A number larger than the grid allows is ignored and leaves the pad open.
		If gmax_suu < isuuji Then
			Exit Sub
		End If

		Me.Hide()
		' Pressing the number already in the cell clears it to 0; any other number replaces it.
		' For example, a 5 pressed on a cell holding 5 empties it.
		If oldsuuji = isuuji Then
			dsu.suuji(gproccell.X, gproccell.Y) = 0
		Else
			dsu.suuji(gproccell.X, gproccell.Y) = isuuji
		End If

		MeHide()

	End Sub

	''' <summary>
	''' Shared close path for both entering a value and dismissing the pad. It clears the shown
	''' flag, sets the Form1 flag, hides the pad and redraws the target cell area through dgr.
	''' </summary>
	Sub MeHide()

		ghyojicyu = False
		Form1.mousemove_1kaiyasumi_flg = True
		Me.Hide()

		dgr.drawsuujikeyarea(gproccell)

	End Sub

	Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click
		' Buttons 1 and 2 take their number from their caption text rather than a constant, so
		' their captions must be numeric.
		suujiset(Int(sender.Text))

	End Sub
	Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
		suujiset(3)
	End Sub
	Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
		suujiset(4)
	End Sub
	Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
		suujiset(5)
	End Sub
	Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
		suujiset(6)
	End Sub
	Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
		suujiset(7)
	End Sub
	Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
		suujiset(8)
	End Sub
	Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
		suujiset(9)
	End Sub
	Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
		suujiset(10)
	End Sub
	Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
		suujiset(11)
	End Sub
	Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
		suujiset(12)
	End Sub
	Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
		suujiset(13)
	End Sub
	Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
		suujiset(14)
	End Sub
	Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
		suujiset(15)
	End Sub
	Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
		suujiset(16)
	End Sub
	Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
		suujiset(17)
	End Sub
	Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
		suujiset(18)
	End Sub
	Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
		suujiset(19)
	End Sub
	Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
		suujiset(20)
	End Sub
	Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
		suujiset(21)
	End Sub
	Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
		suujiset(22)
	End Sub
	Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
		suujiset(23)
	End Sub
	Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
		suujiset(24)
	End Sub
	''' <summary>
	''' Button25 and Button26 both enter 25.
	''' </summary>
	Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click, Button26.Click
		suujiset(25)
	End Sub
	Private Sub U_key_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

	End Sub

	''' <summary>
	''' Releasing the mouse on the pad's own surface, outside any key, closes it without changing
	''' the cell.
	''' </summary>
	Private Sub U_key_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
		MeHide()

	End Sub

End Class
