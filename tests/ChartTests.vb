''' <summary>
''' Drives the time chart as a user does on the two-input AND board. It opens the chart from the
''' editor's menu, types ranges into input rows, and checks the graph values, the drawn image, the
''' replay on the board and the wave file written for port output. Rows are found by their position
''' in Panel1, which holds the inputs first and the output last, matching graphs.
''' </summary>
Public Class ChartTests
    Inherits FormTest

    ''' <summary>
    ''' グラフ出力 on the board of two inputs, an AND and an output.
    ''' </summary>
    Private Shared Function Chart(ByVal ef As EditorForm) As TimeChart2
        ef.タイムチャートToolStripMenuItem.PerformClick()
        ' Exactly one chart must be open, since Single throws otherwise.
        Return Application.OpenForms.OfType(Of TimeChart2)().Single()
    End Function

    ''' <summary>
    ''' Sets steps a to b of input row n as the user does: the two boxes, H, L or 反転, and 適用.
    ''' </summary>
    Private Shared Sub Edit(ByVal t As TimeChart2, ByVal n As Integer, ByVal a As Integer, ByVal b As Integer, ByVal mode As String)
        ' Row n of the panel matches graphs(n); its first box is the start and its second the end,
        ' in the order SetGraphs added them.
        Dim row As Control = t.Panel1.Controls(n)
        Dim boxes() As NumberedNumericTextBox = row.Controls.OfType(Of NumberedNumericTextBox)().ToArray()
        boxes(0).Text = a
        boxes(1).Text = b
        row.Controls.OfType(Of NumberedRadioButton)().Single(Function(r) r.Text = mode).Checked = True
        row.Controls.OfType(Of NumberedButton)().Single().PerformClick()
    End Sub

    Private Shared Function Steps(ByVal g As DrawingGraph) As Integer()
        ' Lists the steps whose value is high, for instance 50 through 99.
        Return Enumerable.Range(0, 256).Where(Function(i) g.value(i)).ToArray()
    End Function

    <Fact> Sub SimulationFillsTheOutputFromTheInputs()
        Dim t As TimeChart2 = Chart(AndBoard())
        Assert.Equal(3, t.graphs.Length)
        Assert.Equal({"Input-0（入力）", "Input-1（入力）", "Output-0（出力）"}, t.graphs.Select(Function(g) g.GetText()))
        Edit(t, 0, 0, 99, "H")
        Edit(t, 1, 50, 149, "H")
        t.Button1.PerformClick()
        ' Input 0 is high on 0..99 and input 1 on 50..149, so the AND is high only on their
        ' overlap: fifty steps starting at 50.
        Assert.Equal(Enumerable.Range(50, 50), Steps(t.graphs(2)))
    End Sub

    <Fact> Sub TheLastStepIsDrawnInsideTheChart()
        Dim t As TimeChart2 = Chart(AndBoard())
        Edit(t, 0, 255, 255, "H")
        Dim drawn As Bitmap = t.Panel1.Controls(0).Controls.OfType(Of NumberedPBox)().Single().Image
        ' A high at step 255 alone must still reach the last pixel column of the picture box, near
        ' its top.
        Assert.Equal(Color.Black.ToArgb(), drawn.GetPixel(drawn.Width - 1, drawn.Height * 0.2).ToArgb())
    End Sub

    <Fact> Sub RowEditsSetARangeAndInvertPartOfIt()
        Dim t As TimeChart2 = Chart(AndBoard())
        Edit(t, 0, 10, 20, "H")
        ' The bounds come reversed; inverting 15..30 over a high 10..20 leaves 10..14 high, clears
        ' 15..20 and raises 21..30.
        Edit(t, 0, 30, 15, "反転")
        Assert.Equal(Enumerable.Range(10, 5).Concat(Enumerable.Range(21, 10)), Steps(t.graphs(0)))
        ' L over 10..14, again given in reverse, leaves only 21..30.
        Edit(t, 0, 14, 10, "L")
        Assert.Equal(Enumerable.Range(21, 10), Steps(t.graphs(0)))
    End Sub

    <Fact> Sub AnimationPlaysTheInputsOnTheBoardAndEndBringsTheChartBack()
        Dim ef As EditorForm = AndBoard()
        Dim t As TimeChart2 = Chart(ef)
        Edit(t, 0, 250, 255, "H")
        Edit(t, 1, 200, 255, "H")
        t.Button2.PerformClick()
        Assert.False(t.Visible)
        ' Both inputs are high at step 255, so the output the replay leaves on the board is high.
        Dim out As DrawingSoshi = t.graphs(2).soshi
        Assert.True(ef.SimulationField.connection(out.Tanshi(16)).GetValue)    'step 255
        Dim bar As AnimationBarForm = Application.OpenForms.OfType(Of AnimationBarForm)().Single()
        ' Button3 of the bar ends the replay and shows the chart again.
        bar.Button3.PerformClick()
        Assert.True(t.Visible)
    End Sub

    <Fact> Sub PauseStopsAPlayAtTheStepReached()
        Dim t As TimeChart2 = Chart(AndBoard())
        t.Button2.PerformClick()
        Dim bar As AnimationBarForm = Application.OpenForms.OfType(Of AnimationBarForm)().Single()
        Assert.Equal("再生", bar.Button1.Text)
        bar.BeginInvoke(Sub() bar.Button1.PerformClick())      'the click on 一時停止, taken during the play
        bar.Button1.PerformClick()
        Assert.Equal("再生", bar.Button1.Text)
        ' pos is private, so it is read by reflection; a value within 1..255 means the play
        ' stopped partway.
        Assert.InRange(CInt(GetType(AnimationBarForm).GetField("pos", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(bar)), 1, 255)
    End Sub

    <Fact> Sub PortOutputWritesTheWaveAndTheMarkerFollowsIt()
        Dim t As TimeChart2 = Chart(AndBoard())
        Edit(t, 0, 0, 99, "H")
        Edit(t, 1, 50, 149, "H")
        t.Button1.PerformClick()
        t.Button3.PerformClick()
        Dim bs As BitSelect = Application.OpenForms.OfType(Of BitSelect)().Single()
        ' The message box shown during writing is answered OK, so the click can return.
        WhenOpen("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.OK)
        bs.Button1.PerformClick()
        Dim wav() As Byte = IO.File.ReadAllBytes(IO.Path.Combine(My.Application.Info.DirectoryPath, "Wave", "out.wav"))
        Assert.Equal("RIFFWAVEfmt data", Text.Encoding.ASCII.GetString(wav, 0, 4) & Text.Encoding.ASCII.GetString(wav, 8, 8) & Text.Encoding.ASCII.GetString(wav, 36, 4))
        ' The sample rate at offset 24 and the byte rate at 28 are equal, as 8000, because each
        ' sample is one byte on one channel.
        Assert.Equal({8000, 8000}, {BitConverter.ToInt32(wav, 24), BitConverter.ToInt32(wav, 28)})
        Assert.Equal({1, 1, 8}, {BitConverter.ToInt16(wav, 22), BitConverter.ToInt16(wav, 32), BitConverter.ToInt16(wav, 34)})
        ' 122881 is 256 steps of 480 bytes (122880) plus one more byte.
        Assert.Equal(122881, BitConverter.ToInt32(wav, 40))
        ' Step 60 has all three high: 3 + 32 + 16 + 8, plus 64 for an odd count, is 123, which is
        ' 1101 1110 from the lowest bit: 255, 255, 0, 0 for a 1 and 127 four times for a 0.
        Dim expected As New List(Of Byte)
        For Each bit As Char In "11011110"
            expected.AddRange(If(bit = "1"c, {255, 255, 0, 0}, {127, 127, 127, 127}).Select(Function(v) CByte(v)))
        Next
        expected.AddRange(Enumerable.Repeat(CByte(127), 16))
        ' Each step takes ten frames of 48 bytes, so step 60's first frame begins at byte 44 +
        ' 28800.
        Assert.Equal(expected, wav.Skip(44 + 60 * 10 * 48).Take(48))
        Assert.True(t.LocateDrawer.Enabled)
        Threading.Thread.Sleep(300)
        ' After 300 ms the sound is still playing, so the position has left the start but not
        ' reached the end.
        Assert.InRange(bs.GetPosition(), 2, 254)
        bs.StopSound()
    End Sub

    ''' <summary>
    ''' WaveConverter's other builders, each run after one that leaves its cursor at the end.
    ''' </summary>
    <Fact> Sub EachWaveBuilderFillsItsSamplesFromTheStart()
        Dim w As New WaveConverter()
        w.SetOutputData(1)
        Dim pattern As New List(Of Byte)     'the byte 1, lowest bit first, 32 samples
        pattern.AddRange({255, 255, 0, 0})
        pattern.AddRange(Enumerable.Repeat(CByte(127), 28))
        w.ConvertWaveFile2(New Byte(9) {})
        w.MakeOutputWave()
        ' The first 32 samples after the 44-byte header hold the byte 1 once.
        Assert.Equal(pattern, IO.File.ReadAllBytes(w.GetOutWavePath()).Skip(44).Take(32))
        w.ConvertWaveFile(New Byte(9) {})
        Dim samples() As Byte = w.MakeLongOutputWave()
        ' The long wave holds 5,200,000 samples.
        Assert.Equal(5200000, samples.Length)
        ' The last repetition: the byte ten times, then five mid-level samples.
        Dim last As List(Of Byte) = Enumerable.Repeat(pattern, 10).SelectMany(Function(b) b).ToList()
        last.AddRange(Enumerable.Repeat(CByte(127), 5))
        ' The long wave also begins with the pattern at sample 0, not after samples left by the
        ' earlier builder.
        Assert.Equal(pattern, samples.Take(32))
        Assert.Equal(last, samples.Skip(5200000 - 325))
    End Sub
End Class
