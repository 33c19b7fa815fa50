Public Class suukanri

    ''' <summary>
    ''' Block width and height in cells: index 0 is the block extent along ix and index 1 along iy,
    ''' as get_cell_seg_range uses them; their product is gmax_suu.
    ''' </summary>
    Private gjisuu() As Integer = New Integer(1) {3, 3}

    ''' <summary>
    ''' Largest value and also the side length of every grid, kept equal to gjisuu(0) * gjisuu(1),
    ''' e.g. 3 * 3 = 9.
    ''' </summary>
    Private gmax_suu As Integer = 9
    ''' <summary>
    ''' Cell values by grid, ix and iy; 0 marks an empty cell and 1 to gmax_suu are placed values.
    ''' </summary>
    Private gsuu(Cmen_maxsuu, 81, 81) As Integer  '試作

    ''' <summary>
    ''' Per-cell status code (problem, confirmed, provisional or unsolved constants), indexed the
    ''' same way as gsuu.
    ''' </summary>
    Private gcellstatus(Cmen_maxsuu, 81, 81) As Integer  '試作

    ''' <summary>
    ''' For each cell, the cells of its block, filled by keisanyou_cellseg_make.
    ''' </summary>
    Private gcellseg_lst(81, 81, 81) As System.Drawing.Point
    ''' <summary>
    ''' Block number of each cell, using the numbering described in keisanyou_cellseg_make.
    ''' </summary>
    Private gcellseg_no(81, 81) As Integer
    ''' <summary>
    ''' gcell_lst(c_cell_lst_seg, block, k) is the k-th cell of a block, in the order
    ''' keisanyou_cellseg_make visits cells.
    ''' </summary>
    Private gcell_lst(1, 81, 81) As System.Drawing.Point
    Private Const c_cell_lst_seg As Integer = 0

    '行・列・ブロックの区分（icell_pos の先頭の添字）
    Public Enum enmMoveCourse
        eHorizon = 0
        eVertical = 1
        eSegment = 2
    End Enum

    ''' <summary>
    ''' gzan_suu(grid, v) counts the cells holding v; index 0 counts the empty cells, which is why
    ''' the table reaches one past the largest value.
    ''' </summary>
    Private gzan_suu(Cmen_maxsuu, 81) As Integer

    ''' <summary>
    ''' Duplicate counter per cell; only zero versus non-zero is read, since each clash is counted
    ''' from both cells and can push a counter above 1.
    ''' </summary>
    Private gjuufuku(Cmen_maxsuu, 81, 81) As Integer
    ''' <summary>
    ''' Top-left position of each grid in cell units; overlap between grids is worked out from
    ''' differences of these positions.
    ''' </summary>
    Private gmen_pos(Cmen_maxsuu) As System.Drawing.Point

    ''' <summary>
    ''' Puzzle phase: starts in problem entry, Qkakutei_proc moves it to solving and suu_keisan_proc
    ''' moves it to complete.
    ''' </summary>
    Private gstatus As Integer = c_status_mondai

    ''' <summary>
    ''' Candidate flags by grid, ix, iy and zero-based value index (value - 1), rebuilt on every
    ''' kakutei_edit_proc run.
    ''' </summary>
    Private gkakutei_suuji(Cmen_maxsuu, 81, 81, 81) As Boolean
    ''' <summary>
    ''' Number of True flags in gkakutei_suuji for the cell; every elimination clears a flag and
    ''' decrements this together, so the two stay in step.
    ''' </summary>
    Private gkakutei_sucnt(Cmen_maxsuu, 81, 81) As Integer
    ''' <summary>
    ''' Working copy of gsuu that also receives values deduced during kakutei_edit_proc; the
    ''' elimination steps read placed values from here rather than from gsuu.
    ''' </summary>
    Private gkakutei_suu(Cmen_maxsuu, 81, 81) As Integer
    ''' <summary>
    ''' Grid, ix and iy of the cell kakutei_check found, read back by kakutei_suu_set_proc.
    ''' </summary>
    Private gkakutei_su_idx(3) As Integer
    Private gkakutei_suari As Boolean

    ''' <summary>
    ''' True for cells listed as a source in the kscell arrays, i.e. cells lying where two grids
    ''' overlap.
    ''' </summary>
    Private gkasanari(Cmen_maxsuu, 81, 81) As Boolean
    Private kcellsuu As Integer = 0

    ''' <summary>
    ''' Parallel arrays forming the overlap link table: entry n ties cell (kscell_k, kscell_i,
    ''' kscell_j) = grid, ix, iy to the same physical cell (ktcell_k, ktcell_i, ktcell_j) on another
    ''' grid; every overlapping pair is stored in both directions.
    ''' </summary>
    Private kscell_k() As Integer
    Private kscell_i() As Integer
    Private kscell_j() As Integer
    Private ktcell_k() As Integer
    Private ktcell_i() As Integer
    Private ktcell_j() As Integer

    ''' <summary>
    ''' Set at the end of every kakutei_edit_proc run by keikoku_check; True means the candidate
    ''' tables show a contradiction.
    ''' </summary>
    Private gwarning As Boolean = False

    Public Property warning() As Boolean
        Get
            Return gwarning
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Default indexer reporting whether value ino + 1 is still a candidate for the cell after the
    ''' last kakutei_edit_proc run.
    ''' </summary>
    Default Public Property keisan_suuji(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer, ByVal ino As Integer) As Boolean
        Get
            Return gkakutei_suuji(imen, ix, iy, ino)
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' True when the last duplicate check found the cell clashing in its line, column or block, or
    ''' through a flagged linked cell.
    ''' </summary>
    Public Property juufuku(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Boolean
        Get
            If gjuufuku(imen, ix, iy) = 0 Then Return False Else Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property cellstatus(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Integer
        Get
            Return gcellstatus(imen, ix, iy)
        End Get
        Set(ByVal value As Integer)
            gcellstatus(imen, ix, iy) = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the whole status array; assigning replaces the array without recounting anything
    ''' else.
    ''' </summary>
    Public Property cellstatus() As Integer(,,)
        Get
            Return gcellstatus
        End Get
        Set(ByVal value As Integer(,,))
            gcellstatus = value
        End Set
    End Property

    Public Property status() As Integer
        Get
            Return gstatus
        End Get
        Set(ByVal value As Integer)
            gstatus = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning block dimensions recomputes gmax_suu and rebuilds the block lookup tables; e.g.
    ''' {3, 4} gives 12 values and 12-cell blocks of 3 by 4.
    ''' </summary>
    Public Property jisuu() As Integer()
        Get
            Return gjisuu
        End Get
        Set(ByVal value As Integer())
            gjisuu = value
            gmax_suu = value(0) * value(1)
            keisanyou_cellseg_make()
        End Set
    End Property

    Public Property maxsuu() As Integer
        Get
            Return gmax_suu
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Reads or writes a cell of the grid selected by gcurmen; a write stores the value, copies it
    ''' to every linked cell on overlapping grids, then reruns completion and hint evaluation.
    ''' </summary>
    Public Property suuji(ByVal ix As Integer, ByVal iy As Integer) As Integer
        Get
            Return gsuu(gcurmen, ix, iy)
        End Get
        Set(ByVal value As Integer)
            suu_set_proc(gcurmen, ix, iy, value)
            kasanaricell_set_proc(gcurmen, ix, iy, value)
            suu_keisan_proc()
        End Set
    End Property

    Public Property suuji(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Integer
        Get
            Return gsuu(imen, ix, iy)
        End Get
        Set(ByVal value As Integer)
            suu_set_proc(imen, ix, iy, value)
            kasanaricell_set_proc(imen, ix, iy, value)
            suu_keisan_proc()
        End Set
    End Property

    ''' <summary>
    ''' Whole-array replacement. The overlap table is rebuilt first because the duplicate check that
    ''' follows reads gkasanari and the link arrays; remaining counts and hint state are then
    ''' recomputed from the new values.
    ''' </summary>
    Public Property suuji() As Integer(,,)
        Get
            Return gsuu
        End Get
        Set(ByVal value As Integer(,,))
            gsuu = value
            kasanari_tbl_sakuei_proc()
            juufuku_check_proc()
            zan_suu_count_proc()
            suu_keisan_proc()

        End Set
    End Property

    Public Property zancount(ByVal ix As Integer) As Boolean
        Get
            Return zancount(gcurmen, ix)
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' For ix = 0, True when the grid has no empty cell; for ix = v &gt; 0, True when v has been
    ''' placed gmax_suu times, e.g. nine 5s on a 9-by-9 grid. Every other count gives False.
    ''' </summary>
    Public Property zancount(ByVal imen As Integer, ByVal ix As Integer) As Boolean
        Get
            Select Case gzan_suu(imen, ix)
                Case 0
                    If ix = 0 Then Return True
                Case gmax_suu
                    If ix <> 0 Then Return True
            End Select
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' Storing a position with a negative coordinate shifts all grids so that coordinate becomes 0:
    ''' only the negative parts of value are kept, so storing (-2, 5) moves every grid by (+2, 0)
    ''' and the stored grid ends at (0, 5).
    ''' </summary>
    Public Property menpos(ByVal iidx As Integer) As System.Drawing.Point
        Get
            Return gmen_pos(iidx)
        End Get
        Set(ByVal value As System.Drawing.Point)
            gmen_pos(iidx) = value
            With value
                If .X < 0 Or .Y < 0 Then
                    ' With acts on the local value, so this clamping leaves the position already
                    ' stored in gmen_pos unchanged.
                    If .X > 0 Then .X = 0
                    If .Y > 0 Then .Y = 0
                    menpos_cyousei_proc(value)
                End If
            End With
        End Set
    End Property

    Public Sub init()
        init_proc()
    End Sub

    ''' <summary>
    ''' Clears values, duplicate counters and statuses of grids 0 to 50 over an 81 by 81 area and
    ''' resets their positions; block tables and link arrays are not rebuilt, only kcellsuu is
    ''' zeroed so no links are consulted.
    ''' </summary>
    Private Sub init_proc()
        Dim ix, iy, imen As Integer
        Dim wpoint As New Point(0, 0)

        For imen = 0 To 50

            For ix = 0 To 80
                For iy = 0 To 80
                    gsuu(imen, ix, iy) = 0
                    gjuufuku(imen, ix, iy) = 0
                    gcellstatus(imen, ix, iy) = c_cellstatus_mikakutei
                Next
            Next
            gmen_pos(imen) = wpoint
        Next

        gmax_suu = gjisuu(0) * gjisuu(1)
        kcellsuu = 0

    End Sub

    Public Sub New()
        init_proc()
    End Sub

    ''' <summary>
    ''' Empties grid imen, then shifts grids 0 to gmensuu so the smallest X and smallest Y among
    ''' them become 0; e.g. positions (3, 0) and (5, 4) become (0, 0) and (2, 4). The emptied grid's
    ''' own position takes part in the minimum.
    ''' </summary>
    Public Sub MenSakujo(ByVal imen As Integer)
        Dim ix, iy As Integer
        Dim x_min, y_min As Integer
        Dim i As Integer

        For ix = 0 To 80
            For iy = 0 To 80
                gsuu(imen, ix, iy) = 0
                gjuufuku(imen, ix, iy) = 0
                gcellstatus(imen, ix, iy) = c_cellstatus_mikakutei
            Next
        Next

        ' With gmensuu below 0 the position loops would be empty, so the realignment is skipped.
        If gmensuu < 0 Then Exit Sub

        For i = 0 To gmensuu
            If i = 0 Then
                x_min = gmen_pos(i).X
                y_min = gmen_pos(i).Y
            Else
                If x_min > gmen_pos(i).X Then x_min = gmen_pos(i).X
                If y_min > gmen_pos(i).Y Then y_min = gmen_pos(i).Y
            End If
        Next

        ' Positions move only when a minimum is positive; a negative minimum leaves them as they
        ' are here.
        If x_min > 0 Or y_min > 0 Then
            For i = 0 To gmensuu
                gmen_pos(i).X -= x_min
                gmen_pos(i).Y -= y_min
            Next
        End If

    End Sub


    ''' <summary>
    ''' Empties every filled cell of all grids regardless of status, problem cells included, then
    ''' recounts duplicates and remaining counts without rerunning the hint evaluation.
    ''' </summary>
    Public Sub Qclear1st_proc()
        Dim ix, iy, imen As Integer

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    ' A non-zero Integer in If counts as True, so this tests for a filled cell;
                    ' the same idiom recurs throughout the class.
                    If gsuu(imen, ix, iy) Then
                        gsuu(imen, ix, iy) = 0
                        gcellstatus(imen, ix, iy) = c_cellstatus_mikakutei
                    End If
                Next
            Next
        Next

        juufuku_check_proc()
        zan_suu_count_proc()
    End Sub

    ''' <summary>
    ''' Clears every cell not in problem status, then refreshes duplicates, remaining counts and
    ''' hints.
    ''' </summary>
    Public Sub Kclear1st_proc()
        cell_clear1st_proc()
        juufuku_check_proc()
        zan_suu_count_proc()
        suu_keisan_proc()
    End Sub

    Private Sub cell_clear1st_proc()
        Dim ix, iy, imen As Integer

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    If gsuu(imen, ix, iy) Then
                        If gcellstatus(imen, ix, iy) <> c_cellstatus_mondai Then
                            gsuu(imen, ix, iy) = 0
                            gcellstatus(imen, ix, iy) = c_cellstatus_mikakutei
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Like Kclear1st_proc but removes only provisional entries, keeping problem and confirmed
    ''' cells.
    ''' </summary>
    Public Sub Kclear_proc()
        cell_clear_proc()
        juufuku_check_proc()
        zan_suu_count_proc()
        suu_keisan_proc()
    End Sub

    Private Sub cell_clear_proc()
        Dim ix, iy, imen As Integer

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    If gsuu(imen, ix, iy) Then
                        If gcellstatus(imen, ix, iy) = c_cellstatus_kari Then
                            gsuu(imen, ix, iy) = 0
                            gcellstatus(imen, ix, iy) = c_cellstatus_mikakutei
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Promotes provisional entries whose duplicate counter is 0 to confirmed, relying on gjuufuku
    ''' from the most recent duplicate check, which suu_setcell_proc reruns on every accepted write.
    ''' </summary>
    Public Sub Kkakutei_proc()
        cell_kakutei_proc()
        zan_suu_count_proc()
    End Sub

    Private Sub cell_kakutei_proc()
        Dim ix, iy, imen As Integer

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    If gsuu(imen, ix, iy) Then
                        If gcellstatus(imen, ix, iy) = c_cellstatus_kari Then
                            If gjuufuku(imen, ix, iy) = 0 Then
                                gcellstatus(imen, ix, iy) = c_cellstatus_kakutei
                            End If
                        End If
                    End If
                Next
            Next
        Next
    End Sub


    ''' <summary>
    ''' Places every value the last kakutei_edit_proc run left as the single candidate of a
    ''' still-empty cell. It writes gsuu and gzan_suu directly, marks the cell provisional, passes
    ''' the value to dgr, flags Form1 for update and finally reruns suu_keisan_proc so candidates
    ''' reflect the new values.
    ''' </summary>
    Public Sub kakutei_suu_setall_proc()
        Dim ix, iy, imen, isu, iidx As Integer

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    ' Filled cells also carry a count of 1 from kakutei_edit_proc, so the empty
                    ' test keeps them from being rewritten.
                    If gsuu(imen, ix, iy) = 0 Then
                        If gkakutei_sucnt(imen, ix, iy) = 1 Then
                            ' Finds the one flag left; its index plus one is the value.
                            For iidx = 0 To gmax_suu - 1
                                If gkakutei_suuji(imen, ix, iy, iidx) Then Exit For
                            Next
                            isu = iidx + 1
                            gsuu(imen, ix, iy) = isu
                            ' One fewer empty cell and one more occurrence of isu.
                            gzan_suu(imen, 0) -= 1
                            gzan_suu(imen, isu) += 1
                            gcellstatus(imen, ix, iy) = c_cellstatus_kari

                            dgr(imen, ix, iy) = isu
                        End If
                    End If
                Next
            Next
        Next
        Form1.kousinflg_set_proc(True)
        suu_keisan_proc()
    End Sub

    ''' <summary>
    ''' Returns {grid, ix, iy, value} for the cell kakutei_check recorded, the value being its first
    ''' candidate index plus one. Meaningful only after kakutei_edit_proc returned True; otherwise
    ''' gkakutei_su_idx still holds an earlier cell.
    ''' </summary>
    Public Function kakutei_suu_set_proc() As Integer()
        Dim ikeka(4) As Integer
        Dim iidx As Integer
        For iidx = 0 To gmax_suu - 1
            If gkakutei_suuji(gkakutei_su_idx(0), gkakutei_su_idx(1), gkakutei_su_idx(2), iidx) Then Exit For
        Next
        ikeka(0) = gkakutei_su_idx(0)
        ikeka(1) = gkakutei_su_idx(1)
        ikeka(2) = gkakutei_su_idx(2)
        ikeka(3) = iidx + 1
        Return ikeka

    End Function


    ''' <summary>
    ''' Writes one cell; when suu_setcell_proc refuses (same value, or a problem cell while
    ''' solving), dgr and the Form1 update flag are left untouched.
    ''' </summary>
    Private Sub suu_set_proc(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer, ByVal isuu As Integer)
        Dim ichk As Boolean

        ichk = suu_setcell_proc(imen, ix, iy, isuu)
        If ichk = False Then Exit Sub

        dgr(imen, ix, iy) = isuu
        Form1.kousinflg_set_proc(True)

    End Sub

    ''' <summary>
    ''' Refuses an unchanged value and any edit to a problem cell during solving. Otherwise stores
    ''' the value, reruns the duplicate check over all grids and moves one count in gzan_suu from
    ''' the old to the new value: filling an empty cell with 5 gives gzan_suu(0) - 1 and gzan_suu(5)
    ''' + 1, clearing a 5 does the reverse.
    ''' </summary>
    Private Function suu_setcell_proc(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer, ByVal isuu As Integer) As Boolean
        Dim itmo As Integer
        itmo = gsuu(imen, ix, iy)
        If itmo = isuu Then Return False
        If gstatus = c_status_now And gcellstatus(imen, ix, iy) = c_cellstatus_mondai Then Return False

        gsuu(imen, ix, iy) = isuu
        juufuku_check_proc()
        gzan_suu(imen, itmo) -= 1
        gzan_suu(imen, isuu) += 1
        ' Every accepted write, clearing to 0 included, marks the cell provisional.
        gcellstatus(imen, ix, iy) = c_cellstatus_kari

        Return True
    End Function

    ''' <summary>
    ''' Runs after each edit. When every cell of every grid is filled without duplicates during
    ''' solving, it switches to complete, updates the menus, congratulates the user and stops.
    ''' Otherwise, with the hint option on during solving, it reruns kakutei_edit_proc, enables the
    ''' next and place-all controls only when some empty cell has exactly one candidate, and shows
    ''' the warning label according to gwarning.
    ''' </summary>
    Public Sub suu_keisan_proc()
        Dim ichk As Boolean

        ichk = zen_kaitou_check()
        ' A full grid outside the solving phase falls through; the hint block below also requires
        ' solving, so nothing else happens.
        If ichk Then
            If gstatus = c_status_now Then
                gstatus = c_status_kansei
                Form1.menu_ctrl_proc(c_status_kansei)

                MsgBox("おめでとうございます！" & vbCrLf & "完成です。")
                Exit Sub
            End If
        End If

        If Gopt_hint_flg Then

            If gstatus = c_status_now Then

                ichk = kakutei_edit_proc()

                If ichk Then
                    Form1.Button_next.Enabled = True
                    Form1.Button_nextall.Enabled = True
                    Form1.確定数字配置ToolStripMenuItem.Enabled = True
                    Form1.一括数字配置ToolStripMenuItem.Enabled = True

                Else
                    Form1.Button_next.Enabled = False
                    Form1.Button_nextall.Enabled = False
                    Form1.確定数字配置ToolStripMenuItem.Enabled = False
                    Form1.一括数字配置ToolStripMenuItem.Enabled = False
                End If

                If gwarning Then
                    Form1.Label_keikoku.Visible = True
                Else
                    Form1.Label_keikoku.Visible = False
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds every candidate table from gsuu and narrows them until nothing changes, then
    ''' reports whether an empty cell has exactly one candidate and refreshes gwarning. Per grid:
    ''' step 1 removes values placed in the cell's line, column and block plus values its linked
    ''' cells no longer allow; 2 handles cells sharing an identical candidate set; 3 values confined
    ''' to the same cells; 4 line and block intersections; 5 values with one possible cell in a
    ''' unit; 6 commits single-candidate cells. Any change returns to step 1.
    ''' </summary>
    Public Function kakutei_edit_proc() As Boolean
        Dim imen, ix, iy, ino As Integer
        Dim iary_jyouken() As Integer
        Dim iedit_chk As Boolean = False
        Dim iloop As Integer = 0
        Dim icont As Boolean
        Dim istep As Integer
        Dim istep_chk As Boolean

        ' A zero entry enables the step with that index; all are zero, so every step runs, and
        ' step 6 is not gated at all.
        iary_jyouken = {0, 0, 0, 0, 0, 0, 0, 0, 0}

        ' Filled cells keep only their own value as a candidate with a count of 1; empty cells
        ' start with all gmax_suu values.
        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    gkakutei_suu(imen, ix, iy) = gsuu(imen, ix, iy)
                    If gsuu(imen, ix, iy) = 0 Then
                        For ino = 0 To gmax_suu - 1
                            gkakutei_suuji(imen, ix, iy, ino) = True
                        Next
                        gkakutei_sucnt(imen, ix, iy) = gmax_suu
                    Else
                        For ino = 0 To gmax_suu - 1
                            gkakutei_suuji(imen, ix, iy, ino) = False
                        Next
                        gkakutei_suuji(imen, ix, iy, gsuu(imen, ix, iy) - 1) = True
                        gkakutei_sucnt(imen, ix, iy) = 1
                    End If
                Next
            Next
        Next

        ' First pass over the puzzle's empty cells using only the values in gsuu; its result is
        ' not kept, since the loop below repeats the work with deduced values too.
        If iary_jyouken(0) = 0 Then
            For imen = 0 To gmensuu
                For ix = 0 To gmax_suu - 1
                    For iy = 0 To gmax_suu - 1
                        If gsuu(imen, ix, iy) = 0 Then
                            iedit_chk = kakutei_edit(imen, ix, iy)

                        End If
                    Next
                Next
            Next
        End If

        icont = True

        ' Repeats over all grids while any step changed something, so a deduction in a later grid
        ' can feed back through linked cells into an earlier one.
        While icont

            icont = False
            For imen = 0 To gmensuu
                istep = 1
                ' istep drives the sequence for the current grid; setting it to 0 ends the work on
                ' that grid.
                Do While istep <> 0
                    Select Case istep
                        ' Step 1 stays on itself until a full sweep removes nothing, so the later
                        ' steps always see fully propagated placements.
                        Case 1
                            istep_chk = False
                            If iary_jyouken(istep) = 0 Then
                                For iy = 0 To gmax_suu - 1
                                    For ix = 0 To gmax_suu - 1
                                        If gkakutei_suu(imen, ix, iy) = 0 Then
                                            iedit_chk = False
                                            iedit_chk = kakutei_edit1(imen, ix, iy)
                                            If iedit_chk Then istep_chk = True
                                        End If
                                    Next
                                Next
                            End If
                            If istep_chk Then
                                icont = True
                            Else
                                istep = 2
                            End If
                        ' Steps 2 to 5 each run once per visit, send the grid back to step 1 on
                        ' any change and otherwise advance to the next step.
                        Case 2
                            istep_chk = False
                            If iary_jyouken(istep) = 0 Then
                                iedit_chk = False
                                iedit_chk = kakutei_edit2(imen)
                                If iedit_chk Then istep_chk = True
                            End If
                            If istep_chk Then
                                istep = 1
                                icont = True
                            Else
                                istep = 3
                            End If
                        Case 3
                            istep_chk = False
                            If iary_jyouken(istep) = 0 Then
                                iedit_chk = False
                                iedit_chk = kakutei_edit3(imen)
                                If iedit_chk Then istep_chk = True
                            End If
                            If istep_chk Then
                                istep = 1
                                icont = True
                            Else
                                istep = 4
                            End If
                        Case 4
                            istep_chk = False
                            If iary_jyouken(istep) = 0 Then
                                iedit_chk = False
                                iedit_chk = kakutei_edit4(imen)
                                If iedit_chk Then istep_chk = True
                            End If
                            If istep_chk Then
                                istep = 1
                                icont = True
                            Else
                                istep = 5
                            End If
                        Case 5
                            istep_chk = False
                            If iary_jyouken(istep) = 0 Then
                                iedit_chk = False
                                iedit_chk = kakutei_edit5(imen)
                                If iedit_chk Then istep_chk = True
                            End If
                            If istep_chk Then
                                istep = 1
                                icont = True
                            Else
                                istep = 6
                            End If

                        ' Commits every open cell with one candidate; a commit sends the grid back
                        ' to step 1 so the new value is eliminated from its neighbours, and a
                        ' sweep with no commit ends the grid.
                        Case 6
                            istep_chk = False

                            For iy = 0 To gmax_suu - 1
                                For ix = 0 To gmax_suu - 1
                                    If gkakutei_suu(imen, ix, iy) = 0 Then
                                        If gkakutei_sucnt(imen, ix, iy) = 1 Then
                                            For ino = 0 To gmax_suu - 1
                                                If gkakutei_suuji(imen, ix, iy, ino) Then
                                                    gkakutei_suu(imen, ix, iy) = ino + 1
                                                    istep_chk = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            Next
                            If istep_chk Then
                                icont = True
                                istep = 1
                            Else
                                istep = 0
                            End If
                        Case Else
                            Exit Do
                    End Select
                Loop

            Next

            iloop += 1
        End While

        ' kakutei_check recounts candidates and records the first empty cell with a single one;
        ' its result is what this function returns.
        iedit_chk = kakutei_check()

        ' Runs after all steps so gwarning reflects the final tables.
        keikoku_check()

        Return iedit_chk

    End Function

    ''' <summary>
    ''' Recounts candidates of cells empty in gsuu, scanning grid, then ix, then iy, and stops at
    ''' the first with exactly one, storing its place in gkakutei_su_idx. Cells deduced in step 6
    ''' still qualify because the test is on gsuu; counts after the found cell are not recounted.
    ''' </summary>
    Private Function kakutei_check() As Boolean
        Dim imen As Integer
        Dim ix, iy, ino As Integer

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    If gsuu(imen, ix, iy) = 0 Then
                        gkakutei_sucnt(imen, ix, iy) = 0
                        For ino = 0 To gmax_suu - 1
                            If gkakutei_suuji(imen, ix, iy, ino) Then
                                gkakutei_sucnt(imen, ix, iy) += 1
                            End If
                        Next

                        If gkakutei_sucnt(imen, ix, iy) = 1 Then
                            gkakutei_suari = True
                            gkakutei_su_idx(0) = imen
                            gkakutei_su_idx(1) = ix
                            gkakutei_su_idx(2) = iy
                            Return True

                        End If
                    End If
                Next
            Next
        Next
        gkakutei_suari = False
        Return False
    End Function

    ''' <summary>
    ''' Commits each open cell of one grid that has a single candidate into gkakutei_suu, scanning
    ''' ix before iy, and returns True if any was committed.
    ''' </summary>
    Private Function kakutei_suu_edit(ByVal imen As Integer) As Boolean
        Dim ix, iy, ino As Integer
        Dim ichk As Boolean = False

        For ix = 0 To gmax_suu - 1
            For iy = 0 To gmax_suu - 1
                If gkakutei_suu(imen, ix, iy) = 0 Then
                    If gkakutei_sucnt(imen, ix, iy) = 1 Then
                        For ino = 0 To gmax_suu - 1
                            If gkakutei_suuji(imen, ix, iy, ino) Then

                                gkakutei_suu(imen, ix, iy) = ino + 1
                                ichk = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        Next

        Return ichk

    End Function

    ''' <summary>
    ''' Removes from one empty cell every value already placed in gsuu among the cells sharing its
    ''' iy, the cells sharing its ix and its block, then, with more than one grid, every value its
    ''' linked cells no longer allow. The cell's own entry is 0 and so never matches; returns True
    ''' if anything was removed.
    ''' </summary>
    Private Function kakutei_edit(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Boolean
        Dim i As Integer
        Dim ipos As Point
        Dim jsu, kcnt As Integer
        Dim icell_idx As Integer
        Dim iedit_ok As Boolean = False

        For i = 0 To gmax_suu - 1
            If gsuu(imen, i, iy) Then
                ' Testing the flag first makes each value be removed and counted once, even when
                ' it appears in several scanned cells.
                If gkakutei_suuji(imen, ix, iy, gsuu(imen, i, iy) - 1) Then
                    iedit_ok = True
                    gkakutei_suuji(imen, ix, iy, gsuu(imen, i, iy) - 1) = False
                    gkakutei_sucnt(imen, ix, iy) -= 1
                End If
            End If
        Next

        For i = 0 To gmax_suu - 1
            If gsuu(imen, ix, i) Then
                If gkakutei_suuji(imen, ix, iy, gsuu(imen, ix, i) - 1) Then
                    iedit_ok = True
                    gkakutei_suuji(imen, ix, iy, gsuu(imen, ix, i) - 1) = False
                    gkakutei_sucnt(imen, ix, iy) -= 1
                End If
            End If
        Next

        ' Block members come from gcell_lst, built by keisanyou_cellseg_make.
        icell_idx = gcellseg_no(ix, iy)

        For i = 0 To gmax_suu - 1
            ipos = gcell_lst(c_cell_lst_seg, icell_idx, i)
            jsu = gsuu(imen, ipos.X, ipos.Y)
            If jsu Then

                If gkakutei_suuji(imen, ix, iy, jsu - 1) Then
                    iedit_ok = True
                    gkakutei_suuji(imen, ix, iy, jsu - 1) = False
                    gkakutei_sucnt(imen, ix, iy) -= 1
                End If

            End If
        Next

        If gmensuu <> 0 Then
            ' A candidate survives only if it is still a candidate of the linked cell, since both
            ' entries are the same physical cell; the whole table is scanned because one cell can
            ' be linked to more than one grid.
            If gkasanari(imen, ix, iy) Then

                For kcnt = 0 To kcellsuu - 1
                    If kscell_k(kcnt) = imen And kscell_i(kcnt) = ix And kscell_j(kcnt) = iy Then

                        For i = 0 To gmax_suu - 1
                            If gkakutei_suuji(imen, ix, iy, i) Then
                                If gkakutei_suuji(ktcell_k(kcnt), ktcell_i(kcnt), ktcell_j(kcnt), i) = False Then
                                    iedit_ok = True
                                    gkakutei_suuji(imen, ix, iy, i) = False
                                    gkakutei_sucnt(imen, ix, iy) -= 1
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If

        Return iedit_ok

    End Function

    ''' <summary>
    ''' Same eliminations as kakutei_edit but reading placed values from gkakutei_suu, so values
    ''' deduced earlier in this run also prune. The link check has no gmensuu guard; with kcellsuu
    ''' at 0 its loop does nothing.
    ''' </summary>
    Private Function kakutei_edit1(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Boolean
        Dim i As Integer
        Dim ipos As Point
        Dim kcnt As Integer
        Dim icell_idx As Integer
        Dim iedit_ok As Boolean = False

        For i = 0 To gmax_suu - 1
            If gkakutei_suu(imen, i, iy) Then
                If gkakutei_suuji(imen, ix, iy, gkakutei_suu(imen, i, iy) - 1) Then
                    iedit_ok = True
                    gkakutei_suuji(imen, ix, iy, gkakutei_suu(imen, i, iy) - 1) = False
                    gkakutei_sucnt(imen, ix, iy) -= 1
                End If
            End If
        Next

        For i = 0 To gmax_suu - 1
            If gkakutei_suu(imen, ix, i) Then
                If gkakutei_suuji(imen, ix, iy, gkakutei_suu(imen, ix, i) - 1) Then
                    iedit_ok = True
                    gkakutei_suuji(imen, ix, iy, gkakutei_suu(imen, ix, i) - 1) = False
                    gkakutei_sucnt(imen, ix, iy) -= 1
                End If
            End If
        Next

        icell_idx = gcellseg_no(ix, iy)

        For i = 0 To gmax_suu - 1
            ipos = gcell_lst(c_cell_lst_seg, icell_idx, i)
            If gkakutei_suu(imen, ipos.X, ipos.Y) Then

                If gkakutei_suuji(imen, ix, iy, gkakutei_suu(imen, ipos.X, ipos.Y) - 1) Then
                    iedit_ok = True
                    gkakutei_suuji(imen, ix, iy, gkakutei_suu(imen, ipos.X, ipos.Y) - 1) = False
                    gkakutei_sucnt(imen, ix, iy) -= 1
                End If

            End If
        Next


        If gkasanari(imen, ix, iy) Then

            For kcnt = 0 To kcellsuu - 1
                If kscell_k(kcnt) = imen And kscell_i(kcnt) = ix And kscell_j(kcnt) = iy Then

                    For i = 0 To gmax_suu - 1
                        If gkakutei_suuji(imen, ix, iy, i) Then
                            If gkakutei_suuji(ktcell_k(kcnt), ktcell_i(kcnt), ktcell_j(kcnt), i) = False Then
                                iedit_ok = True
                                gkakutei_suuji(imen, ix, iy, i) = False
                                gkakutei_sucnt(imen, ix, iy) -= 1
                            End If
                        End If
                    Next
                End If
            Next
        End If

        Return iedit_ok

    End Function

    ''' <summary>
    ''' For one grid, gathers the open cells of each eHorizon line (fixed iy), each eVertical line
    ''' (fixed ix) and each block into row 0, 1 or 2 of icell_pos and hands each list to
    ''' kakutei_edit21; with several grids it then removes from linked cells the candidates their
    ''' partners lack. Returns True if anything changed.
    ''' </summary>
    Private Function kakutei_edit2(ByVal imen As Integer) As Boolean
        Dim jcell_cnt, kcnt As Integer
        Dim kichk As Boolean
        Dim ix, iy, icell_idx, idat_cnt As Integer
        Dim icellpos As Point
        Dim iedit_flg As Boolean = False
        Dim ichk As Boolean

        Dim ipos() As Integer
        ' Row k of icell_pos is the list for enmMoveCourse k; each list is refilled from index 0
        ' per unit and only its first ipos(k) entries are read.
        Dim icell_pos(3, 81) As System.Drawing.Point

        ReDim ipos(3)

        For iy = 0 To gmax_suu - 1

            ipos(0) = 0

            For ix = 0 To gmax_suu - 1

                If gkakutei_suu(imen, ix, iy) = 0 Then
                    icell_pos(0, ipos(0)).X = ix
                    icell_pos(0, ipos(0)).Y = iy
                    ipos(0) += 1
                End If
            Next

            ichk = kakutei_edit21(imen, enmMoveCourse.eHorizon, ipos(0), icell_pos)
            If ichk Then iedit_flg = True

        Next

        For ix = 0 To gmax_suu - 1

            ipos(1) = 0

            For iy = 0 To gmax_suu - 1

                If gkakutei_suu(imen, ix, iy) = 0 Then
                    icell_pos(1, ipos(1)).X = ix
                    icell_pos(1, ipos(1)).Y = iy
                    ipos(1) += 1

                End If
            Next

            ichk = kakutei_edit21(imen, enmMoveCourse.eVertical, ipos(1), icell_pos)
            If ichk Then iedit_flg = True

        Next

        For icell_idx = 0 To gmax_suu - 1

            ipos(2) = 0

            For idat_cnt = 0 To gmax_suu - 1
                icellpos = gcell_lst(c_cell_lst_seg, icell_idx, idat_cnt)
                If gkakutei_suu(imen, icellpos.X, icellpos.Y) = 0 Then
                    icell_pos(2, ipos(2)).X = icellpos.X
                    icell_pos(2, ipos(2)).Y = icellpos.Y
                    ipos(2) += 1

                End If
            Next

            ichk = kakutei_edit21(imen, enmMoveCourse.eSegment, ipos(2), icell_pos)
            If ichk Then iedit_flg = True
        Next

        If gmensuu <> 0 Then
            kichk = False

            For iy = 0 To gmax_suu - 1

                For ix = 0 To gmax_suu - 1
                    If gkasanari(imen, ix, iy) Then
                        For kcnt = 0 To kcellsuu - 1
                            If kscell_k(kcnt) = imen And kscell_i(kcnt) = ix And kscell_j(kcnt) = iy Then

                                For jcell_cnt = 0 To gmax_suu - 1
                                    If gkakutei_suuji(imen, ix, iy, jcell_cnt) Then
                                        If gkakutei_suuji(ktcell_k(kcnt), ktcell_i(kcnt), ktcell_j(kcnt), jcell_cnt) = False Then
                                            kichk = True
                                            gkakutei_suuji(imen, ix, iy, jcell_cnt) = False
                                            gkakutei_sucnt(imen, ix, iy) -= 1
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If

                Next
            Next
            If kichk Then iedit_flg = True
        End If

        Return iedit_flg
    End Function

    ''' <summary>
    ''' Finds groups of exactly n open cells in one unit sharing the same n candidates, for n from 2
    ''' to gmax_suu - 2, and removes those values from the unit's other cells. Cells are bucketed by
    ''' candidate count: isuu(n, k) is the k-th list index with n candidates and iposblock(n) the
    ''' bucket size. Example: five open cells where cells 1 and 3 both hold only {2, 7}; bucket 2 is
    ''' [1, 3], anchor 1 matches 3, two cells for two values, so 2 and 7 leave cells 0, 2 and 4.
    ''' </summary>
    Private Function kakutei_edit21(ByVal imen As Integer, ByVal iidx As Integer, ByVal icnt As Integer, ByVal icell_idx As System.Drawing.Point(,)) As Boolean
        Dim ipos, icell_cnt, sx, sy, sa, sb As Integer
        Dim iedit_flg As Boolean = False
        Dim ipos_chk(81) As Integer
        Dim iedit_chk As Integer
        Dim iother_cnt As Integer
        Dim iother(81) As Integer
        Dim isuu(81, 81) As Integer
        Dim iposblock(81) As Integer
        Dim ichk, ichk2 As Boolean

        Select Case iidx
            Case 0
                ipos = 0
            Case 1
                ipos = 1
            Case 2
                ipos = Int(gmax_suu / 2)
        End Select

        For sy = 0 To gmax_suu - 1
            ipos_chk(sy) = 0
            iother(sy) = 0
            iposblock(sy) = 0
            For sx = 0 To gmax_suu - 1
                isuu(sy, sx) = 0
            Next
        Next

        ' The cell's candidate count picks its bucket; counts of 0 or 1 go to buckets the loop
        ' below never reads.
        For sy = 0 To icnt - 1
            icell_cnt = gkakutei_sucnt(imen, icell_idx(iidx, sy).X, icell_idx(iidx, sy).Y)
            isuu(icell_cnt, iposblock(icell_cnt)) = sy
            iposblock(icell_cnt) += 1
        Next

        For sx = 2 To gmax_suu - 2
            ' Only sizes with at least n cells holding exactly n candidates can form a group.
            If iposblock(sx) >= sx Then
                For sy = 0 To iposblock(sx) - 1
                    ' An anchor needs n - 1 matches after it, so anchors closer than n to the end
                    ' of the bucket are skipped.
                    If iposblock(sx) - sy < sx Then Exit For
                    iedit_chk = 0
                    iother_cnt = 0
                    For sa = sy + 1 To iposblock(sx) - 1
                        ichk = True
                        For sb = 0 To gmax_suu - 1
                            ' A match needs identical flags for every value, not merely the same
                            ' count.
                            If gkakutei_suuji(imen, icell_idx(iidx, isuu(sx, sy)).X, icell_idx(iidx, isuu(sx, sy)).Y, sb) <> gkakutei_suuji(imen, icell_idx(iidx, isuu(sx, sa)).X, icell_idx(iidx, isuu(sx, sa)).Y, sb) Then
                                ichk = False
                                Exit For
                            End If

                        Next
                        If ichk Then
                            If iedit_chk = 0 Then
                                ipos_chk(iedit_chk) = isuu(sx, sy)
                                iedit_chk += 1
                            End If
                            ipos_chk(iedit_chk) = isuu(sx, sa)
                            iedit_chk += 1
                        End If
                    Next
                    ' The anchor plus its matches must number exactly n, so more than n cells
                    ' sharing the same n candidates are left untouched; a unit with no other cell
                    ' has nothing to prune.
                    If sx = iedit_chk Then
                        If icnt > sx Then
                            For sa = 0 To icnt - 1
                                ichk2 = False
                                For sb = 0 To iedit_chk - 1
                                    If sa = ipos_chk(sb) Then
                                        ichk2 = True
                                        Exit For
                                    End If
                                Next
                                If ichk2 = False Then
                                    iother(iother_cnt) = sa
                                    iother_cnt += 1
                                End If
                            Next

                            For sa = 0 To iother_cnt - 1
                                For sb = 0 To gmax_suu - 1
                                    If gkakutei_suuji(imen, icell_idx(iidx, ipos_chk(0)).X, icell_idx(iidx, ipos_chk(0)).Y, sb) Then
                                        If gkakutei_suuji(imen, icell_idx(iidx, iother(sa)).X, icell_idx(iidx, iother(sa)).Y, sb) Then
                                            gkakutei_suuji(imen, icell_idx(iidx, iother(sa)).X, icell_idx(iidx, iother(sa)).Y, sb) = False
                                            gkakutei_sucnt(imen, icell_idx(iidx, iother(sa)).X, icell_idx(iidx, iother(sa)).Y) -= 1
                                            iedit_flg = True
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
            End If
            ' After the first size that removed something, larger sizes are skipped and the step
            ' loop goes back to step 1 first.
            If iedit_flg Then Exit For
        Next

        Return iedit_flg
    End Function

    Private Function kakutei_edit3(ByVal imen As Integer) As Boolean
        Dim jcell_cnt, kcnt As Integer
        Dim kichk As Boolean
        Dim ix, iy, icell_idx, idat_cnt As Integer
        Dim icellpos As Point
        Dim iedit_flg As Boolean = False
        Dim ichk As Boolean

        Dim ipos() As Integer
        Dim icell_pos(3, 81) As System.Drawing.Point

        ReDim ipos(3)

        For iy = 0 To gmax_suu - 1

            ipos(0) = 0

            For ix = 0 To gmax_suu - 1

                If gkakutei_suu(imen, ix, iy) = 0 Then
                    icell_pos(0, ipos(0)).X = ix
                    icell_pos(0, ipos(0)).Y = iy
                    ipos(0) += 1
                End If
            Next

            ichk = kakutei_edit31(imen, enmMoveCourse.eHorizon, ipos(0), icell_pos)
            If ichk Then iedit_flg = True

        Next

        For ix = 0 To gmax_suu - 1

            ipos(1) = 0

            For iy = 0 To gmax_suu - 1

                If gkakutei_suu(imen, ix, iy) = 0 Then
                    icell_pos(1, ipos(1)).X = ix
                    icell_pos(1, ipos(1)).Y = iy
                    ipos(1) += 1

                End If
            Next

            ichk = kakutei_edit31(imen, enmMoveCourse.eVertical, ipos(1), icell_pos)
            If ichk Then iedit_flg = True

        Next

        For icell_idx = 0 To gmax_suu - 1

            ipos(2) = 0

            For idat_cnt = 0 To gmax_suu - 1
                icellpos = gcell_lst(c_cell_lst_seg, icell_idx, idat_cnt)
                If gkakutei_suu(imen, icellpos.X, icellpos.Y) = 0 Then
                    icell_pos(2, ipos(2)).X = icellpos.X
                    icell_pos(2, ipos(2)).Y = icellpos.Y
                    ipos(2) += 1

                End If
            Next

            ichk = kakutei_edit31(imen, enmMoveCourse.eSegment, ipos(2), icell_pos)
            If ichk Then iedit_flg = True
        Next

        If gmensuu <> 0 Then
            kichk = False

            For iy = 0 To gmax_suu - 1

                For ix = 0 To gmax_suu - 1
                    If gkasanari(imen, ix, iy) Then
                        For kcnt = 0 To kcellsuu - 1
                            If kscell_k(kcnt) = imen And kscell_i(kcnt) = ix And kscell_j(kcnt) = iy Then

                                For jcell_cnt = 0 To gmax_suu - 1
                                    If gkakutei_suuji(imen, ix, iy, jcell_cnt) Then
                                        If gkakutei_suuji(ktcell_k(kcnt), ktcell_i(kcnt), ktcell_j(kcnt), jcell_cnt) = False Then
                                            kichk = True
                                            gkakutei_suuji(imen, ix, iy, jcell_cnt) = False
                                            gkakutei_sucnt(imen, ix, iy) -= 1
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If

                Next
            Next
            If kichk Then iedit_flg = True
        End If

        Return iedit_flg
    End Function

    ''' <summary>
    ''' Finds sets of n values that, within one unit, are possible only in the same n open cells,
    ''' and strips every other candidate from those cells. isuu(v, k) lists the cells where value
    ''' index v is possible in unit order, so equal cell sets give equal sequences. Example: values
    ''' 4 and 8 both possible only in cells A and B of a line form a pair, and A and B are reduced
    ''' to {4, 8}.
    ''' </summary>
    Private Function kakutei_edit31(ByVal imen As Integer, ByVal iidx As Integer, ByVal icnt As Integer, ByVal icell_idx As System.Drawing.Point(,)) As Boolean
        Dim sx, sy, sb, sx2 As Integer
        Dim iedit_flg As Boolean = False
        Dim ipos_chk(81) As Integer
        Dim iedit_chk As Integer
        Dim isuu(81, 81) As System.Drawing.Point
        Dim iposblock(81) As Integer
        Dim ichk As Boolean

        For sx = 0 To gmax_suu - 1
            iposblock(sx) = 0
        Next

        For sy = 0 To icnt - 1
            For sx = 0 To gmax_suu - 1
                If gkakutei_suuji(imen, icell_idx(iidx, sy).X, icell_idx(iidx, sy).Y, sx) Then
                    isuu(sx, iposblock(sx)) = icell_idx(iidx, sy)
                    iposblock(sx) += 1
                End If
            Next
        Next

        For sx = 0 To gmax_suu - 1
            ' A value with a single possible cell is left to step 5.
            If iposblock(sx) > 1 Then
                iedit_chk = 0
                For sy = sx + 1 To gmax_suu - 1
                    If iposblock(sx) = iposblock(sy) Then
                        ' ichk True here means the two position lists differ.
                        ichk = False
                        For sb = 0 To iposblock(sx) - 1
                            If isuu(sx, sb) <> isuu(sy, sb) Then
                                ichk = True
                                Exit For
                            End If
                        Next
                        If ichk = False Then
                            If iedit_chk = 0 Then
                                ipos_chk(0) = sx
                                ipos_chk(1) = sy
                                iedit_chk = 2
                            Else
                                ipos_chk(iedit_chk) = sy
                                iedit_chk += 1
                            End If
                        End If
                    End If
                Next
                ' The number of values sharing the cell set must equal the number of cells;
                ' otherwise nothing follows.
                If iposblock(sx) = iedit_chk Then
                    For sy = 0 To iedit_chk - 1
                        For sx2 = 0 To gmax_suu - 1
                            ichk = False
                            For sb = 0 To iedit_chk - 1
                                If sx2 = ipos_chk(sb) Then
                                    ichk = True
                                    Exit For
                                End If
                            Next
                            If ichk = False Then
                                If gkakutei_suuji(imen, isuu(sx, sy).X, isuu(sx, sy).Y, sx2) Then
                                    iedit_flg = True
                                    gkakutei_suuji(imen, isuu(sx, sy).X, isuu(sx, sy).Y, sx2) = False
                                    gkakutei_sucnt(imen, isuu(sx, sy).X, isuu(sx, sy).Y) -= 1
                                End If
                            End If
                        Next
                    Next
                End If

            End If
        Next

        Return iedit_flg
    End Function

    ''' <summary>
    ''' Runs kakutei_edit51 on each line, column and block of one grid and returns as soon as a unit
    ''' places a value, so the step loop restarts at step 1 with that placement. If nothing is
    ''' placed and there are several grids, the linked cells among those still listed in icell_pos
    ''' are pruned against their partners.
    ''' </summary>
    Private Function kakutei_edit5(ByVal imen As Integer) As Boolean
        Dim jcell_cnt, kcnt, icell_cnt As Integer
        Dim kichk As Boolean
        Dim ix, iy, i, icell_idx, idat_cnt As Integer
        Dim icellpos As Point
        Dim iedit_flg As Boolean = False
        Dim ichk As Boolean

        Dim ipos() As Integer
        Dim icell_pos(3, 81) As System.Drawing.Point

        ReDim ipos(3)

        For iy = 0 To gmax_suu - 1

            ipos(0) = 0

            For ix = 0 To gmax_suu - 1

                If gkakutei_suu(imen, ix, iy) = 0 Then
                    icell_pos(0, ipos(0)).X = ix
                    icell_pos(0, ipos(0)).Y = iy
                    ipos(0) += 1
                End If
            Next

            ichk = kakutei_edit51(imen, enmMoveCourse.eHorizon, ipos(0), icell_pos)
            If ichk Then
                iedit_flg = True
                Return iedit_flg
            End If
        Next

        For ix = 0 To gmax_suu - 1

            ipos(1) = 0

            For iy = 0 To gmax_suu - 1

                If gkakutei_suu(imen, ix, iy) = 0 Then
                    icell_pos(1, ipos(1)).X = ix
                    icell_pos(1, ipos(1)).Y = iy
                    ipos(1) += 1

                End If
            Next

            ichk = kakutei_edit51(imen, enmMoveCourse.eVertical, ipos(1), icell_pos)
            If ichk Then
                iedit_flg = True
                Return iedit_flg
            End If


        Next

        For icell_idx = 0 To gmax_suu - 1

            ipos(2) = 0

            For idat_cnt = 0 To gmax_suu - 1
                icellpos = gcell_lst(c_cell_lst_seg, icell_idx, idat_cnt)
                If gkakutei_suu(imen, icellpos.X, icellpos.Y) = 0 Then
                    icell_pos(2, ipos(2)).X = icellpos.X
                    icell_pos(2, ipos(2)).Y = icellpos.Y
                    ipos(2) += 1

                End If
            Next

            ichk = kakutei_edit51(imen, enmMoveCourse.eSegment, ipos(2), icell_pos)
            If ichk Then
                iedit_flg = True
                Return iedit_flg
            End If
        Next

        If gmensuu <> 0 Then
            kichk = False

            For i = 0 To 2
                For icell_cnt = 0 To ipos(i) - 1
                    icellpos = icell_pos(i, icell_cnt)
                    If gkasanari(imen, icellpos.X, icellpos.Y) Then
                        For kcnt = 0 To kcellsuu - 1
                            If kscell_k(kcnt) = imen And kscell_i(kcnt) = icellpos.X And kscell_j(kcnt) = icellpos.Y Then

                                For jcell_cnt = 0 To gmax_suu - 1
                                    If gkakutei_suuji(imen, icellpos.X, icellpos.Y, jcell_cnt) Then
                                        If gkakutei_suuji(ktcell_k(kcnt), ktcell_i(kcnt), ktcell_j(kcnt), jcell_cnt) = False Then
                                            kichk = True
                                            gkakutei_suuji(imen, icellpos.X, icellpos.Y, jcell_cnt) = False
                                            gkakutei_sucnt(imen, icellpos.X, icellpos.Y) -= 1
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If

                Next
            Next
            If kichk Then
                iedit_flg = True
                Return iedit_flg
            End If
        End If

        Return iedit_flg
    End Function
    ''' <summary>
    ''' For each value index i, counts the unit's cells that still allow it, remembering the last
    ''' one in isuu(i). A value possible in exactly one cell must go there: that cell gets
    ''' gkakutei_suu = i + 1 and its candidates shrink to i alone. Example: if 6 is possible only in
    ''' the third listed cell, that cell becomes 6. Values possible nowhere are left for
    ''' keikoku_check.
    ''' </summary>
    Private Function kakutei_edit51(ByVal imen As Integer, ByVal iidx As Integer, ByVal icnt As Integer, ByVal icell_idx As System.Drawing.Point(,)) As Boolean
        Dim iedit_flg As Boolean = False
        Dim i, j As Integer
        Dim ichk(81) As Integer
        Dim isuu(81) As Integer
        Dim icell_pos As System.Drawing.Point

        For i = 0 To gmax_suu - 1
            ichk(i) = 0
            isuu(i) = 0
        Next

        For i = 0 To gmax_suu - 1
            For j = 0 To icnt - 1

                If gkakutei_suuji(imen, icell_idx(iidx, j).X, icell_idx(iidx, j).Y, i) Then
                    isuu(i) = j
                    ichk(i) += 1
                End If
            Next
        Next

        For i = 0 To gmax_suu - 1

            If ichk(i) = 1 Then

                icell_pos = icell_idx(iidx, isuu(i))
                gkakutei_suu(imen, icell_pos.X, icell_pos.Y) = i + 1

                For j = 0 To gmax_suu - 1
                    gkakutei_suuji(imen, icell_pos.X, icell_pos.Y, j) = False
                Next

                gkakutei_suuji(imen, icell_pos.X, icell_pos.Y, i) = True
                gkakutei_sucnt(imen, icell_pos.X, icell_pos.Y) = 1

                iedit_flg = True

            End If
        Next


        Return iedit_flg
    End Function

    ''' <summary>
    ''' Works where lines cross blocks. For each line of fixed iy, then each of fixed ix, the open
    ''' cells are grouped by block, with iseg_suuji(k, v) holding the union of candidates in group k
    ''' and iseg_cnt(k) its cell count. Two deductions follow per group, then linked cells are
    ''' pruned when there are several grids. The result goes back through the function name.
    ''' </summary>
    Private Function kakutei_edit4(ByVal imen As Integer) As Boolean
        Dim ix, i, iy, j, ip, ino2, ino As Integer
        ' Sized from gmax_suu at call time; holds either the block cells off the line or the line
        ' cells outside the block.
        Dim ipos(gmax_suu) As System.Drawing.Point
        Dim ipos_cnt As Integer
        Dim iseg_suuji(9, 81) As Boolean
        Dim iseg_editcount(9) As Integer
        Dim ichk2, iedit_flg As Boolean
        Dim iseg_lst(9, 9) As Integer
        Dim iseg_cnt(9) As Integer
        Dim iseg_no(9) As Integer
        Dim ino_tbl1 As Integer
        Dim kcnt, jcell_cnt As Integer

        ipos_cnt = 0
        iedit_flg = False

        For iy = 0 To gmax_suu - 1

            For ip = 0 To 8
                iseg_cnt(ip) = 0
                For ino2 = 0 To gmax_suu - 1
                    iseg_suuji(ip, ino2) = False
                Next
                iseg_editcount(ip) = 0
            Next

            ino_tbl1 = 0
            For ix = 0 To gmax_suu - 1

                If gkakutei_suu(imen, ix, iy) = 0 Then

                    ' The first open cell starts group 0; later cells join the group with the same
                    ' block number or open a new one.
                    If ino_tbl1 = 0 Then
                        iseg_no(0) = gcellseg_no(ix, iy)
                        iseg_lst(ino_tbl1, iseg_cnt(ino_tbl1)) = ix
                        iseg_cnt(ino_tbl1) = 1

                        For ino2 = 0 To gmax_suu - 1

                            If gkakutei_suuji(imen, ix, iy, ino2) Then

                                iseg_suuji(ino_tbl1, ino2) = True
                            End If
                        Next
                        ino_tbl1 = 1

                    Else
                        ichk2 = False
                        For ino = 0 To ino_tbl1 - 1

                            If gcellseg_no(ix, iy) = iseg_no(ino) Then

                                iseg_lst(ino, iseg_cnt(ino)) = ix
                                iseg_cnt(ino) += 1
                                For ino2 = 0 To gmax_suu - 1
                                    If gkakutei_suuji(imen, ix, iy, ino2) Then

                                        iseg_suuji(ino, ino2) = True
                                    End If
                                Next
                                ichk2 = True
                                Exit For
                            End If
                        Next

                        If ichk2 = False Then
                            iseg_no(ino_tbl1) = gcellseg_no(ix, iy)
                            iseg_lst(ino_tbl1, iseg_cnt(ino_tbl1)) = ix
                            iseg_cnt(ino_tbl1) = 1
                            For ino2 = 0 To gmax_suu - 1
                                If gkakutei_suuji(imen, ix, iy, ino2) Then

                                    iseg_suuji(ino_tbl1, ino2) = True
                                End If
                            Next
                            ino_tbl1 += 1

                        End If

                    End If

                End If

            Next

            ichk2 = False
            For ino = 0 To ino_tbl1 - 1

                For ino2 = 0 To gmax_suu - 1
                    If iseg_suuji(ino, ino2) Then
                        iseg_editcount(ino) += 1
                    End If
                Next

                ' If the group's cells have no more distinct candidates than cells, e.g. two cells
                ' whose candidates together are {3, 5}, those values must sit in these cells, so
                ' they are removed from the rest of the block and the rest of the line.
                If iseg_editcount(ino) <= iseg_cnt(ino) Then
                    ipos_cnt = 0
                    For ip = 0 To gmax_suu - 1
                        ' Block cells lying on other lines.
                        If iy <> gcell_lst(c_cell_lst_seg, iseg_no(ino), ip).Y Then
                            ipos(ipos_cnt) = gcell_lst(c_cell_lst_seg, iseg_no(ino), ip)
                            ipos_cnt += 1
                        End If
                    Next

                    For ip = 0 To ipos_cnt - 1
                        For ino2 = 0 To gmax_suu - 1
                            If iseg_suuji(ino, ino2) Then
                                If gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) Then

                                    ichk2 = True
                                    gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) = False
                                    gkakutei_sucnt(imen, ipos(ip).X, ipos(ip).Y) -= 1
                                End If
                            End If
                        Next
                    Next

                    ipos_cnt = 0
                    For i = 0 To gmax_suu - 1
                        ' Open cells of this line that belong to other blocks.
                        If gkakutei_suu(imen, i, iy) = 0 And iseg_no(ino) <> gcellseg_no(i, iy) Then

                            ipos(ipos_cnt).X = i
                            ipos(ipos_cnt).Y = iy
                            ipos_cnt += 1
                        End If
                    Next

                    For ip = 0 To ipos_cnt - 1
                        For ino2 = 0 To gmax_suu - 1
                            If iseg_suuji(ino, ino2) Then
                                If gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) = True Then

                                    ichk2 = True
                                    gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) = False
                                    gkakutei_sucnt(imen, ipos(ip).X, ipos(ip).Y) -= 1
                                End If
                            End If
                        Next
                    Next

                End If
            Next

            If ichk2 Then iedit_flg = True
            ichk2 = False

            ' Second deduction: a group candidate that no block cell off this line still allows
            ' must lie on this line inside the block, so it leaves the line's open cells in other
            ' blocks. Example: 7 possible in block 4 only on this line, so 7 is removed from the
            ' line's other blocks.
            For ino = 0 To ino_tbl1 - 1

                For ino2 = 0 To gmax_suu - 1
                    If iseg_suuji(ino, ino2) Then

                        ' ichk2 first records whether the value still occurs elsewhere in the
                        ' block, then whether any removal happened.
                        ichk2 = False
                        For ip = 0 To gmax_suu - 1
                            If iy <> gcell_lst(c_cell_lst_seg, iseg_no(ino), ip).Y Then
                                If gkakutei_suuji(imen, gcell_lst(c_cell_lst_seg, iseg_no(ino), ip).X, gcell_lst(c_cell_lst_seg, iseg_no(ino), ip).Y, ino2) Then
                                    ichk2 = True
                                    Exit For
                                End If
                            End If
                        Next

                        If ichk2 = False Then
                            ipos_cnt = 0
                            For i = 0 To gmax_suu - 1
                                If gkakutei_suu(imen, i, iy) = 0 And iseg_no(ino) <> gcellseg_no(i, iy) Then

                                    ipos(ipos_cnt).X = i
                                    ipos(ipos_cnt).Y = iy
                                    ipos_cnt += 1
                                End If
                            Next

                            For ip = 0 To ipos_cnt - 1

                                If gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) Then

                                    ichk2 = True
                                    gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) = False
                                    gkakutei_sucnt(imen, ipos(ip).X, ipos(ip).Y) -= 1
                                End If

                            Next
                            If ichk2 Then iedit_flg = True
                        Else
                            ichk2 = False
                        End If
                    End If

                Next
            Next

            If ichk2 Then iedit_flg = True

        Next

        ' The same two deductions for each line of fixed ix, excluding block cells by X instead of
        ' Y.
        For ix = 0 To gmax_suu - 1

            For ip = 0 To 8
                iseg_cnt(ip) = 0
                For ino2 = 0 To gmax_suu - 1
                    iseg_suuji(ip, ino2) = False
                Next
                iseg_editcount(ip) = 0
            Next

            ino_tbl1 = 0
            For iy = 0 To gmax_suu - 1

                If gkakutei_suu(imen, ix, iy) = 0 Then

                    If ino_tbl1 = 0 Then
                        iseg_no(0) = gcellseg_no(ix, iy)
                        iseg_lst(ino_tbl1, iseg_cnt(ino_tbl1)) = iy
                        iseg_cnt(ino_tbl1) = 1

                        For ino2 = 0 To gmax_suu - 1

                            If gkakutei_suuji(imen, ix, iy, ino2) Then

                                iseg_suuji(ino_tbl1, ino2) = True
                            End If
                        Next
                        ino_tbl1 = 1

                    Else
                        ichk2 = False
                        For ino = 0 To ino_tbl1 - 1

                            If gcellseg_no(ix, iy) = iseg_no(ino) Then

                                iseg_lst(ino, iseg_cnt(ino)) = iy
                                iseg_cnt(ino) += 1
                                For ino2 = 0 To gmax_suu - 1
                                    If gkakutei_suuji(imen, ix, iy, ino2) Then

                                        iseg_suuji(ino, ino2) = True
                                    End If
                                Next
                                ichk2 = True
                                Exit For
                            End If
                        Next

                        If ichk2 = False Then
                            iseg_no(ino_tbl1) = gcellseg_no(ix, iy)
                            iseg_lst(ino_tbl1, iseg_cnt(ino_tbl1)) = iy
                            iseg_cnt(ino_tbl1) = 1
                            For ino2 = 0 To gmax_suu - 1
                                If gkakutei_suuji(imen, ix, iy, ino2) Then

                                    iseg_suuji(ino_tbl1, ino2) = True
                                End If
                            Next
                            ino_tbl1 += 1

                        End If

                    End If

                End If

            Next

            ichk2 = False
            For ino = 0 To ino_tbl1 - 1

                For ino2 = 0 To gmax_suu - 1
                    If iseg_suuji(ino, ino2) Then
                        iseg_editcount(ino) += 1
                    End If
                Next

                If iseg_editcount(ino) <= iseg_cnt(ino) Then
                    ipos_cnt = 0
                    For ip = 0 To gmax_suu - 1
                        If ix <> gcell_lst(c_cell_lst_seg, iseg_no(ino), ip).X Then
                            ipos(ipos_cnt) = gcell_lst(c_cell_lst_seg, iseg_no(ino), ip)
                            ipos_cnt += 1
                        End If
                    Next

                    For ip = 0 To ipos_cnt - 1
                        For ino2 = 0 To gmax_suu - 1
                            If iseg_suuji(ino, ino2) Then
                                If gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) Then

                                    ichk2 = True
                                    gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) = False
                                    gkakutei_sucnt(imen, ipos(ip).X, ipos(ip).Y) -= 1
                                End If
                            End If
                        Next
                    Next

                    ipos_cnt = 0
                    For j = 0 To gmax_suu - 1
                        If gkakutei_suu(imen, ix, j) = 0 And iseg_no(ino) <> gcellseg_no(ix, j) Then

                            ipos(ipos_cnt).X = ix
                            ipos(ipos_cnt).Y = j
                            ipos_cnt += 1
                        End If
                    Next

                    For ip = 0 To ipos_cnt - 1
                        For ino2 = 0 To gmax_suu - 1
                            If iseg_suuji(ino, ino2) Then
                                If gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) = True Then

                                    ichk2 = True
                                    gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) = False
                                    gkakutei_sucnt(imen, ipos(ip).X, ipos(ip).Y) -= 1
                                End If
                            End If
                        Next
                    Next

                End If
            Next

            If ichk2 Then iedit_flg = True
            ichk2 = False

            For ino = 0 To ino_tbl1 - 1

                For ino2 = 0 To gmax_suu - 1
                    If iseg_suuji(ino, ino2) Then

                        ichk2 = False
                        For ip = 0 To gmax_suu - 1
                            If ix <> gcell_lst(c_cell_lst_seg, iseg_no(ino), ip).X Then
                                If gkakutei_suuji(imen, gcell_lst(c_cell_lst_seg, iseg_no(ino), ip).X, gcell_lst(c_cell_lst_seg, iseg_no(ino), ip).Y, ino2) Then
                                    ichk2 = True
                                    Exit For
                                End If
                            End If
                        Next

                        If ichk2 = False Then
                            ipos_cnt = 0
                            For j = 0 To gmax_suu - 1
                                If gkakutei_suu(imen, ix, j) = 0 And iseg_no(ino) <> gcellseg_no(ix, j) Then

                                    ipos(ipos_cnt).X = ix
                                    ipos(ipos_cnt).Y = j
                                    ipos_cnt += 1
                                End If
                            Next

                            For ip = 0 To ipos_cnt - 1

                                If gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) Then

                                    ichk2 = True
                                    gkakutei_suuji(imen, ipos(ip).X, ipos(ip).Y, ino2) = False
                                    gkakutei_sucnt(imen, ipos(ip).X, ipos(ip).Y) -= 1
                                End If

                            Next
                            If ichk2 Then iedit_flg = True
                        Else
                            ichk2 = False
                        End If
                    End If

                Next
            Next

            If ichk2 Then iedit_flg = True

        Next

        ' Linked-cell pruning against partner candidates, as in the other steps.
        If gmensuu <> 0 Then
            ichk2 = False
            For iy = 0 To gmax_suu - 1

                For ix = 0 To gmax_suu - 1
                    If gkasanari(imen, ix, iy) Then
                        For kcnt = 0 To kcellsuu - 1
                            If kscell_k(kcnt) = imen And kscell_i(kcnt) = ix And kscell_j(kcnt) = iy Then

                                For jcell_cnt = 0 To gmax_suu - 1
                                    If gkakutei_suuji(imen, ix, iy, jcell_cnt) Then
                                        If gkakutei_suuji(ktcell_k(kcnt), ktcell_i(kcnt), ktcell_j(kcnt), jcell_cnt) = False Then
                                            ichk2 = True
                                            gkakutei_suuji(imen, ix, iy, jcell_cnt) = False
                                            gkakutei_sucnt(imen, ix, iy) -= 1
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If

                Next
            Next
            If ichk2 Then iedit_flg = True
        End If

        kakutei_edit4 = iedit_flg

    End Function

    Private Function narabekae_proc(ByVal imen As Integer, ByVal icell_lst() As System.Drawing.Point, ByVal icnt As Integer) As System.Drawing.Point()
        Dim y As Integer
        Dim idat_cnt As Integer
        Dim ipos() As Point

        ReDim ipos(9)

        idat_cnt = 0
        For y = icnt To 1 Step -1
            If y = gkakutei_sucnt(imen, icell_lst(y).X, icell_lst(y).Y) Then
                ipos(idat_cnt) = icell_lst(y)
                idat_cnt = 1
            End If
        Next

        Return ipos
    End Function

    ''' <summary>
    ''' True only when no grid has an empty cell and no cell of any grid clashes in its line, column
    ''' or block; juufuku_check_cell_proc also raises gjuufuku for any clash it meets.
    ''' </summary>
    Private Function zen_kaitou_check() As Boolean
        Dim ix, iy, imen As Integer
        Dim ichk As Boolean

        ichk = space_check_proc_all()
        If ichk = False Then
            Return False
        End If

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    ichk = juufuku_check_cell_proc(imen, ix, iy)
                    If ichk Then
                        Return False

                    End If
                Next
            Next
        Next
        Return True

    End Function

    ''' <summary>
    ''' Fixes the entered values as the puzzle. Refuses with a message when any duplicate exists,
    ''' then runs the deduction once to evaluate gwarning even with hints off, and on a
    ''' contradiction asks whether to continue, aborting on anything but Yes. It then copies values
    ''' to linked cells, marks givens as problem cells, enters solving and refreshes hints and
    ''' counts.
    ''' </summary>
    Public Sub Qkakutei_proc()
        Dim ichk As Boolean
        Dim ikakutei_chk As Integer

        ichk = juufuku_check_proc()
        If ichk Then
            MsgBox("数字が重複しています。")
            Exit Sub
        End If

        ikakutei_chk = kakutei_edit_proc()

        If gwarning Then

            ikakutei_chk = MsgBox("ヒント数字に矛盾があります。" & vbCrLf & "続けますか？", MsgBoxStyle.YesNo)

            Select Case ikakutei_chk
                Case MsgBoxResult.Yes
                Case MsgBoxResult.No
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
        End If

        ' The phase changes to solving only after this, because suu_setcell_proc refuses edits to
        ' problem cells once solving.
        status_mondaikakutei_proc()

        gstatus = c_status_now

        suu_keisan_proc()

        zan_suu_count_proc()

    End Sub

    ''' <summary>
    ''' Copies each filled value to its linked cells, then sets every empty cell to unsolved and
    ''' every filled one to problem; the copy comes first so values arriving through links are also
    ''' marked as problem cells.
    ''' </summary>
    Private Sub status_mondaikakutei_proc()
        Dim imen As Integer
        Dim ix As Integer
        Dim iy As Integer

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    If gsuu(imen, ix, iy) Then
                        kasanaricell_set_proc(imen, ix, iy, gsuu(imen, ix, iy))
                    End If
                Next
            Next
        Next

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    If gsuu(imen, ix, iy) = 0 Then
                        gcellstatus(imen, ix, iy) = c_cellstatus_mikakutei
                    Else
                        gcellstatus(imen, ix, iy) = c_cellstatus_mondai
                    End If
                Next
            Next
        Next


    End Sub

    Private Sub zan_suu_count_proc()
        Dim i As Integer

        For i = 0 To gmensuu
            zan1men_suu_count_proc(i)
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds gzan_suu for one grid from scratch: entries 0 to gmax_suu are zeroed, then each
    ''' cell adds one to the entry for its value. Example: a 9-by-9 grid with 30 givens gives
    ''' gzan_suu(grid, 0) = 51.
    ''' </summary>
    Private Sub zan1men_suu_count_proc(ByVal imen As Integer)
        Dim ix, iy As Integer
        For ix = 0 To gmax_suu
            gzan_suu(imen, ix) = 0
        Next
        For ix = 0 To gmax_suu - 1
            For iy = 0 To gmax_suu - 1
                gzan_suu(imen, gsuu(imen, ix, iy)) += 1
            Next
        Next

    End Sub


    ''' <summary>
    ''' True when no grid has an empty cell; space_check_proc has the opposite sense and returns
    ''' True on finding an empty cell.
    ''' </summary>
    Public Function space_check_proc_all() As Boolean
        Dim imen As Integer
        Dim ichk As Boolean

        For imen = 0 To gmensuu
            ichk = space_check_proc(imen)
            If ichk Then Return False
        Next

        Return True

    End Function

    Private Function space_check_proc(ByVal imen As Integer) As Boolean
        Dim ix, iy As Integer
        For ix = 0 To gmax_suu - 1
            For iy = 0 To gmax_suu - 1
                If gsuu(imen, ix, iy) = 0 Then Return True
            Next
        Next
        Return False

    End Function

    ''' <summary>
    ''' Clears all duplicate counters, then checks every filled cell of every grid against its line,
    ''' column and block, counting clashes on both cells; returns True if any clash or flagged
    ''' linked cell was found.
    ''' </summary>
    Public Function juufuku_check_proc() As Boolean
        Dim ix, iy, imen, i As Integer
        Dim ichk As Boolean
        Dim jchk As Boolean = False

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    gjuufuku(imen, ix, iy) = 0
                Next
            Next
        Next

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    If gsuu(imen, ix, iy) Then
                        ichk = juufuku_check_cell_proc(imen, ix, iy)
                        If ichk Then jchk = True
                        ' A filled linked cell is also flagged when its partner on the other grid
                        ' is flagged, and flags its partner when it is flagged itself, so the
                        ' partner is marked even when its grid was checked first.
                        If gkasanari(imen, ix, iy) Then
                            For i = 0 To kcellsuu - 1
                                If kscell_k(i) = imen And kscell_i(i) = ix And kscell_j(i) = iy Then
                                    If gjuufuku(ktcell_k(i), ktcell_i(i), ktcell_j(i)) Then
                                        gjuufuku(imen, ix, iy) += 1
                                        jchk = True
                                    End If
                                    If gjuufuku(imen, ix, iy) Then gjuufuku(ktcell_k(i), ktcell_i(i), ktcell_j(i)) += 1
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        Next

        Return jchk

    End Function

    ''' <summary>
    ''' All three checks run even after one finds a clash, so every clashing cell gets its counter
    ''' raised.
    ''' </summary>
    Private Function juufuku_check_cell_proc(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Boolean
        Dim ichk As Boolean

        juufuku_check_cell_proc = False

        ichk = juufuku_check_proc_tate(imen, ix, iy)
        If ichk Then juufuku_check_cell_proc = True

        ichk = juufuku_check_proc_yoko(imen, ix, iy)
        If ichk Then juufuku_check_cell_proc = True

        ichk = juufuku_check_proc_seg(imen, ix, iy)
        If ichk Then juufuku_check_cell_proc = True

    End Function
    ''' <summary>
    ''' Compares the cell with the other cells sharing its ix; each match has its counter raised and
    ''' the cell itself is raised once if any matched. An empty cell returns False without scanning.
    ''' </summary>
    Private Function juufuku_check_proc_tate(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Boolean
        Dim i, isuu As Integer

        isuu = gsuu(imen, ix, iy)
        juufuku_check_proc_tate = False

        If isuu = 0 Then Return False

        For i = 0 To gmax_suu - 1
            If i <> iy Then
                If gsuu(imen, ix, i) = isuu Then
                    gjuufuku(imen, ix, i) += 1
                    juufuku_check_proc_tate = True
                End If
            End If
        Next

        If juufuku_check_proc_tate Then
            gjuufuku(imen, ix, iy) += 1
        End If
        Return juufuku_check_proc_tate
    End Function

    ''' <summary>
    ''' Same as the ix scan but over the cells sharing iy.
    ''' </summary>
    Private Function juufuku_check_proc_yoko(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Boolean
        Dim i, isuu As Integer

        isuu = gsuu(imen, ix, iy)
        juufuku_check_proc_yoko = False

        If isuu = 0 Then Return False

        For i = 0 To gmax_suu - 1
            If i <> ix Then
                If gsuu(imen, i, iy) = isuu Then
                    gjuufuku(imen, i, iy) += 1
                    juufuku_check_proc_yoko = True
                End If
            End If
        Next

        If juufuku_check_proc_yoko Then
            gjuufuku(imen, ix, iy) += 1
        End If
        Return juufuku_check_proc_yoko

    End Function

    ''' <summary>
    ''' Scans the cell's block but skips cells sharing its ix or iy, which the two line checks
    ''' already cover; counters are raised as in those checks and the result is returned through the
    ''' function name.
    ''' </summary>
    Private Function juufuku_check_proc_seg(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer) As Boolean
        Dim xmin, ymin, xmax, ymax As Integer
        Dim isuu As Integer
        Dim i, j As Integer
        Dim ipos() As Integer
        isuu = gsuu(imen, ix, iy)
        juufuku_check_proc_seg = False

        If isuu = 0 Then Return False

        ReDim ipos(4)
        ' get_cell_seg_range returns {xmin, xmax, ymin, ymax}, hence the index order here.
        ipos = get_cell_seg_range(ix, iy)
        xmin = ipos(0)
        ymin = ipos(2)
        xmax = ipos(1)
        ymax = ipos(3)

        For i = xmin To xmax
            For j = ymin To ymax
                If i <> ix And j <> iy Then
                    If gsuu(imen, i, j) = isuu Then
                        gjuufuku(imen, i, j) += 1
                        juufuku_check_proc_seg = True

                    End If
                End If
            Next
        Next

        If juufuku_check_proc_seg Then
            gjuufuku(imen, ix, iy) += 1
        End If

    End Function

    ''' <summary>
    ''' Returns block bounds {xmin, xmax, ymin, ymax} by rounding each coordinate down to a multiple
    ''' of the block size. Example with gjisuu {3, 3}: cell (5, 7) gives xmin 3, xmax 5, ymin 6,
    ''' ymax 8.
    ''' </summary>
    Public Function get_cell_seg_range(ByVal ix As Integer, ByVal iy As Integer) As Integer()
        Dim xmin, xmax, ymin, ymax As Integer
        Dim ichk(4) As Integer

        If ix = 0 Then
            xmin = 0
        Else
            xmin = Int(ix / gjisuu(0)) * gjisuu(0)
        End If
        xmax = xmin + gjisuu(0) - 1

        If iy = 0 Then
            ymin = 0
        Else
            ymin = Int(iy / gjisuu(1)) * gjisuu(1)
        End If
        ymax = ymin + gjisuu(1) - 1

        ichk(0) = xmin
        ichk(1) = xmax
        ichk(2) = ymin
        ichk(3) = ymax

        Return ichk
    End Function

    ''' <summary>
    ''' Accepts only the three phase constants.
    ''' </summary>
    Public Function check_status(ByVal istatus As Integer) As Boolean

        Select Case istatus
            Case c_status_mondai
            Case c_status_now
            Case c_status_kansei
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Accepts block dimensions only when both are between 3 and 5, so gmax_suu ranges from 9 to
    ''' 25.
    ''' </summary>
    Public Function check_jisuu(ByVal ijisuu() As Integer) As Boolean
        Dim ix As Integer

        For ix = 0 To 2 - 1
            If ijisuu(ix) > 5 Or ijisuu(ix) < 3 Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Valid values run from 0 to Cmen_maxsuu.
    ''' </summary>
    Public Function check_mensuu(ByVal imensuu As Integer) As Boolean
        If imensuu > Cmen_maxsuu Or imensuu < 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Accepts only the four cell status constants.
    ''' </summary>
    Public Function check_cellstatus(ByVal icellstatus As Integer) As Boolean
        Select Case icellstatus
            Case c_cellstatus_kakutei
            Case c_cellstatus_kari
            Case c_cellstatus_mikakutei
            Case c_cellstatus_mondai
            Case Else
                Return False
        End Select
        Return True

    End Function

    ''' <summary>
    ''' Places every cell whose last candidate count is 1 with its gkakutei_suu value through
    ''' suu_set_proc. Filled cells also have a count of 1, but their write is refused as unchanged.
    ''' Counts are not refreshed between writes, so all placements come from one deduction run.
    ''' </summary>
    Public Sub ikkatsu_suuji_haichi_proc()
        Dim imen, ix, iy As Integer

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    If gkakutei_sucnt(imen, ix, iy) = 1 Then
                        suu_set_proc(imen, ix, iy, gkakutei_suu(imen, ix, iy))

                    End If
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Moves every grid by -ipos; the menpos setter passes the clamped negative offset so all grids
    ''' land on non-negative coordinates.
    ''' </summary>
    Private Sub menpos_cyousei_proc(ByVal ipos As Point)
        Dim imen As Integer
        For imen = 0 To gmensuu
            gmen_pos(imen).X -= ipos.X
            gmen_pos(imen).Y -= ipos.Y
        Next


    End Sub

    ''' <summary>
    ''' Builds the overlap link table. Grid im2 overlaps im1 when its position differs by at most
    ''' gjisuu(0) * (gjisuu(1) - 1) in X and gjisuu(1) * (gjisuu(0) - 1) in Y, e.g. 6 and 6 for
    ''' 3-by-3 blocks. A first pass sizes the arrays by summing overlap areas and a second fills
    ''' them; both visit every ordered pair, so each shared cell is linked in both directions.
    ''' </summary>
    Public Sub kasanari_tbl_sakuei_proc()
        Dim ix, iy, imen As Integer
        Dim im1, im2 As Integer
        Dim y_menoffset As Integer
        Dim ipos As System.Drawing.Point
        Dim icellsuu As Integer
        Dim imove1, imove2 As System.Drawing.Point
        Dim ix1, ix2 As Integer
        Dim iy1, iy2 As Integer
        Dim ikakuninsuu As Integer

        ' With a single grid the table is emptied and no links exist.
        If gmensuu = 0 Then
            kcellsuu = 0
            Exit Sub
        End If

        icellsuu = gjisuu(0)
        y_menoffset = gjisuu(1)

        Dim ikakunin_lst1(Cmen_maxsuu) As System.Drawing.Point
        Dim ikakunin_lst2(Cmen_maxsuu) As System.Drawing.Point

        kcellsuu = 0

        For im1 = 0 To gmensuu
            ikakunin_lst1(im1) = menpos(im1)
            ikakunin_lst1(im1).X -= icellsuu * (y_menoffset - 1)
            ikakunin_lst1(im1).Y -= y_menoffset * (icellsuu - 1)
            ikakunin_lst2(im1) = menpos(im1)
            ikakunin_lst2(im1).X += icellsuu * (y_menoffset - 1)
            ikakunin_lst2(im1).Y += y_menoffset * (icellsuu - 1)
            For im2 = 0 To gmensuu
                If im1 <> im2 Then
                    ipos = menpos(im2)
                    If ipos.X >= ikakunin_lst1(im1).X And ipos.X <= ikakunin_lst2(im1).X Then
                        If ipos.Y >= ikakunin_lst1(im1).Y And ipos.Y <= ikakunin_lst2(im1).Y Then
                            ' Overlap area: 9-by-9 grids offset by (6, 6) share (9 - 6) * (9 - 6)
                            ' = 9 cells.
                            kcellsuu += (gmax_suu - Math.Abs(menpos(im2).X - menpos(im1).X)) * (gmax_suu - Math.Abs(menpos(im2).Y - menpos(im1).Y))
                        End If
                    End If

                End If
            Next
        Next

        ReDim kscell_k(kcellsuu)
        ReDim kscell_i(kcellsuu)
        ReDim kscell_j(kcellsuu)
        ReDim ktcell_k(kcellsuu)
        ReDim ktcell_i(kcellsuu)
        ReDim ktcell_j(kcellsuu)

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    gkasanari(imen, ix, iy) = False
                Next
            Next
        Next

        ikakuninsuu = 0
        For im1 = 0 To gmensuu
            For im2 = 0 To gmensuu
                If im1 <> im2 Then
                    ipos = menpos(im2)
                    If ipos.X >= ikakunin_lst1(im1).X And ipos.X <= ikakunin_lst2(im1).X Then
                        If ipos.Y >= ikakunin_lst1(im1).Y And ipos.Y <= ikakunin_lst2(im1).Y Then
                            ' ix1 is the overlap width. The grid further right starts its overlap
                            ' at its own column 0 and the other at column gmax_suu - ix1; e.g. im1
                            ' at X 6 and im2 at X 0 give ix1 = 3, so im1 columns 0 to 2 pair with
                            ' im2 columns 6 to 8. Y is handled the same way.
                            ix1 = gmax_suu - Math.Abs(menpos(im2).X - menpos(im1).X)
                            If menpos(im1).X >= menpos(im2).X Then
                                imove1.X = 0
                                imove2.X = gmax_suu - ix1
                            Else
                                imove1.X = gmax_suu - ix1
                                imove2.X = 0
                            End If
                            iy1 = gmax_suu - Math.Abs(menpos(im2).Y - menpos(im1).Y)
                            If menpos(im1).Y >= menpos(im2).Y Then
                                imove1.Y = 0
                                imove2.Y = gmax_suu - iy1
                            Else
                                imove1.Y = gmax_suu - iy1
                                imove2.Y = 0
                            End If

                            For iy2 = 0 To iy1 - 1
                                For ix2 = 0 To ix1 - 1
                                    kscell_k(ikakuninsuu) = im1
                                    kscell_i(ikakuninsuu) = imove1.X + ix2
                                    kscell_j(ikakuninsuu) = imove1.Y + iy2
                                    ktcell_k(ikakuninsuu) = im2
                                    ktcell_i(ikakuninsuu) = imove2.X + ix2
                                    ktcell_j(ikakuninsuu) = imove2.Y + iy2
                                    ikakuninsuu += 1
                                    ' Only the source side is marked here; the partner is marked
                                    ' when the pair is visited in reverse order.
                                    gkasanari(im1, imove1.X + ix2, imove1.Y + iy2) = True
                                Next
                            Next

                        End If
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Copies a value to every cell linked to the given one through suu_set_proc, so counts,
    ''' duplicates and statuses update; suu_set_proc does not call back here, so copying goes one
    ''' link deep and cannot loop.
    ''' </summary>
    Private Sub kasanaricell_set_proc(ByVal imen As Integer, ByVal ix As Integer, ByVal iy As Integer, ByVal isuu As Integer)
        Dim i As Integer

        For i = 0 To kcellsuu - 1
            If kscell_k(i) = imen And kscell_i(i) = ix And kscell_j(i) = iy Then
                suu_set_proc(ktcell_k(i), ktcell_i(i), ktcell_j(i), isuu)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the block tables for the current gjisuu: each cell's block members in gcellseg_lst,
    ''' its block number in gcellseg_no, and per-block member lists in gcell_lst in visiting order,
    ''' ix outer and iy inner.
    ''' </summary>
    Private Sub keisanyou_cellseg_make()
        Dim ipos As System.Drawing.Point
        Dim ix, iy As Integer
        Dim jx, jy As Integer
        Dim i, ichk As Integer
        Dim icell_no As Integer
        Dim isegno() As Integer
        Dim icellseg() As Integer

        ReDim isegno(81)
        ReDim icellseg(4)

        For i = 0 To gmax_suu - 1
            isegno(i) = 0
        Next

        For ix = 0 To gmax_suu - 1

            For iy = 0 To gmax_suu - 1

                icellseg = get_cell_seg_range(ix, iy)
                ichk = 0

                For jx = icellseg(0) To icellseg(1)
                    ipos.X = jx
                    For jy = icellseg(2) To icellseg(3)
                        ipos.Y = jy
                        gcellseg_lst(ix, iy, ichk) = ipos
                        ichk += 1
                    Next
                Next

                ' Block number = block column + block row * gjisuu(1); a line along ix crosses
                ' gmax_suu / gjisuu(0) = gjisuu(1) blocks, so numbers run from 0 to gmax_suu - 1.
                ' Example with {3, 3}: cell (4, 7) is in block 1 + 2 * 3 = 7.
                icell_no = Int(ix / gjisuu(0)) + Int(iy / gjisuu(1)) * gjisuu(1)
                gcellseg_no(ix, iy) = icell_no
                gcell_lst(c_cell_lst_seg, icell_no, isegno(icell_no)).X = ix
                gcell_lst(c_cell_lst_seg, icell_no, isegno(icell_no)).Y = iy

                isegno(icell_no) += 1

            Next

        Next


    End Sub

    ''' <summary>
    ''' Computes the same block number as gcellseg_no directly from the block dimensions.
    ''' </summary>
    Private Function get_cell_segno(ByVal ix As Integer, ByVal iy As Integer) As Integer

        Dim icellsuu_x As Integer
        Dim icellsuu_y As Integer
        Dim isegno_x As Integer
        Dim isegno_y As Integer

        icellsuu_x = gjisuu(0)
        icellsuu_y = gjisuu(1)

        isegno_x = Int(ix / icellsuu_x)
        isegno_y = Int(iy / icellsuu_y)

        get_cell_segno = isegno_x + isegno_y * icellsuu_y

    End Function

    ''' <summary>
    ''' Sets gwarning when the candidate tables show a contradiction in any grid: a value with no
    ''' possible cell in some line of fixed iy, some line of fixed ix or some block, or a cell with
    ''' no candidates. Stops at the first one found; gwarning is cleared only when every check
    ''' passes.
    ''' </summary>
    Private Sub keikoku_check()
        Dim ix, iy, ip, imen, isuu, iseg As Integer
        Dim ichk As Boolean = False
        Dim ipos As System.Drawing.Point

        'eHorizon
        For imen = 0 To gmensuu
            ' Here ix is the fixed iy coordinate and ip walks along ix.
            For ix = 0 To gmax_suu - 1
                For isuu = 0 To gmax_suu - 1
                    ichk = False
                    For ip = 0 To gmax_suu - 1
                        If gkakutei_suuji(imen, ip, ix, isuu) Then
                            ichk = True
                            Exit For
                        End If
                    Next
                    If ichk = False Then
                        gwarning = True
                        Exit Sub
                    End If
                Next
            Next
        Next


        'eVertical
        For imen = 0 To gmensuu
            ' Here iy is the fixed ix coordinate and ip walks along iy.
            For iy = 0 To gmax_suu - 1
                For isuu = 0 To gmax_suu - 1
                    ichk = False
                    For ip = 0 To gmax_suu - 1
                        If gkakutei_suuji(imen, iy, ip, isuu) Then
                            ichk = True
                            Exit For
                        End If
                    Next
                    If ichk = False Then
                        gwarning = True
                        Exit Sub
                    End If
                Next
            Next
        Next

        'eSegment
        For imen = 0 To gmensuu
            For iseg = 0 To gmax_suu - 1
                For isuu = 0 To gmax_suu - 1
                    ichk = False
                    For ip = 0 To gmax_suu - 1
                        ipos = gcell_lst(c_cell_lst_seg, iseg, ip)
                        If gkakutei_suuji(imen, ipos.X, ipos.Y, isuu) Then
                            ichk = True
                            Exit For
                        End If

                    Next
                    If ichk = False Then
                        gwarning = True
                        Exit Sub
                    End If
                Next
            Next
        Next

        For imen = 0 To gmensuu
            For ix = 0 To gmax_suu - 1
                For iy = 0 To gmax_suu - 1
                    ' Filled cells keep a count of 1, so only open cells can trigger this.
                    If gkakutei_sucnt(imen, ix, iy) = 0 Then
                        ichk = True
                        gwarning = True
                        Exit Sub
                    End If
                Next
            Next
        Next


        gwarning = False

    End Sub
End Class
