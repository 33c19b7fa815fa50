''' <summary>
''' Lays out and paints one or more square number grids on a form's Graphics surface, keeping
''' per-grid pixel positions for three views: 0 shows all grids together, 1 shows one grid shifted
''' by a drag offset, and 2 keeps the unshifted one-grid layout as the base for that shift.
''' cellsize_set_proc derives cell sizes from the form size and the grid origins in dsu.menpos.
''' drawsize_set_proc and mennaipos_set_proc then fill ss, se, cellpos, suujipos and keyctrlpos,
''' which every drawing and hit-test method reads. Mouse input goes through checkcellpos to set the
''' current grid and cell, and DrawCursor repaints the highlighted row and column. The Tsuika
''' methods add a provisional grid beside an existing one, follow the mouse with it, and then commit
''' or drop it. After any size or layout change the position tables must be rebuilt before Draw is
''' called.
''' </summary>
Public Class DrawSikaku

    Dim gr As Graphics                  'マスター作成時のインスタンスを渡す
    ''' <summary>
    ''' Cell size in pixels, index 0 for the all-grids view and 1 for the one-grid view;
    ''' cellsize_set_proc always stores square sizes.
    ''' </summary>
    Dim cellsize(1) As Size

    ''' <summary>
    ''' Computed as cell size times dsu.maxsuu for views 0 and 1.
    ''' </summary>
    Dim drawsize(1) As Size                             '盤の大きさ
    ''' <summary>
    ''' Half of drawsize, used as the offset from a grid's top-left corner to its centre in every
    ''' nearest-grid test.
    ''' </summary>
    Dim centersize(1) As Point                          '盤の中心までの距離

    ''' <summary>
    ''' Layout origin; menpos cell coordinates are scaled and added to it, and in the one-grid view
    ''' the anchor grid is placed here.
    ''' </summary>
    Dim s0 As Point                               '盤部分の配置
    Dim seall As Point                            '描画サイズの終了座標
    ''' <summary>
    ''' ss and se hold each grid's top-left and bottom-right pixel corners, indexed by view (0 to 2)
    ''' and grid number.
    ''' </summary>
    Dim ss(,) As Point
    Dim se(,) As Point
    Dim sc(,) As Point

    ''' <summary>
    ''' Indexed by view, grid, column and row. suujipos is the number's anchor (cell corner plus
    ''' suujipos_offsetY), cellpos is the cell's top-left corner, and keyctrlpos is where the key
    ''' control goes for that cell.
    ''' </summary>
    Dim suujipos(,,,) As Point
    Dim cellpos(,,,) As Point
    Dim keyctrlpos(,,,) As Point

    Dim drawFormat As StringFormat
    ''' <summary>
    ''' True when the all-grids cell size falls below c_cellsize_min; that view then paints no
    ''' numbers and no thin lines.
    ''' </summary>
    Dim gcellminflg As Boolean

    Const c_cellsize_min As Integer = 14            '8以下だと描画エラーになった
    Const c_zenhyoji_min As Integer = 1

    Dim wpen(3) As Pen

    Const c_font_arial As String = "Arial"
    Dim fontsize() As Integer

    Dim drawBrush(4) As SolidBrush      '数字の文字表示色
    Const c_drawBrush_def As Integer = 0
    Const c_drawBrush_kakutei As Integer = 1
    Const c_drawBurush_karikakutei As Integer = 2
    Const c_drawBurush_juufuku As Integer = 3
    Const c_drawBurush_gray As Integer = 4

    ''' <summary>
    ''' Horizontal text offsets per view: [view, 0] is for one-digit numbers and [view, 1] for
    ''' longer ones. The vertical offset and the key-control offset are also per view, and all of
    ''' them scale with the cell size.
    ''' </summary>
    Dim suujipos_offsetX(,) As Integer
    Dim suujipos_offsetY() As Integer
    Dim keyctrlpos_offset() As Point
    Const c_keyheight As Integer = 21

    Dim backBrush(2) As SolidBrush         '背景色ブラシ　(0:背景色　1:カーソル行列)

    Dim gcurcellidx As Point                        'カーソルの居るマスのindex
    Dim gareanai_flg As Boolean          'カーソルの居るマスindex 範囲内/範囲外
    ''' <summary>
    ''' Value of gareanai_flg before the latest hit test, compared in DrawCursor to detect entering
    ''' or leaving the grids.
    ''' </summary>
    Dim gmaeareanai_flg As Boolean
    ''' <summary>
    ''' Grid that was current before the last change of grid; DrawMaeLine and DrawCurrentLine erase
    ''' the old highlight there.
    ''' </summary>
    Dim gmaecurmen As Integer

    Dim gmaecellidx As Point          'カーソルの居るマスの前index
    ''' <summary>
    ''' gtsuikamencellpos is the cell offset from the parent grid found by menpos_calc, and gtmenpos
    ''' is the provisional grid's pixel corner. goyamenidx is that parent grid, and gmentsuikacyuflg
    ''' stays True while a grid is being added and not yet committed.
    ''' </summary>
    Dim gtsuikamencellpos As Point
    Dim gtmenpos As Point
    Dim goyamenidx As Integer
    Dim gmentsuikacyuflg As Boolean

    ''' <summary>
    ''' Per view, records whether the last cellsize_set_proc changed the cell size; SizeChange reads
    ''' it to skip layout and repaint work.
    ''' </summary>
    Dim gcellsizechanged() As Boolean
    Dim hanigaidrawflg As Integer

    ''' <summary>
    ''' Assigning redraws one cell from the number held by dsu, blanking the cell first; the getter
    ''' returns 0.
    ''' </summary>
    Default Public Property suuji(ByVal imen As Integer, ByVal iX As Integer, ByVal iY As Integer) As Integer
        Get
        End Get
        Set(ByVal value As Integer)
            suujiclear(imen, iX, iY)
            drawsuuji(imen, iX, iY)
        End Set
    End Property

    Public Property curcell_yuukou() As Boolean
        Get
            Return gareanai_flg
        End Get
        Set(ByVal value As Boolean)
            gareanai_flg = value
        End Set
    End Property

    Public Property currentcell() As Point
        Get
            Return gcurcellidx
        End Get
        Set(ByVal value As Point)
            gcurcellidx = value
        End Set
    End Property

    ''' <summary>
    ''' Gives where the key control for a cell of the current grid goes in the current view;
    ''' assigning has no effect.
    ''' </summary>
    Public Property keylocation(ByVal iX As Integer, ByVal iY As Integer) As Point
        Get
            Return keyctrlpos(G_zenmen_hyoji, gcurmen, iX, iY)
        End Get
        Set(ByVal value As Point)
        End Set
    End Property

    Public Property CellSizeMminFlg() As Boolean
        Get
            Return gcellminflg
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Takes the Graphics to draw on and the starting view mode. It sizes the tables for grids 0 to
    ''' Cmen_maxsuu with up to 25 cells per side, creates pens and brushes, and lays everything out
    ''' through DrawInit. The form's controls must already be placed, because s0 is computed from
    ''' them.
    ''' </summary>
    Public Sub New(ByVal igr As Graphics, ByVal ihyoji As Integer)
        gr = igr
        G_zenmen_hyoji = ihyoji

        '表示(0:全面 1:1面 2:1面の基準) × 面(0～51) × マス(0～24)
        ReDim ss(2, Cmen_maxsuu)
        ReDim se(2, Cmen_maxsuu)
        ReDim sc(2, Cmen_maxsuu)
        ReDim suujipos(2, Cmen_maxsuu, 24, 24)
        ReDim cellpos(2, Cmen_maxsuu, 24, 24)
        ReDim keyctrlpos(2, Cmen_maxsuu, 24, 24)
        ReDim fontsize(2)
        ReDim suujipos_offsetX(2, 1)
        ReDim suujipos_offsetY(2)
        ReDim keyctrlpos_offset(2)
        ReDim gcellsizechanged(2)

        '罫線 (0:細 1:太 2,3:追加中の面)
        wpen(0) = New Pen(Color.Black, 1)
        wpen(1) = New Pen(Color.Black, 3)
        wpen(2) = New Pen(Color.Orange, 1)
        wpen(3) = New Pen(Color.Orange, 3)

        ' Brush slots follow the c_drawBrush constants: black normal, blue fixed, dark green
        ' provisional, red duplicate, gray.
        drawBrush(c_drawBrush_def) = New SolidBrush(Color.Black)
        drawBrush(c_drawBrush_kakutei) = New SolidBrush(Color.Blue)
        drawBrush(c_drawBurush_karikakutei) = New SolidBrush(Color.DarkGreen)
        drawBrush(c_drawBurush_juufuku) = New SolidBrush(Color.Red)
        drawBrush(c_drawBurush_gray) = New SolidBrush(Color.Gray)

        ' Erasing is done by filling with the form's own colour, so erased areas match the rest of
        ' the window.
        backBrush(0) = New SolidBrush(Form1.BackColor)
        backBrush(1) = New SolidBrush(Color.LightYellow)

        drawFormat = New StringFormat()

        'ボタン・ラベルの右、メニューの下に、最上段のキー(最大5行)が入る間を空けて盤を置く
        s0 = New Point(Form1.Button_next.Right + 8, Form1.MenuStrip1.Bottom + c_keyheight * 5)

        ' Makes the first DrawCurrentLine paint a highlight without erasing a previous one, since
        ' none exists yet.
        cellline_maepos_1st = True
        DrawInit()
    End Sub

    ''' <summary>
    ''' Puts grid 0 at offset zero in views 0 and 1 and rebuilds cell sizes and positions. It also
    ''' drops any unfinished grid addition and blanks the form, but does not paint the grids.
    ''' </summary>
    Public Sub DrawInit()
        ss(0, 0).X = 0
        ss(1, 0).X = 0
        ss(0, 0).Y = 0
        ss(1, 0).Y = 0
        cellsize_set_proc()
        drawsize_set_proc()
        goyamenidx = 0

        gmentsuikacyuflg = False
        ClearDrawArea()
    End Sub

    ''' <summary>
    ''' Fits the cell size to the form. The layout span in cells is the largest menpos X or Y plus
    ''' jisuu(0)*jisuu(1), and the usable pixel span is divided by it. Example: a 1000 by 700 form,
    ''' s0 (100, 130) and one grid with jisuu 3 by 3 give Int(800 / 9) = 88 across and Int((700 -
    ''' 221) / 9) = 53 down, so cells are 53 square. The one-grid view uses the same sums without
    ''' the menpos part.
    ''' </summary>
    Public Sub cellsize_set_proc()

        Dim i As Integer

        Dim width3 As Integer
        Dim cellsum As Integer
        Dim sianxsum, sianysum As Integer
        Dim sianx(2), siany(2) As Integer
        Dim cellminflg As Boolean

        width3 = Form1.Size.Width

        cellminflg = False

        ' Finds the furthest grid origin in cells; the grid width is added below so the last grid
        ' fits completely.
        For i = 0 To gmensuu
            If dsu.menpos(i).X > sianxsum Then sianxsum = dsu.menpos(i).X
            If dsu.menpos(i).Y > sianysum Then sianysum = dsu.menpos(i).Y
        Next

        cellsum = dsu.jisuu(0) * dsu.jisuu(1)
        sianxsum = sianxsum + cellsum
        sianysum = sianysum + cellsum
        sianx(0) = Int((width3 - s0.X * 2) / sianxsum)
        siany(0) = Int((Form1.Size.Height - (s0.Y * 1.7)) / sianysum)

        ' A floor of 1 keeps sizes positive on a tiny form; the small-cell flag is still raised
        ' below.
        If sianx(0) < 1 Then sianx(0) = 1
        If siany(0) < 1 Then siany(0) = 1

        If sianx(0) < c_cellsize_min Then cellminflg = True
        If siany(0) < c_cellsize_min Then cellminflg = True
        gcellminflg = cellminflg
        ' The smaller of the two fits is taken so cells stay square.
        If sianx(0) > siany(0) Then
            sianx(0) = siany(0)
        End If


        ' Offsets are recalculated only when the size changes, and gcellsizechanged records that
        ' for SizeChange. With 53-pixel cells the X offsets are 12 for one digit (factor 0.228
        ' above 25 px) and Int(53/40)+2 = 3 for two digits. The Y offset is 10 and the key offset
        ' is (21, -63) when jisuu(1) = 3.
        If cellsize(0).Width = sianx(0) Then
            gcellsizechanged(0) = False

        Else
            gcellsizechanged(0) = True

            cellsize(0).Width = sianx(0)
            cellsize(0).Height = sianx(0)

            If sianx(0) <= 25 Then
                suujipos_offsetX(0, 0) = Int(sianx(0) * 0.3)
            Else
                suujipos_offsetX(0, 0) = Int(sianx(0) * 0.228)
            End If

            suujipos_offsetX(0, 1) = Int(sianx(0) / 40) + 2
            suujipos_offsetY(0) = Int(sianx(0) * 0.2)

            keyctrlpos_offset(0).X = Int(sianx(0) * 0.4)
            ' A negative Y places the key control above the cell by c_keyheight times jisuu(1)
            ' pixels.
            keyctrlpos_offset(0).Y = Int(c_keyheight * dsu.jisuu(1) * -1)

        End If
        ' One-grid view: only a single grid must fit. Here the size is raised to c_cellsize_min
        ' rather than flagged, so the grid may then extend past the form.
        sianx(1) = Int((width3 - s0.X * 2) / cellsum)

        siany(1) = Int((Form1.Size.Height - (s0.Y * 1.7)) / cellsum)
        If sianx(1) < c_cellsize_min Then
            sianx(1) = c_cellsize_min
        End If
        If siany(1) < c_cellsize_min Then
            siany(1) = c_cellsize_min
        End If
        If sianx(1) > siany(1) Then
            sianx(1) = siany(1)
        End If
        ' Same offset rules as the all-grids view, kept in slot 1.
        If cellsize(1).Width = sianx(1) Then
            gcellsizechanged(1) = False
        Else
            gcellsizechanged(1) = True
            cellsize(1).Width = sianx(1)
            cellsize(1).Height = sianx(1)
            If sianx(1) <= 25 Then
                suujipos_offsetX(1, 0) = Int(sianx(1) * 0.3)
            Else
                suujipos_offsetX(1, 0) = Int(sianx(1) * 0.228)
            End If
            suujipos_offsetX(1, 1) = Int(sianx(1) / 40) + 2
            suujipos_offsetY(1) = Int(sianx(1) * 0.2)
            keyctrlpos_offset(1).X = Int(sianx(1) * 0.4)
            keyctrlpos_offset(1).Y = Int(c_keyheight * dsu.jisuu(1) * -1)

        End If


    End Sub


    ''' <summary>
    ''' Derives board size, centre offset and font size for views 0 and 1 from the current cell
    ''' sizes, so it must follow cellsize_set_proc. It then places every grid at s0 plus its menpos
    ''' times the cell size. View 2 is filled only as a copy inside mennaipos_set_proc. The font
    ''' size is half the cell less one: 53-pixel cells give Int(51/2) = 25, and it never goes under
    ''' 5.
    ''' </summary>
    Public Sub drawsize_set_proc()

        Dim p1 As Point
        Dim i As Integer

        Dim maxsuu As Integer
        maxsuu = dsu.maxsuu

        For i = 0 To 1
            drawsize(i).Width = cellsize(i).Width * maxsuu
            drawsize(i).Height = cellsize(i).Height * maxsuu

            centersize(i).X = Int(drawsize(i).Width / 2)
            centersize(i).Y = Int(drawsize(i).Height / 2)

            fontsize(i) = Int((cellsize(i).Width - 2) / 2)
            If fontsize(i) < 5 Then fontsize(i) = 5
            Dim j As Integer
            For j = 0 To gmensuu
                ' menpos is in cells, so a grid at menpos (6, 0) with 53-pixel cells starts 318
                ' pixels right of s0.
                p1.X = s0.X + dsu.menpos(j).X * cellsize(i).Width
                p1.Y = s0.Y + dsu.menpos(j).Y * cellsize(i).Height
                mennaipos_set_proc(i, p1, j)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Fills the corners and per-cell positions of one grid in one view, starting from its pixel
    ''' corner. For view 1 the result is also copied into view 2, which menpos_keisan_proc later
    ''' uses as the unshifted base for a drag offset. Calling this for view 1 therefore resets that
    ''' base.
    ''' </summary>
    Private Sub mennaipos_set_proc(ByVal iprm As Integer, ByVal imenpos As Point, ByVal imen As Integer)

        Dim iX, iY As Integer
        ss(iprm, imen).X = imenpos.X
        ss(iprm, imen).Y = imenpos.Y
        se(iprm, imen).X = ss(iprm, imen).X + drawsize(iprm).Width
        se(iprm, imen).Y = ss(iprm, imen).Y + drawsize(iprm).Height

        For iX = 0 To dsu.maxsuu - 1
            For iY = 0 To dsu.maxsuu - 1
                cellpos(iprm, imen, iX, iY).X = ss(iprm, imen).X + cellsize(iprm).Width * iX
                cellpos(iprm, imen, iX, iY).Y = ss(iprm, imen).Y + cellsize(iprm).Height * iY
                suujipos(iprm, imen, iX, iY).X = ss(iprm, imen).X + cellsize(iprm).Width * iX
                suujipos(iprm, imen, iX, iY).Y = ss(iprm, imen).Y + cellsize(iprm).Height * iY + suujipos_offsetY(iprm)
                keyctrlpos(iprm, imen, iX, iY).X = ss(iprm, imen).X + cellsize(iprm).Width * iX + keyctrlpos_offset(iprm).X
                keyctrlpos(iprm, imen, iX, iY).Y = ss(iprm, imen).Y + cellsize(iprm).Height * iY + keyctrlpos_offset(iprm).Y

            Next


        Next

        Dim i1 As Integer
        If iprm = 1 Then
            i1 = iprm + 1
            ss(i1, imen) = ss(iprm, imen)
            se(i1, imen) = se(iprm, imen)
            For iX = 0 To dsu.maxsuu - 1
                For iY = 0 To dsu.maxsuu - 1
                    cellpos(i1, imen, iX, iY) = cellpos(iprm, imen, iX, iY)
                    suujipos(i1, imen, iX, iY) = suujipos(iprm, imen, iX, iY)
                    keyctrlpos(i1, imen, iX, iY) = keyctrlpos(iprm, imen, iX, iY)
                Next
            Next


        End If


    End Sub


    ''' <summary>
    ''' Hit-tests a pixel point. Grids can overlap, so among the grids whose box contains the point,
    ''' the one with the nearest centre wins, and on a tie the earliest grid is kept. The pixel
    ''' offset inside that grid is divided by the cell size, so an offset of 120 with 53-pixel cells
    ''' gives cell 2. On a miss gcurmen stays as it was and the cell index becomes (0, 0). Returns
    ''' and stores whether a grid was hit.
    ''' </summary>
    Public Function checkcellpos(ByVal iprm As Integer, ByVal ipos As Point) As Boolean

        Dim pi As Point
        Dim newcell_hanni As Boolean
        Dim cellidxX As Integer = 0
        Dim cellidxY As Integer = 0
        newcell_hanni = False
        Dim rc As Double
        Dim wX, wY As Integer
        Dim puritu As Integer
        Dim mymen As Integer
        puritu = 0
        Dim im As Integer
        Dim maxmen As Double

        ' Keeps the previous inside or outside state so that DrawCursor can tell whether the highlight
        ' needs redrawing.
        gmaeareanai_flg = gareanai_flg
        For im = 0 To gmensuu

            wX = ipos.X - ss(iprm, im).X
            wY = ipos.Y - ss(iprm, im).Y

            ' Right and bottom edges are excluded so the index stays below dsu.maxsuu.
            If wX >= 0 And wX < drawsize(iprm).Width And _
                wY >= 0 And wY < drawsize(iprm).Height Then

                pi = vec_keisan(ipos, ss(iprm, im), centersize(iprm))

                rc = Math.Sqrt(pi.X ^ 2 + pi.Y ^ 2)
                ' puritu counts the grids hit so far; the first hit seeds the nearest distance.
                If puritu = 0 Then
                    maxmen = rc
                    mymen = im
                    cellidxX = wX
                    cellidxY = wY
                Else
                    If rc < maxmen Then
                        maxmen = rc
                        mymen = im
                        cellidxX = wX
                        cellidxY = wY

                    End If
                End If
                puritu = puritu + 1

            End If

        Next

        If puritu > 0 Then


            If cellidxX > 0 Then
                cellidxX = Int(cellidxX / cellsize(iprm).Width)
            End If
            If cellidxY > 0 Then
                cellidxY = Int(cellidxY / cellsize(iprm).Height)

            End If
            ' gmaecurmen changes only on a real change of grid, so repeated hits on one grid keep
            ' the grid whose highlight must be erased.
            If gcurmen <> mymen Then

                gmaecurmen = gcurmen
            End If
            gcurmen = mymen
            newcell_hanni = True

        End If
        gareanai_flg = newcell_hanni
        gcurcellidx.X = cellidxX
        gcurcellidx.Y = cellidxY
        Return newcell_hanni

    End Function


    Public Sub Draw()                               'すべての面を再描画する


        ClearDrawArea()


        ' With tiny cells in the all-grids view, numbers are skipped and only lines are drawn;
        ' lines come last so no fill covers them.
        If G_zenmen_hyoji = c_zenmen_hyoji_zenmen And gcellminflg = True Then
        Else
            drawsuujiall()
        End If
        drawkeisenall(G_zenmen_hyoji)


    End Sub

    ''' <summary>
    ''' Fills the whole form area with the background brush, removing numbers, lines and highlights
    ''' alike.
    ''' </summary>
    Public Sub ClearDrawArea()
        rectdraw(backBrush(0), New Point(0, 0), New Size(Form1.Size.Width, Form1.Size.Height))

    End Sub

    ''' <summary>
    ''' Blanks every cell of every grid in the current view, leaving lines untouched.
    ''' </summary>
    Public Sub suujiclearall()
        Dim imen, iX, iY As Integer

        For imen = 0 To gmensuu
            For iX = 0 To dsu.maxsuu - 1
                For iY = 0 To dsu.maxsuu - 1
                    suujiclear(imen, iX, iY)
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Blanks every cell of a single grid in the same way as suujiclearall.
    ''' </summary>
    Public Sub suujiclear1(ByVal imen As Integer)
        Dim iX, iY As Integer
        For iX = 0 To dsu.maxsuu - 1
            For iY = 0 To dsu.maxsuu - 1
                suujiclear(imen, iX, iY)
            Next
        Next

    End Sub
    ''' <summary>
    ''' While a grid is being added, the last grid, which is the provisional one, is drawn with the
    ''' orange pens.
    ''' </summary>
    Public Sub drawkeisenall(ByVal iprm As Integer)

        Dim imen As Integer
        For imen = 0 To gmensuu
            If imen = gmensuu And gmentsuikacyuflg = True Then
                drawkeisen(iprm, imen, 1)
            Else
                drawkeisen(iprm, imen, 0)
            End If
        Next

    End Sub

    Private Sub drawkeisen(ByVal iprm As Integer, ByVal imenpos As Integer, ByVal ipensyu As Integer)

        Dim ipenarray(2) As Integer
        Dim iX, iY As Integer


        If ipensyu = 0 Then
            ipenarray(0) = 0
            ipenarray(1) = 1
        Else
            ipenarray(0) = 2
            ipenarray(1) = 3
        End If
        Dim py1 As Integer = ss(iprm, imenpos).Y
        For iY = 0 To dsu.maxsuu
            If iY Mod dsu.jisuu(1) = 0 Then
                ' Thick horizontal lines extend one pixel on each side so the corners meet the
                ' thick verticals.
                gr.DrawLine(wpen(ipenarray(1)), ss(iprm, imenpos).X - 1, py1, se(iprm, imenpos).X + 1, py1)
            Else
                ' Thin lines are left out when cells are tiny in the all-grids view.
                If iprm = 0 And gcellminflg = True Then
                Else
                    gr.DrawLine(wpen(ipenarray(0)), ss(iprm, imenpos).X, py1, se(iprm, imenpos).X, py1)
                End If
            End If
            py1 = py1 + cellsize(iprm).Height
        Next

        Dim px1 As Integer = ss(iprm, imenpos).X
        For iX = 0 To dsu.maxsuu
            If iX Mod dsu.jisuu(0) = 0 Then
                gr.DrawLine(wpen(ipenarray(1)), px1, ss(iprm, imenpos).Y, px1, se(iprm, imenpos).Y)
            Else
                If iprm = 0 And gcellminflg = True Then
                Else
                    gr.DrawLine(wpen(ipenarray(0)), px1, ss(iprm, imenpos).Y, px1, se(iprm, imenpos).Y)
                End If
            End If
            px1 = px1 + cellsize(iprm).Width
        Next

    End Sub

    ''' <summary>
    ''' Takes a new Graphics after a resize and disposes the old one here, so callers must not keep
    ''' using it. Positions are rebuilt and the drag offset reapplied only if a cell size changed. A
    ''' full repaint follows only if the view on screen changed size; otherwise the one-grid view
    ''' gets numbers and lines drawn again without clearing.
    ''' </summary>
    Public Sub SizeChange(ByVal igr As Graphics)

        gr.Dispose()
        gr = igr

        '再描画範囲は変更がある場合のみ実行すればよい
        cellsize_set_proc()


        If gcellsizechanged(0) = True Or gcellsizechanged(1) = True Then
            drawsize_set_proc()
            menpos_keisan_proc(gidomotomen, gruiseki_idoryo)
            If gcellsizechanged(G_zenmen_hyoji) Then Draw()

        Else
            If G_zenmen_hyoji = c_zenmen_hyoji_1men Then
                drawsuujiall()
                drawkeisenall(G_zenmen_hyoji)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Moves the row and column highlight after a hit test. The cell comes from the key control's
    ''' proccell when that control is shown or the form's pause flag is set, and otherwise from
    ''' gcurcellidx. With the pause flag, all numbers and lines are repainted and the highlight is
    ''' always updated. Otherwise nothing happens when the cursor stays outside, moves outside, or
    ''' stays on the same cell.
    ''' </summary>
    Public Sub DrawCursor(ByVal iprm As Integer)

        Dim newcellidx As Point

        If Form1.mousemove_1kaiyasumi_flg = True Then
            newcellidx = Form1.U_key1.proccell
            drawsuujikeyarea(newcellidx)
        Else

            If Form1.U_key1.hyouji = True Then
                newcellidx = Form1.U_key1.proccell
            Else
                newcellidx = gcurcellidx
            End If


            If gareanai_flg = gmaeareanai_flg Then
                If gareanai_flg = False Or gcurcellidx = gmaecellidx Then
                    Exit Sub
                End If
            Else
                If gareanai_flg = False Then Exit Sub
            End If
        End If

        ' Recorded so the next call can recognise a repeat of the same cell.
        gmaecellidx = newcellidx

        If Gopt_line_kyoucyouflg = True Then DrawCurrentLine(iprm, newcellidx)
        hanigaidrawflg = 0

    End Sub

    Dim cellline_maepos As Point
    Dim cellline_maepos_1st As Boolean


    ''' <summary>
    ''' Erases the previous highlight on the previous grid by refilling its row and column with the
    ''' background, then redraws that grid's lines. Before the first highlight it does nothing.
    ''' </summary>
    Public Sub DrawMaeLine(ByVal iprm As Integer)

        If cellline_maepos_1st = True Then
        Else
            drawcellline(iprm, gmaecurmen, cellline_maepos, 0)
            drawkeisen(iprm, gmaecurmen, 0)
        End If
    End Sub

    ''' <summary>
    ''' The old row and column on gmaecurmen are refilled with the background and their numbers
    ''' redrawn, and then the new row and column are filled light yellow. The current grid's lines
    ''' are drawn last because the fills cover them. Erasing before painting keeps the crossing of
    ''' old and new strips highlighted. While a grid is being added, only the lines are redrawn.
    ''' </summary>
    Public Sub DrawCurrentLine(ByVal iprm As Integer, ByVal icell As Point)

        If cellline_maepos_1st = True Then
            ' The first call has nothing to erase, so it only paints; cellline_maepos is not
            ' recorded on this call.
            cellline_maepos_1st = False
            If Gopt_line_kyoucyouflg = True Then drawcellline(iprm, gcurmen, icell, 1)
            drawkeisen(iprm, gcurmen, 0)
        Else

            If gmentsuikacyuflg = False Then
                drawgyoline(iprm, gmaecurmen, cellline_maepos, 0)
                drawretuline(iprm, gmaecurmen, cellline_maepos, 0)
                If Gopt_line_kyoucyouflg = True Then
                    drawcellline(iprm, gcurmen, icell, 1)
                End If
            End If

            drawkeisen(iprm, gcurmen, 0)
            cellline_maepos = icell

            gmaecurmen = gcurmen
        End If

    End Sub

    ''' <summary>
    ''' Repaints every number and every grid's lines in the current view.
    ''' </summary>
    Public Sub drawsuujikeyarea(ByVal ipos As Point)

        drawsuujiall()
        drawkeisenall(G_zenmen_hyoji)

    End Sub

    ''' <summary>
    ''' Fills the full row strip and full column strip through a cell, starting at column 0 or row 0
    ''' of the grid. It then redraws the numbers of that row, that column and the block given by
    ''' dsu.get_cell_seg_range, always on gcurmen.
    ''' </summary>
    Private Sub drawcellline(ByVal iprm As Integer, ByVal icurmen As Integer, ByVal icell As Point, ByVal iBrushidx As Integer)
        rectdraw(backBrush(iBrushidx), New Point(cellpos(iprm, icurmen, 0, icell.Y)), New Size(drawsize(iprm).Width, cellsize(iprm).Height))
        rectdraw(backBrush(iBrushidx), New Point(cellpos(iprm, icurmen, icell.X, 0)), New Size(cellsize(iprm).Width, drawsize(iprm).Height))
        drawcursuuji(icell)
    End Sub

    ''' <summary>
    ''' Row-only fill used for erasing; it redraws that row's numbers on the given grid.
    ''' </summary>
    Private Sub drawgyoline(ByVal iprm As Integer, ByVal icurmen As Integer, ByVal icell As Point, ByVal iBrushidx As Integer)

        rectdraw(backBrush(iBrushidx), New Point(cellpos(iprm, icurmen, 0, icell.Y)), New Size(drawsize(iprm).Width, cellsize(iprm).Height))
        drawcursuujiX(icurmen, icell)

    End Sub

    ''' <summary>
    ''' Column-only fill used for erasing; it redraws that column's numbers on the given grid.
    ''' </summary>
    Private Sub drawretuline(ByVal iprm As Integer, ByVal icurmen As Integer, ByVal icell As Point, ByVal iBrushidx As Integer)

        rectdraw(backBrush(iBrushidx), New Point(cellpos(iprm, icurmen, icell.X, 0)), New Size(cellsize(iprm).Width, drawsize(iprm).Height))
        drawcursuujiY(icurmen, icell)

    End Sub

    '数字の描画関連

    Public Sub drawsuujiall()
        ' Each drawsuuji call blanks its own cell first, so no separate clear pass is needed.
        Dim imen, iX, iY As Integer

        For imen = 0 To gmensuu
            For iX = 0 To dsu.maxsuu - 1
                For iY = 0 To dsu.maxsuu - 1
                    drawsuuji(imen, iX, iY)
                Next
            Next
        Next


    End Sub

    Private Sub drawcursuuji(ByVal ipos As Point)
        drawcursuujiX(gcurmen, ipos)
        drawcursuujiY(gcurmen, ipos)
        drawcursuujiArea(ipos)
    End Sub

    Private Sub drawcursuujiX(ByVal imen As Integer, ByVal ipos As Point)
        Dim iX As Integer

        For iX = 0 To dsu.maxsuu - 1
            drawsuuji(imen, iX, ipos.Y)
        Next

    End Sub

    Private Sub drawcursuujiY(ByVal imen As Integer, ByVal ipos As Point)
        Dim iY As Integer

        For iY = 0 To dsu.maxsuu - 1
            drawsuuji(imen, ipos.X, iY)
        Next

    End Sub

    ''' <summary>
    ''' Slots 0 and 1 are read as the first and last column and slots 2 and 3 as the first and last
    ''' row, and every cell in that range is redrawn.
    ''' </summary>
    Private Sub drawcursuujiArea(ByVal ipos As Point)

        Dim iarea() As Integer
        ReDim iarea(4)
        Dim idxX, idxY As Integer
        iarea = dsu.get_cell_seg_range(ipos.X, ipos.Y)
        For idxX = iarea(0) To iarea(1)
            For idxY = iarea(2) To iarea(3)
                drawsuuji(gcurmen, idxX, idxY)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Paints one number. Out-of-range indexes, a value of 0, and tiny cells in the all-grids view
    ''' paint nothing and leave the cell as it is. The colour follows dsu.status: during play or
    ''' when complete it follows the cell status (provisional green, fixed blue, otherwise black).
    ''' Problem mode gives blue, and every other status gives black. A new font is created per call
    ''' and disposed at the end.
    ''' </summary>
    Private Sub drawsuuji(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer)

        Dim myfont As Font
        Dim brushidx As Integer
        Dim juufukuchk As Boolean
        Dim cellstatus As Integer
        Dim Fontwidth As Integer
        Dim suuji As Integer

        If ix < 0 Or iy < 0 Or ix >= dsu.maxsuu Or iy >= dsu.maxsuu Then
            Exit Sub
        End If

        If dsu.suuji(imen, ix, iy) = 0 Then
            Exit Sub   '描画なし
        End If

        If G_zenmen_hyoji = c_zenmen_hyoji_zenmen And gcellminflg = True Then
            Exit Sub
        End If
        myfont = New Font(c_font_arial, fontsize(G_zenmen_hyoji), FontStyle.Bold)

        '現在の状況により色を決定
        Select Case dsu.status
            Case c_status_now, c_status_kansei
                cellstatus = dsu.cellstatus(imen, ix, iy)

                If cellstatus = c_cellstatus_kari Then
                    brushidx = c_drawBurush_karikakutei        '仮確定
                ElseIf cellstatus = c_cellstatus_kakutei Then
                    brushidx = c_drawBrush_kakutei        '確定
                Else
                    brushidx = c_drawBrush_def        'ノーマル
                End If
            Case c_status_mondai
                brushidx = c_drawBrush_kakutei
            Case 2, 4, 5, 6, 7, 8
                brushidx = c_drawBrush_def
        End Select


        ' Only coloured numbers are checked for duplicates; a duplicate turns red, while black
        ' numbers stay black.
        If brushidx <> c_drawBrush_def Then
            juufukuchk = dsu.juufuku(imen, ix, iy)
            If juufukuchk = True Then brushidx = c_drawBurush_juufuku
        End If

        '数を描く
        suuji = dsu.suuji(imen, ix, iy)
        ' The offset depends on digit count: with 53-pixel cells a single digit starts 12 pixels
        ' in and longer numbers 3 pixels in.
        If suuji.ToString.Length = 1 Then
            Fontwidth = suujipos_offsetX(G_zenmen_hyoji, 0)
        Else
            Fontwidth = suujipos_offsetX(G_zenmen_hyoji, 1)
        End If


        ' Blanking first stops the previous glyph or colour from showing through.
        suujiclear(imen, ix, iy)

        gr.DrawString(dsu.suuji(imen, ix, iy), myfont, drawBrush(brushidx), _
             suujipos(G_zenmen_hyoji, imen, ix, iy).X + Fontwidth, suujipos(G_zenmen_hyoji, imen, ix, iy).Y, drawFormat)
        myfont.Dispose()

    End Sub

    ''' <summary>
    ''' Blanks a cell's number area. It uses the highlight brush when the cursor is on a grid, the
    ''' line highlight option is on, and the cell shares a row or column index with gcurcellidx;
    ''' otherwise it uses the background. The fill starts one pixel inside suujipos and is 3 pixels
    ''' narrower and suujipos_offsetY + 3 shorter than the cell. For 53-pixel cells with offset 10
    ''' it is 50 by 40, so grid lines stay visible.
    ''' </summary>
    Private Sub suujiclear(ByVal imen As Integer, ByVal iX As Integer, ByVal iY As Integer)
        Dim ipos As Point
        Dim iBrush As Brush
        Dim isize As Size = New Size(cellsize(G_zenmen_hyoji).Width, cellsize(G_zenmen_hyoji).Height)


        If iX < 0 Or iY < 0 Or iX >= dsu.maxsuu Or iY >= dsu.maxsuu Then
            Exit Sub
        End If

        ipos = New Point(suujipos(G_zenmen_hyoji, imen, iX, iY).X + 1, suujipos(G_zenmen_hyoji, imen, iX, iY).Y + 1)

        'area色塗りエリアの描画作成
        If gareanai_flg = True Then
            If Gopt_line_kyoucyouflg = True Then
                If gcurcellidx.X = iX And gcurcellidx.Y = iY Then
                    iBrush = backBrush(1)
                ElseIf gcurcellidx.X = iX Or gcurcellidx.Y = iY Then
                    iBrush = backBrush(1)
                Else
                    iBrush = backBrush(0)
                End If
            Else
                iBrush = backBrush(0)
            End If
        Else
            iBrush = backBrush(0)
        End If
        isize.Width = isize.Width - 3                   '実験結果
        isize.Height = isize.Height - (suujipos_offsetY(G_zenmen_hyoji) + 3)       '実験結果
        rectdraw(iBrush, ipos, isize)

    End Sub


    Private Sub rectdraw(ByVal iBrush As Brush, ByVal ipos As Point, ByVal isize As Size)


        Dim myrect As New Rectangle

        myrect.X = ipos.X
        myrect.Y = ipos.Y
        myrect.Size = isize

        gr.FillRectangle(iBrush, myrect)
    End Sub

    ''' <summary>
    ''' While a grid is being added, moves the provisional grid (index gmensuu) to the side of the
    ''' fixed parent grid that faces the mouse. It repaints only when that position actually
    ''' changes.
    ''' </summary>
    Public Sub TsuikaMenMove(ByVal imousepos As Point)

        Dim pi As Point
        Dim idirec As D3

        pi = vec_keisan(imousepos, ss(G_zenmen_hyoji, goyamenidx), centersize(G_zenmen_hyoji))
        idirec = direc_keisan(G_zenmen_hyoji, pi)
        Dim newmenpos As Point
        newmenpos = menpos_calc(G_zenmen_hyoji, goyamenidx, idirec, cellsize(G_zenmen_hyoji))

        If newmenpos <> gtmenpos Then
            gtmenpos = newmenpos
            mennaipos_set_proc(G_zenmen_hyoji, gtmenpos, gmensuu)
            Draw()

        End If

    End Sub


    ''' <summary>
    ''' Starts adding a grid next to the grid whose centre is nearest the mouse. No more is added
    ''' once gmensuu reaches Cmen_maxsuu, giving at most 52 grids.
    ''' </summary>
    Public Function TsuikaMenDraw(ByVal imousepos As Point) As Boolean
        Dim i As Integer
        Dim rc As Double
        Dim pi As Point
        Dim idirec As D3
        Dim maxrc As Double
        Dim z_imen As Integer
        Dim yamenpos As Point

        If gmensuu >= Cmen_maxsuu Then
            Return False
        End If

        ' The parent is the grid whose centre is nearest in the current view; ties keep the lower
        ' index.
        For i = 0 To gmensuu
            pi = vec_keisan(imousepos, ss(G_zenmen_hyoji, i), centersize(G_zenmen_hyoji))
            rc = Math.Sqrt(pi.X ^ 2 + pi.Y ^ 2)

            If i = 0 Then
                maxrc = rc
                goyamenidx = 0
                yamenpos = pi

            Else
                If maxrc > rc Then
                    maxrc = rc
                    goyamenidx = i
                    yamenpos = pi
                End If
            End If

        Next

        ' The new grid takes slot gmensuu + 1 and the count is raised, so it is drawn and
        ' hit-tested with the others. dsu.menpos is not written until TsuikaMenSet, and only its
        ' orange outline is drawn now.
        idirec = direc_keisan(G_zenmen_hyoji, yamenpos)
        gtmenpos = menpos_calc(G_zenmen_hyoji, goyamenidx, idirec, cellsize(G_zenmen_hyoji))
        z_imen = gmensuu + 1
        mennaipos_set_proc(G_zenmen_hyoji, gtmenpos, z_imen)

        gmensuu = gmensuu + 1


        drawkeisen(G_zenmen_hyoji, z_imen, 1)

        gmentsuikacyuflg = True
        Return True

    End Function

    ''' <summary>
    ''' Turns a direction code into the new grid's pixel corner. V runs clockwise from 0 (above)
    ''' through 2 (right), 4 (below) and 6 (left), with odd values for the diagonals between. The
    ''' offset is in cells: whole blocks of jisuu(0) across and jisuu(1) down, less the overlap in
    ''' idirec. With jisuu (3, 3), V = 2 and idirec.X = 1, the offset is (3 - 1) * 3 = 6 cells
    ''' right, so a grid 9 cells wide overlaps its parent by 3 columns.
    ''' </summary>
    Private Function menpos_calc(ByVal iprm As Integer, ByVal imen As Integer, ByVal idirec As D3, ByVal icellsize As Size) As Point

        Dim oyamen As Point
        Dim kotae As Point
        oyamen.X = 0
        oyamen.Y = 0
        kotae.X = 0
        kotae.Y = 0

        Select Case idirec.V
            Case 0
                kotae.X = 0                                                     '上方向

                kotae.Y = (0 - (dsu.jisuu(0) - idirec.Y)) * dsu.jisuu(1)

            Case 1
                kotae.X = (dsu.jisuu(1) - idirec.X) * dsu.jisuu(0)
                kotae.Y = (0 - (dsu.jisuu(0) - idirec.Y)) * dsu.jisuu(1)
            Case 2
                kotae.X = (dsu.jisuu(1) - idirec.X) * dsu.jisuu(0)
                kotae.Y = 0
            Case 3
                kotae.X = (dsu.jisuu(1) - idirec.X) * dsu.jisuu(0)
                kotae.Y = (dsu.jisuu(0) - idirec.Y) * dsu.jisuu(1)
            Case 4
                kotae.X = 0
                kotae.Y = (dsu.jisuu(0) - idirec.Y) * dsu.jisuu(1)
            Case 5
                kotae.X = (0 - (dsu.jisuu(1) - idirec.X)) * dsu.jisuu(0)
                kotae.Y = (dsu.jisuu(0) - idirec.Y) * dsu.jisuu(1)
            Case 6
                kotae.X = (0 - (dsu.jisuu(1) - idirec.X)) * dsu.jisuu(0)
                kotae.Y = 0
            Case 7
                kotae.X = (0 - (dsu.jisuu(1) - idirec.X)) * dsu.jisuu(0)
                kotae.Y = (0 - (dsu.jisuu(0) - idirec.Y)) * dsu.jisuu(1)
        End Select
        gtsuikamencellpos = kotae
        oyamen.X = ss(iprm, imen).X + kotae.X * icellsize.Width
        oyamen.Y = ss(iprm, imen).Y + kotae.Y * icellsize.Height

        Return oyamen
    End Function


    ''' <summary>
    ''' Vector in pixels from a grid's centre (corner plus ioffset) to the mouse; positive Y points
    ''' down the screen.
    ''' </summary>
    Private Function vec_keisan(ByVal imousepos As Point, ByVal imenpos As Point, ByVal ioffset As Point) As Point

        Dim newpos As Point = New Point(0, 0)

        newpos.X = imousepos.X - (imenpos.X + ioffset.X)
        newpos.Y = imousepos.Y - (imenpos.Y + ioffset.Y)
        Return newpos
    End Function


    ''' <summary>
    ''' Classifies a vector from a grid's centre into one of eight directions plus an overlap in
    ''' blocks. If the larger component is at least 5.73 times the smaller, the direction is
    ''' straight (0, 2, 4 or 6); otherwise it is diagonal. For example, (100, 10) has ratio 10 and
    ''' gives V = 2, while (60, 40) has ratio 1.5 and gives V = 3. A zero component counts as
    ''' non-negative.
    ''' </summary>
    Private Function direc_keisan(ByVal iprm As Integer, ByVal ivec As Point) As D3

        Dim x_y_abs_idx As Boolean
        Dim x_y_10la_flg As Boolean
        Dim Xcell, Ycell As Integer
        Dim cellsuux, cellsuuy As Integer
        Dim xy_abs As Double

        Dim idirec As New D3()
        Xcell = Math.Abs(ivec.X)
        Ycell = Math.Abs(ivec.Y)

        If Xcell > Ycell Then
            xy_abs = Xcell / Ycell
            x_y_10la_flg = True

        Else
            xy_abs = Ycell / Xcell
            x_y_10la_flg = False

        End If

        If xy_abs >= 5.73 Then
            x_y_abs_idx = True
        Else
            x_y_abs_idx = False
        End If


        If ivec.X >= 0 Then
            If ivec.Y >= 0 Then                         'x+ y+
                If x_y_abs_idx = True Then
                    If x_y_10la_flg = True Then
                        idirec.V = 2
                    Else
                        idirec.V = 4
                    End If
                Else

                    idirec.V = 3

                End If
            Else                         'x+ y-
                If x_y_abs_idx = True Then
                    If x_y_10la_flg = True Then
                        idirec.V = 2
                    Else
                        idirec.V = 0
                    End If
                Else
                    idirec.V = 1
                End If
            End If
        Else                         'x- 
            If ivec.Y >= 0 Then         'x- y+
                If x_y_abs_idx = True Then
                    If x_y_10la_flg = True Then
                        idirec.V = 6
                    Else
                        idirec.V = 4
                    End If
                Else
                    idirec.V = 5
                End If
            Else                   'x- y-
                If x_y_abs_idx = True Then
                    If x_y_10la_flg = True Then
                        idirec.V = 6
                    Else
                        idirec.V = 0
                    End If
                Else
                    idirec.V = 7
                End If
            End If

        End If
        'X方向、Y方向のマスの数を把握
        'X方向、Y方向のセンターからの距離を取得
        Dim centerx, centery As Integer
        Dim centerkyori_x, centerkyori_y As Integer

        ' The overlap shrinks as the mouse moves out from the centre. Beyond half the board it is
        ' 1 block; otherwise it is cellsuux - Int((cellsuux - 1) * Xcell / centerx), kept between
        ' 1 and cellsuux - 1. With 3 blocks and centerx 238, Xcell 100 gives 3, clamped to 2, and
        ' Xcell 200 gives 2.
        centerx = CInt(drawsize(iprm).Width / 2)
        centery = CInt(drawsize(iprm).Height / 2)

        ' Blocks across are counted with jisuu(1) and blocks down with jisuu(0), the same pairing
        ' menpos_calc uses.
        cellsuux = dsu.jisuu(1)
        cellsuuy = dsu.jisuu(0)

        '横
        If Xcell > centerx Then
            centerkyori_x = 1
        Else
            centerkyori_x = cellsuux - Int(((cellsuux - 1) * Xcell) / centerx)
            If centerkyori_x <= 0 Then
                centerkyori_x = 1
            ElseIf centerkyori_x >= cellsuux Then
                centerkyori_x = cellsuux - 1
            End If
        End If

        '縦
        If Ycell > centery Then
            centerkyori_y = 1
        Else
            centerkyori_y = cellsuuy - Int(((cellsuuy - 1) * Ycell) / centery)
            If centerkyori_y <= 0 Then
                centerkyori_y = 1
            ElseIf centerkyori_y >= cellsuuy Then
                centerkyori_y = cellsuuy - 1
            End If
        End If
        idirec.X = centerkyori_x
        idirec.Y = centerkyori_y
        Return idirec
    End Function

    ''' <summary>
    ''' Rebuilds the one-grid view (slot 1) from the unshifted base in slot 2, so that grid imen,
    ''' moved by ioffset, lands on s0. Each grid's corner is s0 + base - (base of imen + offset).
    ''' Example: with s0 (100, 130), imen's base (300, 200) and offset (0, 0), imen starts at (100,
    ''' 130) and a neighbour with base (353, 200) at (153, 130). An offset of (-40, 0) moves both 40
    ''' pixels right.
    ''' </summary>
    Private Sub menpos_keisan_proc(ByVal imen As Integer, ByVal ioffset As Point)
        Dim ix, iy As Integer

        Dim oyamen As Point
        oyamen = New Point(ss(2, imen).X + ioffset.X, ss(2, imen).Y + ioffset.Y)
        Dim im As Integer
        Dim im1_x, im1_y As Integer
        Dim im2_x, im2_y As Integer
        im1_x = 1
        im1_y = 1
        im2_x = 2
        im2_y = 2
        For im = 0 To gmensuu

            ss(im1_x, im).X = s0.X + ss(im2_x, im).X - oyamen.X
            ss(im1_y, im).Y = s0.Y + ss(im2_y, im).Y - oyamen.Y
            se(im1_x, im).X = ss(im1_x, im).X + drawsize(im1_x).Width
            se(im1_y, im).Y = ss(im1_y, im).Y + drawsize(im1_y).Height

            For ix = 0 To dsu.maxsuu - 1
                For iy = 0 To dsu.maxsuu - 1
                    cellpos(im1_x, im, ix, iy).X = ss(im1_x, im).X + cellsize(im1_x).Width * ix
                    cellpos(im1_y, im, ix, iy).Y = ss(im1_y, im).Y + cellsize(im1_y).Height * iy
                    suujipos(im1_x, im, ix, iy).X = ss(im1_x, im).X + cellsize(im1_x).Width * ix
                    suujipos(im1_y, im, ix, iy).Y = ss(im1_y, im).Y + cellsize(im1_y).Height * iy + suujipos_offsetY(im1_y)
                    keyctrlpos(im1_x, im, ix, iy).X = ss(im1_x, im).X + cellsize(im1_x).Width * ix + keyctrlpos_offset(im1_x).X
                    keyctrlpos(im1_y, im, ix, iy).Y = ss(im1_y, im).Y + cellsize(im1_y).Height * iy + keyctrlpos_offset(im1_y).Y

                Next
            Next

        Next

    End Sub

    ''' <summary>
    ''' With the button down in the one-grid view, the offset becomes the drag start minus the
    ''' current point plus gruiseki_idoryo. The layout is then rebuilt and redrawn, and the offset
    ''' is stored back. Without the button it only hit-tests the cursor, and in the all-grids view a
    ''' drag does nothing.
    ''' </summary>
    Public Sub MouseMove(ByVal imousepos As Point, ByVal istartpos As Point, ByVal imousedownflg As Boolean)

        Dim pi As Point

        If imousedownflg = True Then
            'マウス左キーが押されている場合は面の移動を行う
            If G_zenmen_hyoji = c_zenmen_hyoji_1men Then
                pi.X = istartpos.X - imousepos.X + gruiseki_idoryo.X
                pi.Y = istartpos.Y - imousepos.Y + gruiseki_idoryo.Y

                menpos_keisan_proc(gidomotomen, pi)
                Draw()
                gruiseki_idoryo = pi
            End If

        Else
            gareanai_flg = checkcellpos(G_zenmen_hyoji, imousepos)
        End If

    End Sub

    ''' <summary>
    ''' Commits the provisional grid at index gmensuu: its position in cells is the parent's menpos
    ''' plus the offset from menpos_calc. Cell sizes are recalculated before positions, since the
    ''' layout may have grown and cells shrunk, and then everything is redrawn.
    ''' </summary>
    Public Sub TsuikaMenSet(ByVal imousepos As Point)

        Dim newmenpos As Point
        newmenpos.X = gtsuikamencellpos.X + dsu.menpos(goyamenidx).X
        newmenpos.Y = gtsuikamencellpos.Y + dsu.menpos(goyamenidx).Y
        dsu.menpos(gmensuu) = newmenpos
        cellsize_set_proc()
        drawsize_set_proc()
        gmentsuikacyuflg = False
        Draw()

    End Sub

    ''' <summary>
    ''' Removes the last grid but always keeps at least one. A committed grid is also removed from
    ''' dsu; a provisional one was never stored there, so only the count drops. Sizes and positions
    ''' are then recalculated and the form is redrawn.
    ''' </summary>
    Public Sub MenDeleteTsuika()

        If gmensuu <= 0 Then
            Exit Sub
        End If
        gmensuu = gmensuu - 1
        If gmentsuikacyuflg = False Then
            dsu.MenSakujo(gmensuu + 1)
        End If
        cellsize_set_proc()
        drawsize_set_proc()
        gmentsuikacyuflg = False
        Draw()

    End Sub

    ''' <summary>
    ''' In the all-grids layout, finds the grid whose centre is nearest the mouse, with ties keeping
    ''' the lower index. That grid becomes current and the anchor of the one-grid view with zero
    ''' drag offset, and the view is rebuilt and redrawn.
    ''' </summary>
    Public Sub Menhyoji(ByVal imousepos As Point)
        Dim i As Integer
        Dim rc As Double
        Dim pi As Point
        Dim maxrc As Double
        Dim menidx As Integer

        For i = 0 To gmensuu
            pi = vec_keisan(imousepos, ss(0, i), centersize(0))
            rc = Math.Sqrt(pi.X ^ 2 + pi.Y ^ 2)

            If i = 0 Then
                maxrc = rc
                menidx = 0
            Else
                If maxrc > rc Then
                    maxrc = rc
                    menidx = i
                End If
            End If

        Next

        gcurmen = menidx
        gidomotomen = menidx
        gruiseki_idoryo.X = 0
        gruiseki_idoryo.Y = 0
        menpos_keisan_proc(menidx, gruiseki_idoryo)
        Draw()

    End Sub

    ''' <summary>
    ''' Rebuilds everything after new data is loaded, in order: clear, cell sizes, positions, the
    ''' one-grid shift from the stored anchor and offset, then a full redraw. Each step reads the
    ''' results of the one before.
    ''' </summary>
    Public Sub DrawFileOpen()

        ClearDrawArea()
        cellsize_set_proc()
        drawsize_set_proc()
        menpos_keisan_proc(gidomotomen, gruiseki_idoryo)
        Draw()

    End Sub


End Class
