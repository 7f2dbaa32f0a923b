' Runs a circuit editor on a 128×128 dot grid. Mouse events on PictureBox are converted to dots by
' GetDrawingPoint and dispatched on Mode, which decides whether a click lays wire, places an
' element, deletes, edits text, copies, cuts or pastes a rectangle, or toggles an input during
' simulation. Edits go through df, which owns the grid and the image DImage. Cursor previews are
' drawn straight onto the screen through g and erased by redrawing DImage. Buttons and menus
' mainly set Mode, and two-click operations keep their first dot in StartPoint between clicks.
Imports System.Reflection

Public Class EditorForm
    'シミュレーションすべき素子が格納されているFieldクラスを受け取ります。
    Public SimulationField As Field

    ''' <summary>
    ''' Event controller shared with SimulationField. Its read result is checked after a simulation
    ''' step to warn about a circuit that may not settle. シミュレーション and タイムチャート replace it with a new
    ''' instance.
    ''' </summary>
    Public ea As New EventAllow
    '開始点
    Private StartPoint As Point
    Private bMode As Byte
    ''' <summary>
    ''' Setting Mode also updates the preview in pSoshiLabel, but only for DSTR and the copy, cut,
    ''' paste and delete modes. Other values leave the label as it is, so the element buttons set
    ''' their own picture after assigning Mode.
    ''' </summary>
    Property Mode() As Byte
        Get
            Return bMode
        End Get
        Set(ByVal value As Byte)
            bMode = value
            '画像を定める
            Select Case bMode
                ' Loads the pen picture from the Image folder beside the running assembly.
                ' Image.FromFile throws if that file is absent.
                Case DSTR
                    pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/PEN.GIF")
                ' The label image is cleared and Refresh repaints the label at once, so the word
                ' is drawn over an empty label. The text goes straight to the screen through
                ' CreateGraphics and is not stored in Image.
                Case COPY1
                    Dim cg As Graphics = pSoshiLabel.CreateGraphics
                    pSoshiLabel.Image = Nothing
                    pSoshiLabel.Refresh()
                    cg.DrawString("COPY", New Font("Arial", 15), Brushes.Black, 0, 0)
                Case CUT1
                    Dim cg As Graphics = pSoshiLabel.CreateGraphics
                    pSoshiLabel.Image = Nothing
                    pSoshiLabel.Refresh()
                    cg.DrawString("CUT", New Font("Arial", 15), Brushes.Black, 0, 0)
                Case PAST
                    Dim cg As Graphics = pSoshiLabel.CreateGraphics
                    pSoshiLabel.Image = Nothing
                    pSoshiLabel.Refresh()
                    cg.DrawString("PASTE", New Font("Arial", 15), Brushes.Black, 0, 0)
                Case DEL1
                    Dim cg As Graphics = pSoshiLabel.CreateGraphics
                    pSoshiLabel.Image = Nothing
                    pSoshiLabel.Refresh()
                    cg.DrawString("DELETE", New Font("Arial", 15), Brushes.Black, 0, 0)
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Mode values: 0 and 1 are the two clicks of wiring and 50 places a junction. 100–112 are
    ''' element kinds passed unchanged to df.AddSoshi, and SIN is also compared with guisoshi.
    ''' 150–181 cover deletion and clipboard steps, 201–203 cover text and simulation, and 255
    ''' blocks mouse input while a file command runs.
    ''' </summary>
    Private Const DSTR As Byte = 0      '開始時の押し状態のボタンを定める
    Private Const DEND As Byte = 1      '導線配置後の押し状態のボタンを定める
    Private Const DKB As Byte = 50      '交点配置時の押し状態のボタンを定める
    Private Const SIN As Byte = 100
    Private Const SOUT As Byte = 101
    Private Const SAND As Byte = 102
    Private Const SOR As Byte = 103
    Private Const SNAN As Byte = 104
    Private Const SNOR As Byte = 105
    Private Const SNOT As Byte = 106
    Private Const SJKN As Byte = 107
    Private Const SJKP As Byte = 108
    Private Const SDFN As Byte = 109
    Private Const SDFP As Byte = 110
    Private Const STFN As Byte = 111
    Private Const STFP As Byte = 112
    Private Const REMV As Byte = 150   '削除モード(内)時の押し状態のボタンを定める
    ''' <summary>
    ''' Each 1/2 pair is the first and second click of a rectangle selection. The first click moves
    ''' Mode from the 1 value to the 2 value, and the second click acts on the rectangle.
    ''' </summary>
    Private Const COPY1 As Byte = 175
    Private Const COPY2 As Byte = 176
    Private Const CUT1 As Byte = 177
    Private Const CUT2 As Byte = 178
    Private Const DEL1 As Byte = 180
    Private Const DEL2 As Byte = 181
    Private Const PAST As Byte = 179
    Private Const STXT As Byte = 201    '文字列変更モード時の押し状態のボタンを定める
    Private Const SIMU As Byte = 202    '接続チェックモード(外)時の押し状態のボタンを定める
    Private Const SIMU2 As Byte = 203    '接続チェックモード(内)時の押し状態のボタンを定める
    Private Const WAIT As Byte = 255    '待機ボタンを定める(処理中はモードが常にこの値)

    '一時的なものへのモード変更処理を許可するモードが指す値を定める
    '↓処理が終了するとモードはstartへ移行させます。また後にstartにすることを前提とし、開始時は in-start
    '   あるいは、モードに関わらず、実行可能であると想定された処理を実行する。
    '↓挿入する場合、保存しているモードへ移行(保存するモードはつねに一つ)(処理が終了するとモードは起点へ移行されます)
    '(↑ただし、処理中は処理中モードになっているか常に存在しているcopy,cut,deleteについては順次処理し、改めて保存モードへ移行します)

    Private img As Bitmap
    ''' <summary>
    ''' Holds the dot grid Dots, the placed elements Soshis and the rendered image DImage. Every
    ''' edit made by this form goes through it.
    ''' </summary>
    Public df As DrawingField
    Public sf As Field
    ''' <summary>
    ''' Last dot at which a pen cursor was drawn. MouseMove does nothing while the pointer stays
    ''' inside that dot.
    ''' </summary>
    Private bp As Point
    ''' <summary>
    ''' Button currently shown pressed (DarkGray). Each mode button first restores it to ButtonColor
    ''' and then takes its place.
    ''' </summary>
    Private bModeButton As Button
    Private ButtonColor As Color
    ''' <summary>
    ''' Screen graphics of PictureBox, used only for passing previews. These vanish as soon as
    ''' DImage is drawn over them.
    ''' </summary>
    Private g As Drawing.Graphics
    ''' <summary>
    ''' gpen is the pen picture. gpen2 is the same picture turned 180 degrees, and DrawPen shows it
    ''' in delete mode.
    ''' </summary>
    Private gpen As Image
    Private gpen2 As Image
    ''' <summary>
    ''' Set while a deletion loop runs, so a second deletion request that arrives meanwhile is
    ''' ignored.
    ''' </summary>
    Private rmv As Boolean
    ''' <summary>
    ''' Start at 0 and return to 0 on 新規作成, which gives the names Input-0, Input-1 and so on. 開く
    ''' does not change them.
    ''' </summary>
    Private icount As Byte      '入力素子の名前の続き番号用
    Private ocount As Byte      '出力素子の名前の続き番号用
    ''' <summary>
    ''' Empty or Nothing means the document has no file yet, and then 上書き保存 falls through to
    ''' 名前を付けて保存.
    ''' </summary>
    Private path As String      '編集中のファイルパスを代入
    '***クリップボード***
    Private cpData As DrawingField.SaveData '内容
    Private cpImage As Image                 '画像
    Private s As DrawingField.SaveData


    ''' <summary>
    ''' Sets up the canvas. A 1280×1280 bitmap gives 10 pixels per dot for the 128×128 grid that
    ''' GetDrawingPoint clamps to, and df draws into it.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bModeButton = Button6
        ButtonColor = Button6.BackColor
        img = New Bitmap(1280, 1280)
        ' The empty PictureBox is painted into the bitmap first, so df starts from the control's
        ' background.
        PictureBox.DrawToBitmap(img, PictureBox.ClientRectangle)
        df = New DrawingField(img, PictureBox)
        PictureBox.Image = df.DImage

        g = PictureBox.CreateGraphics
        Mode = DSTR
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/PEN.GIF")
        bModeButton.BackColor = Color.DarkGray

        ' Called directly so the scroll bars fit the panel before any resize happens.
        Panel1_SizeChanged(Nothing, Nothing)
        '静的図画像読み込み
        gpen = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/PEN.GIF")
        ' img is reused here for the rotated pen copy. df was handed the earlier bitmap.
        img = DirectCast(Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/PEN.GIF"), Bitmap)
        img.RotateFlip(RotateFlipType.Rotate180FlipNone)
        gpen2 = img
    End Sub

    ''' <summary>
    ''' Each click acts on the dot under the pointer according to Mode. Unless a branch exits early,
    ''' it ends by redrawing DImage and showing it.
    ''' </summary>
    Private Sub PictureBox_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox.MouseClick
        Select Case Mode
            Case DSTR   '開始時の押し状態のボタンであった場合
                ' First wiring click: the dot is remembered and marked. The second click, in DEND,
                ' lays the wire from it.
                StartPoint = GetDrawingPoint(e.Location)
                df.MarkStartPoint(StartPoint, True)
                Mode = DEND
            Case COPY1, CUT1, DEL1
                ' First corner of a copy, cut or delete rectangle. Unlike wiring, no mark is set,
                ' and MouseMove draws the rubber band from this dot.
                StartPoint = GetDrawingPoint(e.Location)
                If Mode = COPY1 Then
                    Mode = COPY2
                ElseIf Mode = CUT1 Then
                    Mode = CUT2
                Else
                    Mode = DEL2
                End If
            Case DEND   '導線配置後の押し状態のボタンであった場合
                df.MarkStartPoint(Nothing, False)               '開始マークを外す

                Dim s As Point = GetDrawingPoint(e.Location)  '終了座標を取得
                ' Wiring starts from the stored start dot. The loop below tests df.LastDot, so it
                ' depends on each ConnectTo call moving df.LastDot. It stops when LastDot reaches
                ' s or when ConnectTo returns False.
                df.LastDot = df.Dots(StartPoint.X, StartPoint.Y)

                'Dotsの状態を更新
                Dim DiX As SByte
                Dim DiY As SByte
                ' Each step moves at most one dot on each axis, so the wire runs diagonally until
                ' one axis matches and then runs straight. From (2,2) to (5,3) the steps reach
                ' (3,3) by (1,1), then (4,3) and (5,3) by (1,0). The differences fit in SByte
                ' because both points lie in 0–127.
                While New Point(df.LastDot.X, df.LastDot.Y) <> s
                    DiX = s.X - df.LastDot.X
                    DiY = s.Y - df.LastDot.Y

                    If DiX > 0 Then
                        DiX = 1
                    ElseIf DiX < 0 Then
                        DiX = -1
                    Else
                        DiX = 0
                    End If

                    If DiY > 0 Then
                        DiY = 1
                    ElseIf DiY < 0 Then
                        DiY = -1
                    Else
                        DiY = 0
                    End If

                    ' A refused step leaves the wire at the dot it reached, and the links already
                    ' made stay in place.
                    If Not df.LastDot.ConnectTo(DiX, DiY) Then Exit While
                End While

                Mode = DSTR

            Case COPY2, CUT2
                df.MarkStartPoint(Nothing, False)               '開始マークを外す

                Dim s As Point = GetDrawingPoint(e.Location)  '終了座標を取得

                '開始座標=sp
                '終了座標=e.Location
                Dim rsp As Point
                Dim rep As Point

                ' Orders the corners so that rsp is top-left and rep is bottom-right, whichever
                ' way the user dragged. Both corners are inclusive dot coordinates.
                If s.X > StartPoint.X Then
                    rsp.X = StartPoint.X
                    rep.X = s.X
                Else
                    rsp.X = s.X
                    rep.X = StartPoint.X
                End If
                If s.Y > StartPoint.Y Then
                    rsp.Y = StartPoint.Y
                    rep.Y = s.Y
                Else
                    rsp.Y = s.Y
                    rep.Y = StartPoint.Y
                End If

                'rspからrep...で囲まれる四角の範囲をセーブデータに転送
                cpData = df.GetSaveData(rsp.X, rsp.Y, rep.X, rep.Y)

                ' The block is rendered once here so the paste preview can draw it on every move.
                ' After this branch Mode becomes PAST, so the next click pastes.
                cpImage = df.DrawSaveData(cpData)

                'モードに応じた命令
                If Mode = CUT2 Then
                    ' Cut copies first and then clears the same inclusive rectangle. Any element
                    ' covering one of its dots is removed, and all wire links of each dot are cut.
                    If Not rmv Then
                        'rsp.X≦m≦rep.X
                        'rsp.Y≦n≦rep.Y
                        '削除範囲[m,n] を定める
                        rmv = True
                        PictureBox.Cursor = Cursors.WaitCursor
                        ' Both loops are inclusive, so two clicks on the same dot act on that
                        ' single dot.
                        For m As Integer = rsp.X To rep.X
                            For n As Integer = rsp.Y To rep.Y
                                '[m,n]に半田ごて素子があれば
                                Dim nowp As New Point(m, n)
                                If df.Dots(nowp.X, nowp.Y).isUnderSoshi Then
                                    '削除する
                                    df.KillSoshi(df.Dots(nowp.X, nowp.Y).soshinum)
                                End If
                                '各方向に対し
                                For vx As SByte = -1 To 1
                                    ' vx and vy each run from -1 to 1, so DisconnectTo receives
                                    ' all eight neighbour directions plus (0,0).
                                    For vy As SByte = -1 To 1
                                        '削除を指定
                                        df.Dots(nowp.X, nowp.Y).DisconnectTo(vx, vy)
                                    Next
                                Next
                                PictureBox.Cursor = Cursors.Cross
                            Next
                        Next
                        rmv = False
                    End If
                End If

                'モード遷移
                Mode = PAST

            Case DEL2
                Dim s As Point = GetDrawingPoint(e.Location)  '終了座標を取得

                '開始座標=sp
                '終了座標=e.Location
                Dim rsp As Point
                Dim rep As Point

                If s.X > StartPoint.X Then
                    rsp.X = StartPoint.X
                    rep.X = s.X
                Else
                    rsp.X = s.X
                    rep.X = StartPoint.X
                End If
                If s.Y > StartPoint.Y Then
                    rsp.Y = StartPoint.Y
                    rep.Y = s.Y
                Else
                    rsp.Y = s.Y
                    rep.Y = StartPoint.Y
                End If

                If Not rmv Then
                    rmv = True
                    PictureBox.Cursor = Cursors.WaitCursor

                    ' Delete removes only the inside of the drawn box: a span over one dot loses
                    ' its border dots. For example, (2,2)–(6,6) clears (3,3)–(5,5), while a span
                    ' of 0 or 1 is used as drawn.
                    If rep.X - rsp.X > 1 Then
                        rsp.X += 1
                        rep.X -= 1
                    End If
                    If rep.Y - rsp.Y > 1 Then
                        rsp.Y += 1
                        rep.Y -= 1
                    End If

                    For m As Integer = rsp.X To rep.X
                        For n As Integer = rsp.Y To rep.Y
                            '[m,n]に半田ごて素子があれば
                            Dim nowp As New Point(m, n)
                            If df.Dots(nowp.X, nowp.Y).isUnderSoshi Then
                                '削除する
                                df.KillSoshi(df.Dots(nowp.X, nowp.Y).soshinum)
                            End If
                            '各方向に対し
                            For vx As SByte = -1 To 1
                                For vy As SByte = -1 To 1
                                    '削除を指定
                                    df.Dots(nowp.X, nowp.Y).DisconnectTo(vx, vy)
                                Next
                            Next
                            PictureBox.Cursor = Cursors.Cross
                        Next
                        rmv = False
                    Next
                End If

                'モード遷移
                Mode = DSTR


            '###交点###
            Case DKB    '交点配置モードである場合
                ' Junction mode: the clicked dot is made a junction. Mode stays DKB, so further
                ' clicks place more junctions.
                df.Dots(GetDrawingPoint(e.Location).X, GetDrawingPoint(e.Location).Y).SetKouten()
                '交点を作成して終了

            '###削除###
            Case REMV   '削除である場合
                ' Single-dot deletion: if an element covers the dot, the whole element is removed.
                ' Otherwise every wire link of that dot is cut.
                If Not rmv Then
                    rmv = True
                    PictureBox.Cursor = Cursors.WaitCursor
                    Dim p As Point = GetDrawingPoint(e.Location)
                    '指定素子が存在するなら
                    If df.Dots(p.X, p.Y).isUnderSoshi Then
                        '素子の削除を指定
                        df.KillSoshi(df.Dots(p.X, p.Y).soshinum)
                        rmv = False
                        PictureBox.Cursor = Cursors.Cross
                        'このサブでは画像表示処理は実行されない
                    Else
                        '各方向に対し[X,Y]++とする
                        For vx As SByte = -1 To 1
                            For vy As SByte = -1 To 1
                                '削除を指定
                                df.Dots(p.X, p.Y).DisconnectTo(vx, vy)
                            Next
                        Next
                        rmv = False
                        PictureBox.Cursor = Cursors.Cross
                    End If
                End If

            '###文字列変更###
            Case STXT
                '文字変更ボタン
                'クリックされたドットにソシが下にある場合
                Dim p As Point = GetDrawingPoint(e.Location)
                ' Text editing applies only on an element. The dialog opens with the element's
                ' current Text, and the new text is written back only when OK is chosen.
                If df.Dots(p.X, p.Y).isUnderSoshi Then
                    'ソシの文字列編集フォームを開く
                    Dim s As New SoshiTextDialog(df.Soshis(df.Dots(p.X, p.Y).soshinum).Text)
                    If s.ShowDialog = Windows.Forms.DialogResult.OK Then
                        df.Soshis(df.Dots(p.X, p.Y).soshinum).Text = s.TextBox1.Text
                    End If
                End If
                'dfに存在していればその文字列を表示し
                '  変更( dfに書き込み)

            '###接続チェック(外)###
            Case SIMU   '接続チェックモード(外)だった場合
                ' Simulation click: counters are reset, and an input element under the dot has its
                ' connection value inverted. The whole field is then drawn with its live values.
                SimulationField.ResetCount()
                Dim p As Point = GetDrawingPoint(e.Location)
                If df.Dots(p.X, p.Y).isUnderSoshi And df.Soshis(df.Dots(p.X, p.Y).soshinum).guisoshi = SIN Then
                    'クリックされたドット下に入力素子があった場合、連結端子(配列の末端)に該当する入力端子
                    SimulationField.connection(df.Soshis(df.Dots(p.X, p.Y).soshinum).Tanshi(16)).SetValue(Not SimulationField.connection(df.Soshis(df.Dots(p.X, p.Y).soshinum).Tanshi(16)).GetValue)
                End If
                '無限ループ検出
                If Not ea.read() Then
                    MsgBox("この回路は安定状態にならない可能性があります。" + vbCrLf + "回路を組みなおしてください。", MsgBoxStyle.Critical, "エラー")
                End If
                df.Draw(SimulationField)
                ' Leaving here skips the common df.Draw(Nothing) below, which would redraw without
                ' the simulation values.
                Exit Sub
            Case SIMU2
                'tickイベントにより行われる

            '#####貼り付け#####
            Case PAST
                ' The clipboard block is centred on the clicked dot: with cpData 10 wide and 6
                ' high, a click at (40,30) pastes at (35,27). Mode stays PAST, so each later click
                ' pastes another copy.
                df.Paste(cpData, CInt(GetDrawingPoint(e.Location).X - cpData.Width / 2), CInt(GetDrawingPoint(e.Location).Y - cpData.Height / 2))
                df.Draw(Nothing)
                PictureBox.Image = df.DImage

            ' WAIT ignores clicks and skips the redraw while a file command holds the form.
            Case WAIT
                Exit Sub

            '###素子配置###
            Case Else
                ' Any other Mode is taken as an element kind. Only SIN and SOUT get generated
                ' names, and all other kinds get an empty string.
                Dim name As String = ""
                Select Case Mode
                    Case SIN    '入力素子であるなら
                        name = "Input-" & icount
                        icount += 1
                    Case SOUT
                        name = "Output-" & ocount
                        ocount += 1
                End Select
                df.AddSoshi(Mode, GetDrawingPoint(e.Location), name)
        End Select

        '共通処理
        df.Draw(Nothing)
        PictureBox.Image = df.DImage

    End Sub

    ''' <summary>
    ''' Draws the preview for the current Mode. The screen is first restored from DImage, so the
    ''' previous preview disappears.
    ''' </summary>
    Private Sub PictureBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox.MouseMove
        '####素子カーソル描画####
        Dim p As Point = GetDrawingPoint(e.Location)

        Dim so As DrawingSoshi
        '（カーソル上に半田ごて素子なら）
        If df.Dots(p.X, p.Y).isUnderSoshi Then so = df.Soshis(df.Dots(p.X, p.Y).soshinum)
        '前回の座標と異なっていたら
        If p <> bp Then
            ' In SIMU the screen is not restored, so the drawn simulation state is not overwritten
            ' on each move.
            If Mode <> SIMU Then
                '今のお絵描きイメージを表示
                g.DrawImage(df.DImage, 0, 0)
            End If
            '共通処理
            Select Case Mode
                Case DSTR, DEND, DKB
                    '描く
                    DrawPen(GetDrawingPoint(e.Location), True)
                    ' bp is updated only in these pen modes. In other modes p usually differs from
                    ' the old bp, so their preview is redrawn on nearly every move.
                    bp = GetDrawingPoint(e.Location)
                Case STXT
                    '描く
                    DrawPen(GetDrawingPoint(e.Location), True)
                    bp = GetDrawingPoint(e.Location)
                Case REMV
                    ' Moving with the left button held deletes along the path, using the same rule
                    ' as a REMV click.
                    DrawPen(GetDrawingPoint(e.Location), False)
                    'マウスを押していたら
                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        '指定素子が存在するなら
                        Dim p2 As Point = GetDrawingPoint(e.Location)
                        If df.Dots(p2.X, p2.Y).isUnderSoshi Then
                            '素子の削除を指定
                            df.KillSoshi(df.Dots(p2.X, p2.Y).soshinum)
                            'このサブでは画像表示処理は実行されない
                        Else
                            '各方向に対し
                            For vx As SByte = -1 To 1
                                For vy As SByte = -1 To 1
                                    '削除を指定
                                    df.Dots(p2.X, p2.Y).DisconnectTo(vx, vy)
                                Next
                            Next
                            df.Draw(Nothing)
                        End If
                        'この処理の場合は、画像の書き換え
                        'の処理の下に表示処理をすることにでき
                        'る点に注意

                    End If

                Case SIN, SOUT
                    Dim p2 As Point = GetDrawingPoint(e.Location)
                    ' Offsets the element picture from the pointer dot: inputs and outputs move up
                    ' 1 dot and other elements move up 3, all 4 dots to the left.
                    p2.X = p2.X - 4
                    p2.Y = p2.Y - 1
                    DrawSoshi(p2, Mode)
                Case SIMU, SIMU2
                    'なにもしない 
                Case PAST
                    ' Shows cpImage centred on the pointer, matching where a click in PAST would
                    ' paste.
                    DrawCpData(GetDrawingPoint(e.Location))
                Case COPY1, CUT1, DEL1
                    'なにもしない 
                Case COPY2, CUT2
                    ' Rubber band from StartPoint to the pointer dot. Delete mode draws the same
                    ' box crossed out.
                    DrawCpRect(GetDrawingPoint(e.Location))
                Case DEL2
                    DrawDelRect(GetDrawingPoint(e.Location))
                Case WAIT
                    Exit Sub
                Case Else
                    Dim p2 As Point = GetDrawingPoint(e.Location)
                    p2.X = p2.X - 4
                    p2.Y = p2.Y - 3
                    DrawSoshi(p2, Mode)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Maps a pixel on PictureBox to a dot in 0–127. Dividing by 10 and subtracting 0.5 before
    ''' rounding to Integer centres dot n at pixel 10n+5. For example, x=37 gives 3.2 (dot 3) and
    ''' x=54 gives 4.9 (dot 5).
    ''' </summary>
    Public Function GetDrawingPoint(ByVal ClickPoint As Point) As Point
        Dim X As Integer = ClickPoint.X / 10 - 0.5  '座標をX軸・Y軸に分け、ドット平面の座標位置に変換
        Dim Y As Integer = ClickPoint.Y / 10 - 0.5  'ドット平面の座標位置より、該当座標に描く

        ' Points off the grid are clamped, so a pixel past 1280 or a negative one still lands on
        ' an edge dot.
        If X > 127 Then X = 127 Else If X < 0 Then X = 0
        If Y > 127 Then Y = 127 Else If Y < 0 Then Y = 0

        Return New Point(X, Y)
    End Function


    ''' <summary>
    ''' Draws the pen cursor with its top-left at pixel (10X+4, 10Y-51). Dot (3,8), for example, is
    ''' drawn at (34,29).
    ''' </summary>
    Public Sub DrawPen(ByVal p As Point, Optional ByVal di As Boolean = True)

        '表示位置に合わせる
        p.X = (p.X * 10) + 4
        p.Y = (p.Y * 10) - 51

        ' The turned picture gpen2 is used when di is False, as in REMV mode.
        g.DrawImage(If(di, gpen, gpen2), p)
    End Sub

    ''' <summary>
    ''' Does nothing until something has been copied or cut. The top-left of the preview is the
    ''' pointer dot minus half the block, times 10 pixels. The halves round the same way as the
    ''' paste in MouseClick.
    ''' </summary>
    Public Sub DrawCpData(ByVal p As Point)
        If cpImage Is Nothing Then Exit Sub
        p.X = p.X - cpData.Width / 2
        p.Y = p.Y - cpData.Height / 2
        p.X = p.X * 10
        p.Y = p.Y * 10
        g.DrawImage(cpImage, p)
    End Sub

    ''' <summary>
    ''' Rubber band for copy and cut between StartPoint and p, drawn through dot centres at 10n+5.
    ''' </summary>
    Public Sub DrawCpRect(ByVal p As Point)
        Dim rsp As Point
        Dim rep As Point

        If p.X > StartPoint.X Then
            rsp.X = StartPoint.X
            rep.X = p.X
        Else
            rsp.X = p.X
            rep.X = StartPoint.X
        End If
        If p.Y > StartPoint.Y Then
            rsp.Y = StartPoint.Y
            rep.Y = p.Y
        Else
            rsp.Y = p.Y
            rep.Y = StartPoint.Y
        End If

        Dim pen As New Pen(Color.Red, 2)

        ' Example: StartPoint (2,3) and p (5,1) give rsp (2,1) and rep (5,3). The rectangle then
        ' sits at (25,15) and is 30 by 20 pixels.
        g.DrawRectangle(pen, New Drawing.Rectangle((rsp.X * 10) + 5, (rsp.Y * 10) + 5, (rep.X - rsp.X) * 10, (rep.Y - rsp.Y) * 10))
        pen.Dispose()

    End Sub

    ''' <summary>
    ''' Same rubber band as DrawCpRect, with both diagonals added so the box appears crossed out for
    ''' deletion.
    ''' </summary>
    Public Sub DrawDelRect(ByVal p As Point)
        Dim rsp As Point
        Dim rep As Point

        If p.X > StartPoint.X Then
            rsp.X = StartPoint.X
            rep.X = p.X
        Else
            rsp.X = p.X
            rep.X = StartPoint.X
        End If
        If p.Y > StartPoint.Y Then
            rsp.Y = StartPoint.Y
            rep.Y = p.Y
        Else
            rsp.Y = p.Y
            rep.Y = StartPoint.Y
        End If

        Dim pen As New Pen(Color.Red, 2)

        g.DrawRectangle(pen, New Drawing.Rectangle((rsp.X * 10) + 5, (rsp.Y * 10) + 5, (rep.X - rsp.X) * 10, (rep.Y - rsp.Y) * 10))
        g.DrawLine(pen, (rsp.X * 10) + 5, (rsp.Y * 10) + 5, (rep.X * 10) + 5, (rep.Y * 10) + 5)
        g.DrawLine(pen, (rsp.X * 10) + 5, (rep.Y * 10) + 5, (rep.X * 10) + 5, (rsp.Y * 10) + 5)
        pen.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the element preview using whatever picture pSoshiLabel currently holds, at 10 pixels
    ''' per dot plus a small offset.
    ''' </summary>
    Public Sub DrawSoshi(ByVal p As Point, ByVal soshinum As Byte)
        '表示位置に合わせる
        p.X = p.X * 10 + 4
        p.Y = p.Y * 10 + 2

        g.DrawImage(pSoshiLabel.Image, p)
    End Sub

    '***スクロールバーアクション***

    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        ' Scrolling is done by shifting the picture box up or left inside Panel1 by the bar value.
        PictureBox.Location = New Point(PictureBox.Location.X, -VScrollBar1.Value)
    End Sub

    Private Sub HScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        PictureBox.Location = New Point(-HScrollBar1.Value, PictureBox.Location.Y)
    End Sub

    ''' <summary>
    ''' A scroll bar is enabled only when the picture box is larger than the panel along that axis.
    ''' Otherwise the box is moved back to position 0 on that axis.
    ''' </summary>
    Private Sub Panel1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.SizeChanged
        '幅
        If Panel1.Width > PictureBox.Width Then
            'パネルがボックスより大きければスクロールバーはいらない
            HScrollBar1.Enabled = False
            PictureBox.Location = New Point(0, PictureBox.Location.Y)
        Else
            '有効化
            HScrollBar1.Enabled = True
            ' Maximum is set to the part of the box that does not fit in the panel.
            HScrollBar1.Maximum = PictureBox.Width - Panel1.Width
        End If
        '高さ
        If Panel1.Height > PictureBox.Height Then
            'パネルがボックスより大きければスクロールバーはいらない
            VScrollBar1.Enabled = False
            PictureBox.Location = New Point(PictureBox.Location.X, 0)
        Else
            '有効化
            VScrollBar1.Enabled = True
            VScrollBar1.Maximum = PictureBox.Height - Panel1.Height
        End If
    End Sub

    '***モードシフト用のボタン動作***

    '導線配置ボタンをクリックされたとき
    Private Sub 導線配置ボタンをクリック(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        '現在モードを DSTR へ破棄遷移し、前回モードボタンを離す
        Mode = DSTR
        ' Each mode button follows the same steps: set Mode and the preview picture, then move the
        ' pressed look from the previous button to this one. It also clears any start mark, so a
        ' half-drawn wire is dropped.
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/PEN.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    '交点配置ボタンをクリックされたとき
    Private Sub 交点分岐ボタンをクリック(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = DKB
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/PEN.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray


        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    '入力配置ボタンをクリックされたとき
    Private Sub 入力配置ボタンをクリック(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SIN
        ' Input placement: the click handler names each new element Input-n from icount.
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/IN.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    '出力配置ボタンをクリックされたとき
    Private Sub 出力配置ボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SOUT
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/OUT.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray
    End Sub

    'アンド配置ボタンをクリックされたとき
    Private Sub アンド配置ボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SAND
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/AND.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'ナンド配置ボタンをクリックされたとき
    Private Sub ナンド配置ボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SNAN
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/NAND.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'オア配置ボタンをクリックされたとき
    Private Sub オア配置ボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SOR
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/OR.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'ノア配置ボタンをクリックされたとき
    Private Sub ノア配置ボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SNOR
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/NOR.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'ノット配置ボタンをクリックされたとき
    Private Sub ノット配置ボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SNOT
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/NOT.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'JKFFPE配置ボタンをクリックされたとき
    Private Sub JKFFPE配置ボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SJKP
        ' The JK, D and T buttons come in two variants each, and each variant has its own Mode
        ' value and picture. The ne pictures go with SJKN, SDFN and STFN.
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/JKFF.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'JKFFNEボタンをクリックされたとき
    Private Sub JKFFNEボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SJKN
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/JKFFne.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray


        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'DFFPEボタンをクリックされたとき
    Private Sub DFFPEボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SDFP
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/DFF.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray


        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'DFFNEボタンをクリックされたとき
    Private Sub DFFNEボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = SDFN
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/DFFne.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'TFFPEボタンをクリックされたとき
    Private Sub TFFPEボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = STFP
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/TFF.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray


        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    'TFFNEボタンをクリックされたとき
    Private Sub TFFNEボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = STFN
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/TFFne.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray


        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    '消去ボタンをクリックされたとき
    Private Sub 消去ボタン(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        '現在モードを破棄遷移し、前回モードボタンを離す
        Mode = REMV
        pSoshiLabel.Image = Image.FromFile(IO.Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) + "/Image/KESHI.GIF")
        bModeButton.BackColor = ButtonColor

        bModeButton = sender

        '現在のモードボタンを押す
        sender.BackColor = Color.DarkGray

        'マークされていた開始点のマークを外す
        df.MarkStartPoint(Nothing, False)
    End Sub

    '新規作成
    Private Sub 新規作成NToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 新規作成NToolStripMenuItem.Click
        '保存先パスを削除
        path = ""
        'df内データを削除し描画をリセット
        df.Reset()
        ' Clears the document together with path and the name counters. The next save therefore
        ' asks for a file, and names restart at Input-0 and Output-0.
        df.Draw(Nothing)
        '素子のカウント初期化
        icount = 0
        ocount = 0
        'PictureBoxの書き換え
        PictureBox.Image = df.DImage
    End Sub
    '現在置かれている素子の状態を表示する
    Private Sub バグチェックCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Debug overlay drawn into df.DImage: a red square on every dot under an element and a
        ' filled square coloured from Dnum on every wire dot. For Dnum 7, 7 Mod 5 = 2 gives 150,
        ' and 7 Mod 3 = 1 gives red 150 and green 7, so the colour is FromArgb(150, 7, 150).
        Dim green As Integer
        Dim blue As Integer
        Dim red As Integer

        ' The overlay is drawn into df.DImage itself, so it stays visible until the next df.Draw
        ' replaces the image. n walks X and m walks Y over the whole grid.
        Dim g As Drawing.Graphics = Graphics.FromImage(df.DImage)

        For n As Byte = 0 To 127
            For m As Byte = 0 To 127
                If df.Dots(n, m).isUnderSoshi Then
                    g.DrawRectangle(Pens.Red, n * 10 + 3, m * 10 + 3, 4, 4)
                End If
                '導線存在点なら
                If df.Dots(n, m).Dnum > 0 Then
                    '導線番号から赤緑青の色を決定
                    Select Case df.Dots(n, m).Dnum Mod 5
                        Case 0
                            blue = 50
                        Case 1
                            blue = 100
                        Case 2
                            blue = 150
                        Case 3
                            blue = 200
                        Case 4
                            blue = 250
                    End Select
                    Select Case df.Dots(n, m).Dnum Mod 3
                        Case 0
                            red = blue
                            green = blue
                            blue = df.Dots(n, m).Dnum Mod 260
                        Case 1
                            red = blue
                            green = df.Dots(n, m).Dnum Mod 260
                        Case 2
                            red = df.Dots(n, m).Dnum Mod 260
                            green = blue
                    End Select

                    Dim c As Color = Color.FromArgb(red, green, blue)
                    Dim b As Brush = New SolidBrush(c)
                    g.FillRectangle(b, n * 10 + 3, m * 10 + 3, 4, 4)
                    b.Dispose()

                End If

            Next
        Next
        g.Dispose()
        ' Makes PictureBox repaint from the changed image.
        PictureBox.Invalidate()
    End Sub

    '現在の状態を再生成
    Private Sub 接続チェックToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 接続チェックToolStripMenuItem.Click
        ' Runs df.Setsuzoku and then draws the overlay, so the Dnum colours show the state it
        ' leaves.
        df.Setsuzoku()
        バグチェックCToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    'シミュレータを初期化する
    Private Sub シミュレーションSToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles シミュレーションSToolStripMenuItem.Click
        'シミュレータを初期化
        ea = New EventAllow
        ' Only creates the objects. In this form the circuit is put into a Field by SetToField in
        ' 画面 and タイムチャート.
        SimulationField = New Field(ea)

    End Sub
    Private Sub タイムチャートToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles タイムチャートToolStripMenuItem.Click
        ' Time-chart mode: canvas clicks and moves do nothing in SIMU2. A new simulation is built
        ' and handed to a TimeChart2 window.
        Mode = SIMU2
        ea = New EventAllow
        SimulationField = New Field(ea)

        '入力素子と出力素子を取出し
        Dim io As DrawingSoshi(,) = df.SetToField(SimulationField)

        'チャート表示
        Dim [IN]() As DrawingSoshi
        Dim OU() As DrawingSoshi
        ' io(0, j) holds input elements and io(1, j) holds output elements, each row ending at the
        ' first Nothing. j is reset to 0 between the two counts.
        Dim InCount As Byte
        Dim OuCount As Byte
        Dim j As Byte
        '入力素子カウント
        While Not io(0, j) Is Nothing
            InCount += 1
            j += 1
        End While
        j = 0
        '出力素子カウント
        While Not io(1, j) Is Nothing
            OuCount += 1
            j += 1
        End While
        '素子配列作成
        If InCount > 0 Then
            ' A kind with no elements is passed to SetGraphs as Nothing rather than as an empty
            ' array.
            ReDim [IN](InCount - 1)
            For j = 0 To InCount - 1
                [IN](j) = io(0, j)
            Next
        Else
            [IN] = Nothing
        End If
        If OuCount > 0 Then
            ReDim OU(OuCount - 1)
            For j = 0 To OuCount - 1
                OU(j) = io(1, j)
            Next
        Else
            OU = Nothing
        End If

        'フォーム作成 
        Dim t As New TimeChart2

        ' The window is shown before it receives its graphs and field. ef gives it a reference
        ' back to this form.
        t.Show()
        t.SetGraphs([IN], OU)
        t.SetField(SimulationField, ea)
        t.ef = Me

    End Sub

    '***ボタン対応モード変更***
    Public Sub SetMode(ByVal mode As Byte)
        ' Lets code outside this form change Mode through the same setter, so the label preview
        ' updates as it does for a menu choice.
        Me.Mode = mode
    End Sub
    '文字列変更ボタン
    Private Sub テキスト変更ボタン_Click(sender As System.Object, e As System.EventArgs) Handles テキスト変更ボタン.Click
        ' Text mode clears the preview picture. MouseMove still shows the pen cursor in STXT.
        Mode = STXT
        pSoshiLabel.Image = Nothing

        bModeButton.BackColor = ButtonColor
        bModeButton = sender
        sender.BackColor = Color.DarkGray

        df.MarkStartPoint(Nothing, False)
    End Sub


    Private Sub 画面ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 画面ToolStripMenuItem.Click
        'シミュレーション状態へ移行
        Mode = SIMU

        'シミュレータを仮想回路に設定
        SimulationField = New Field(ea)
        ' A new Field is built on ea each time this runs. Enable is called only after the field
        ' holds the circuit and its values are reset.
        df.SetToField(SimulationField)

        '素子内の状態の初期化
        SimulationField.ResetValue(False)

        'シミュレータを起動
        ea.Enable(SimulationField)
        ' A False read is reported as a circuit that may not settle, and the field is still drawn
        ' afterwards.
        If Not ea.read() Then
            MsgBox("この回路は安定状態にならない可能性があります。" + vbCrLf + "回路を組みなおしてください。", MsgBoxStyle.Critical, "エラー")
        End If
        '描画
        df.Draw(SimulationField)

        PictureBox.Image = df.DImage

    End Sub

    Private Sub 上書き保存SToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 上書き保存SToolStripMenuItem.Click
        ' WAIT blocks canvas clicks and moves while the save runs. Mode ends at DSTR whatever mode
        ' was active before.
        Mode = WAIT

        ' Without a known path, saving is handed to 名前を付けて保存, which sets Mode itself.
        If String.IsNullOrEmpty(path) Then
            名前を付けて保存AToolStripMenuItem_Click(sender, e)
        Else
            'ドキュメントの全体領域のセーブデータを取得
            Dim s As DrawingField.SaveData = df.GetSaveData(0, 0, 127, 127)
            'パスに書き込み
            df.SaveToBinary(s, path, Nothing)

            'タイトル欄にパスを
            Text = "Editor2 - " & path
        End If

        Mode = DSTR

    End Sub

    '開く
    Private Sub 開くOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 開くOToolStripMenuItem.Click
        Mode = WAIT

        '[ファイルを開く]ダイアログボックスを表示
        Dim ofd As New OpenFileDialog()

        If df Is Nothing Then
            MsgBox("hahahahaha")
        End If

        'タイトルを設定
        ofd.Title = "開く"
        '[ファイルの種類]に表示される選択肢を指定　
        ofd.Filter = _
            "RSVファイル|*.rsv;*.RSV"

        'ダイアログを表示
        If ofd.ShowDialog() = DialogResult.OK Then
            ' The whole 0–127 area is cleared before loading at offset (0,0), so the file replaces
            ' the document rather than merging with it.
            df.Replase(0, 0, 127, 127)
            df.LoadData(ofd.FileName, 0, 0)
            df.Draw(Nothing)
            PictureBox.Image = df.DImage

            ' The opened file becomes the target of later 上書き保存 commands.
            path = ofd.FileName

            Text = "Editor2 - " & path

        End If
        'ダイアログを破棄
        ofd.Dispose()
        Mode = DSTR
    End Sub


    Private Sub 名前を付けて保存AToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 名前を付けて保存AToolStripMenuItem.Click
        ' The document is captured before the dialog opens. On cancel nothing is written and path
        ' stays unchanged.
        Mode = WAIT
        'ドキュメントの全体領域のセーブデータを取得
        Dim s As DrawingField.SaveData = df.GetSaveData(0, 0, 127, 127)

        ''名前を付けて保存方式ファイル 
        Dim sfd As New SaveFileDialog()
        sfd.Title = "名前を付けて保存"
        sfd.Filter = _
            "RSVファイル|*.rsv;*.RSV"

        If sfd.ShowDialog() = DialogResult.OK Then
            'パスに書き込み
            df.SaveToBinary(s, sfd.FileName, Nothing)

            path = sfd.FileName

            Text = "Editor2 - " & path

        End If

        Mode = DSTR
    End Sub

    '印刷
    Private Sub 印刷PToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 印刷PToolStripMenuItem.Click

        ' Under Mono, the print dialog's OK and the print preview each leave their own controller on
        ' the document (.NET's do not), so the print starts again from the standard one.
        PrintDocument1.PrintController = New Printing.StandardPrintController()
        'PrintDialog1のドキュメントとしてPrintDocument1を設定
        PrintDialog1.Document = PrintDocument1

        'ダイアログを表示し、OKなら印刷する
        If PrintDialog1.ShowDialog() = DialogResult.OK Then PrintDocument1.Print()

    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' Prints PictureBox.Image at the page origin. HasMorePages is left False, so only one page
        ' is printed.
        e.Graphics.DrawImage(PictureBox.Image, 0, 0)

    End Sub

    Private Sub 印刷プレビューVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 印刷プレビューVToolStripMenuItem.Click

        ' Under Mono, the preview keeps a controller that the print dialog left on the document (see
        ' 印刷), and prints to the printer through it; the standard one is replaced by the preview.
        PrintDocument1.PrintController = New Printing.StandardPrintController()
        PrintPreviewDialog1.Document = PrintDocument1

        PrintPreviewDialog1.ShowDialog()

    End Sub

    Private Sub 終了XToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了XToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub 貼り付けPToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 貼り付けPToolStripMenuItem.Click
        ' Paste uses the block from the last copy or cut, and each following canvas click inserts
        ' one copy.
        Mode = PAST
    End Sub

    Private Sub コピーCToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles コピーCToolStripMenuItem.Click
        ' The edit menu items only set the first-step Mode. The work happens on the following
        ' canvas clicks.
        Mode = COPY1
    End Sub

    Private Sub 切り取りTToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 切り取りTToolStripMenuItem.Click
        Mode = CUT1
    End Sub

    Private Sub 削除ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 削除ToolStripMenuItem.Click
        Mode = DEL1
    End Sub

    Private Sub MenuStrip1_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub
End Class
