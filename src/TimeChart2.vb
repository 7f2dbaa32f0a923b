''' <summary>
''' Builds a time chart of 256 steps, with one row for each circuit input and output, where the user
''' shapes input waveforms, simulates them into the output rows, replays them on the editor board or
''' sends them to a port. SetGraphs must run first. It fills the parallel arrays graphs, pboxes,
''' starts, ends and modes, all indexed by row with inputs before outputs, and each numbered control
''' carries that row index back to the shared handlers. SetField must also run before the simulation
''' button, which drives the stored Field and EventAllow step by step. DrawGraphs repaints every row
''' after each change, and LocateDrawer moves the marker while BitSelect plays.
''' </summary>
Public Class TimeChart2
    Public ef As EditorForm
    Friend graphs() As DrawingGraph    '入力、出力の順のグラフ
    ''' <summary>
    ''' One picture box per row, in the same order as graphs.
    ''' </summary>
    Private pboxes() As NumberedPBox
    Private starts() As NumberedNumericTextBox  '範囲の始め
    Private ends() As NumberedNumericTextBox    '範囲の終わり
    Private modes(,) As NumberedRadioButton     'H、L、反転
    Private sf As Field
    Private ea As EventAllow
    Private bs As BitSelect     'ポート出力中のフォーム
    ''' <summary>
    ''' Height of each row panel: row i sits at y = i * 70, so the third row starts at 140.
    ''' </summary>
    Const RowHeight As Integer = 70

    '入力素子、出力素子ごとに一行ずつグラフを作ります。どちらもNothingになりえます。
    Public Sub SetGraphs(ByVal [IN]() As DrawingSoshi, ByVal OU() As DrawingSoshi)
        Dim soshis As New List(Of DrawingSoshi)
        If [IN] IsNot Nothing Then soshis.AddRange([IN])
        If OU IsNot Nothing Then soshis.AddRange(OU)
        Dim n As Integer = soshis.Count
        ' All arrays share one index per row, and ReDim with n - 1 gives empty arrays when there
        ' are no elements. For output rows, starts, ends and modes stay Nothing, so only input
        ' rows get an 適用 button that reads them.
        ReDim graphs(n - 1), pboxes(n - 1), starts(n - 1), ends(n - 1), modes(n - 1, 2)
        For i As Integer = 0 To n - 1
            graphs(i) = New DrawingGraph(soshis(i))
            Dim row As New Panel
            row.Location = New Point(0, i * RowHeight)
            row.Size = New Size(Panel1.ClientSize.Width - 20, RowHeight)
            Dim lb As New Label
            lb.Text = graphs(i).GetText()
            lb.Location = New Point(3, 3)
            lb.AutoSize = True
            row.Controls.Add(lb)
            ' The row number i travels in each numbered control, so one handler can tell which row
            ' was clicked.
            pboxes(i) = New NumberedPBox(i)
            pboxes(i).Location = New Point(200, 3)
            pboxes(i).Size = New Size(512, RowHeight - 10)
            pboxes(i).BackColor = Color.White
            row.Controls.Add(pboxes(i))
            If graphs(i).IsInput Then
                starts(i) = New NumberedNumericTextBox(i)
                starts(i).Location = New Point(3, 22)
                ends(i) = New NumberedNumericTextBox(i)
                ends(i).Location = New Point(38, 22)
                Dim bt As New NumberedButton(i)
                bt.Text = "適用"
                bt.Location = New Point(73, 20)
                bt.Size = New Size(50, 23)
                AddHandler bt.Click, AddressOf 適用ボタン_Click
                row.Controls.AddRange(New Control() {starts(i), ends(i), bt})
                Dim texts() As String = {"H", "L", "反転"}
                For j As Integer = 0 To 2
                    modes(i, j) = New NumberedRadioButton(i)
                    modes(i, j).Text = texts(j)
                    ' The radio buttons sit 45 pixels apart, at x = 3, 48 and 93.
                    modes(i, j).Location = New Point(3 + j * 45, 46)
                    row.Controls.Add(modes(i, j))
                    ' Each button is raised above the controls added to the row before it.
                    modes(i, j).BringToFront()
                Next
                ' H is the default mode, so 適用 without another choice sets the range high.
                modes(i, 0).Checked = True
            End If
            Panel1.Controls.Add(row)
        Next
        DrawGraphs()
    End Sub

    ''' <summary>
    ''' Must be called before Button1 or Button2, both of which use the stored Field and EventAllow.
    ''' </summary>
    Public Sub SetField(ByVal sf As Field, ByVal ea As EventAllow)
        Me.sf = sf
        Me.ea = ea
    End Sub

    '全てのグラフを描き直します。locが0以上ならその位置に赤線を引きます。
    Private Sub DrawGraphs(Optional ByVal loc As Integer = -1)
        For i As Integer = 0 To graphs.Length - 1
            ' Each graph's image is rebuilt at its picture box's size and replaces the old one.
            pboxes(i).Image = graphs(i).Draw(pboxes(i).Width, pboxes(i).Height, loc)
        Next
    End Sub

    '入力グラフの指定範囲をH、Lにするか反転します。
    Private Sub 適用ボタン_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' sender is read late-bound; number is the row index the button was built with.
        Dim n As Byte = sender.number
        If modes(n, 2).Checked Then
            ' The bounds go in as text, and DrawingGraph takes them in either order, so 30 and 15
            ' invert steps 15 to 30.
            graphs(n).SwitchValue(starts(n).Text, ends(n).Text)
        Else
            ' The last argument is True for H and False for L.
            graphs(n).SetValue(starts(n).Text, ends(n).Text, modes(n, 0).Checked)
        End If
        DrawGraphs()
    End Sub

    '256ステップをシミュレートし、出力のグラフに書き込みます。
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim stable As Boolean = True
        ProgressBar1.Value = 0
        ' The field is reset once, before step 0, so elements that hold state carry it from one
        ' step to the next.
        sf.ResetValue(False)
        For pos As Integer = 0 To 255
            For Each dgr As DrawingGraph In graphs
                ' Each input row's value at this step is written to its element's connection
                ' before the field is evaluated.
                If dgr.IsInput Then sf.connection(dgr.soshi.Tanshi(16)).SetValue(dgr.value(pos))
            Next
            sf.ResetCount()
            ea.Enable(sf)
            '再帰上限で打ち切られた場合
            If Not ea.read() Then stable = False
            ea.Disable()
            For Each dgr As DrawingGraph In graphs
                ' Output rows are overwritten only after the step has been evaluated.
                If Not dgr.IsInput Then dgr.value(pos) = sf.connection(dgr.soshi.Tanshi(16)).GetValue
            Next
            ProgressBar1.PerformStep()
        Next
        DrawGraphs()
        ProgressBar1.Value = 0
        ' Any unstable step among the 256 gives a single warning, shown after the graphs are
        ' drawn.
        If Not stable Then
            MsgBox("この回路は安定状態にならない可能性があります。" + vbCrLf + "回路を組みなおしてください。", MsgBoxStyle.Critical, "エラー")
        End If
    End Sub

    'エディタの盤面で入力を再生します。
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The chart hides and hands itself to the bar form along with the shared field, so that
        ' form can show it again.
        Hide()
        Dim ab As New AnimationBarForm(graphs, sf, ea, ef, Me)
        ab.Show()
    End Sub

    'ポートへ出力します。
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        bs = New BitSelect
        ' BitSelect gets the current graphs, including the outputs from the last simulation, and a
        ' reference to this form.
        bs.d = graphs
        bs.tc = Me
        bs.SetComboBox()
        ' bs is kept in a field so LocateDrawer_Tick can ask it for the play position.
        bs.Show()
    End Sub

    '再生位置に赤線を合わせ、終わりに達したら音を止めます。
    Private Sub LocateDrawer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocateDrawer.Tick
        ' Being a Byte, the position keeps the marker within steps 0 to 255; reaching 255 stops
        ' both the timer and the sound.
        Dim loc As Byte = bs.GetPosition()
        DrawGraphs(loc)
        If loc >= 255 Then
            LocateDrawer.Stop()
            bs.StopSound()
        End If
    End Sub
End Class
