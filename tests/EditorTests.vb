''' <summary>
''' Exercises the editor through its buttons, menus and board clicks. It covers wiring dot by dot,
''' crossings and net numbering, placing, erasing and renaming elements, new, save and open in
''' binary and text form, printing and preview, copy, cut and delete, and the on-screen simulation.
''' Dots are addressed in board coordinates, each 10 pixels wide, so pixel checks turn dot (x, y)
''' into about (10x + 5, 10y + 5). Dialogs are answered by WhenOpen timers started before the click
''' that opens them.
''' </summary>
Public Class EditorTests
    Inherits FormTest
    Const White As Integer = &HFFFFFFFF
    Const High As Integer = &HFFFF8080     'Image/*H.GIF

    <Fact> Sub StartOpensTheBoardWithItsMenusAndButtons()
        Dim ef As EditorForm = Editor()
        Assert.NotNull(ef.df)
        ' 128 dots of 10 pixels each make the 1280-pixel board image.
        Assert.Equal(1280, ef.df.DImage.Width)
        Assert.Equal(3, ef.MenuStrip1.Items.Count)
        Assert.NotNull(ef.pSoshiLabel.Image)    'PEN.GIF
    End Sub

    <Fact> Sub PenLaysTheWireDotByDot()
        Dim ef As EditorForm = Editor()
        ' From (10, 10) to (14, 12), the wire steps diagonally twice to (12, 12), then runs
        ' straight right.
        Wire(ef, 10, 10, 14, 12)
        Dim d As DrawingDot(,) = ef.df.Dots
        Assert.True(d(10, 10).isConnectedTo(1, 1) And d(11, 11).isConnectedTo(1, 1))
        Assert.True(d(12, 12).isConnectedTo(1, 0) And d(13, 12).isConnectedTo(1, 0))
        Assert.True(d(14, 12).isConnectedTo(-1, 0))
        ' The end dot has a single link, back to the left.
        Assert.Equal(1, d(14, 12).CNDCount)
        ' Pixel (130, 125) lies between dots (12, 12) and (13, 12), on the drawn segment.
        Assert.Equal(Color.Black.ToArgb(), Pixel(ef, 130, 125))
    End Sub

    <Fact> Sub CrossingKeepsTwoWiresApartAndConnectionCheckNumbersEachNet()
        Dim ef As EditorForm = Editor()
        ef.Button15.PerformClick()
        Click(ef, 5, 10)
        Click(ef, 5, 30)
        Wire(ef, 10, 10, 30, 10)
        Wire(ef, 10, 30, 20, 30)
        ' This vertical wire at x = 20 passes through (20, 10) on the horizontal one.
        Wire(ef, 20, 30, 20, 5)
        Dim d As DrawingDot(,) = ef.df.Dots
        ef.接続チェックToolStripMenuItem.PerformClick()
        Assert.Equal(d(25, 10).Dnum, d(20, 5).Dnum)      'joined where they meet
        ' Button7 then marks (20, 10) as a crossing, which splits the two wires into separate
        ' nets.
        ef.Button7.PerformClick()
        Click(ef, 20, 10)
        Assert.True(d(20, 10).isKouten)
        ef.接続チェックToolStripMenuItem.PerformClick()
        Assert.True(d(25, 10).Dnum > 0 And d(20, 5).Dnum > 0)
        Assert.NotEqual(d(25, 10).Dnum, d(20, 5).Dnum)
        ' The first input's wire keeps the net of the horizontal run.
        Assert.Equal(d(10, 10).Dnum, d(25, 10).Dnum)
        Assert.NotEqual(Pixel(ef, 254, 104), Pixel(ef, 204, 54))   'one colour a net
        ' A T-junction has no wire opposite its branch, so it cannot be a crossing.
        Wire(ef, 25, 10, 25, 15)
        Assert.False(d(25, 10).SetKouten())
        ' Left and right pair up, but down and down-right do not.
        For Each far As Point In {New Point(55, 60), New Point(65, 60), New Point(60, 65), New Point(65, 65)}
            Wire(ef, 60, 60, far.X, far.Y)
        Next
        ef.Button7.PerformClick()
        Click(ef, 60, 60)
        Assert.False(d(60, 60).isKouten)
    End Sub

    <Fact> Sub ElementsArePlacedDrawnAndNamed()
        Dim ef As EditorForm = Editor()
        ' The last button repeats the first, to check that names count per kind.
        Dim buttons() As Button = {ef.Button15, ef.Button16, ef.Button1, ef.Button2, ef.Button4, ef.Button5, ef.Button3,
                                   ef.Button9, ef.Button8, ef.Button11, ef.Button10, ef.Button13, ef.Button12, ef.Button15}
        For k As Integer = 0 To buttons.Length - 1
            buttons(k).PerformClick()
            ' Seven per row, 15 dots apart, with rows 12 dots apart: k = 2, the AND, lands at (40,
            ' 10).
            Click(ef, 10 + 15 * (k Mod 7), 10 + 12 * (k \ 7))
        Next
        Dim placed() As DrawingSoshi = Elements(ef.df)
        ' Each element's guisoshi code follows its button; both inputs carry 100.
        Assert.Equal(New Byte() {100, 101, 102, 103, 104, 105, 106, 107, 108, 109, 110, 111, 112, 100}, placed.Select(Function(s) s.guisoshi).ToArray())
        Assert.Equal("Input-0", placed(0).Text)
        Assert.Equal("Output-0", placed(1).Text)
        ' The second input is numbered after the first, as Input-1.
        Assert.Equal("Input-1", placed(13).Text)
        Assert.Equal(White, Pixel(ef, (40 - 4) * 10 + 6, (10 - 3) * 10 + 4))   'AND.GIF at (40, 10)
        ' An element does not go where another stands.
        ef.Button1.PerformClick()
        ' (41, 11) overlaps the AND placed at (40, 10).
        Click(ef, 41, 11)
        Click(ef, 33, 10)       'its column X + 4 on the AND at (40, 10)
        ef.Button3.PerformClick()
        Click(ef, 45, 7)        'its left column's lowest row on that AND's column X + 4
        Click(ef, 125, 125)     'its footprint off the grid
        ' None of the four refused clicks adds an element.
        Assert.Equal(14, Elements(ef.df).Length)
    End Sub

    <Fact> Sub EraserRemovesTheElementOrTheWiresAtADot()
        Dim ef As EditorForm = AndBoard()
        ef.Button17.PerformClick()
        ' Clicking on an element removes the whole element.
        Click(ef, 20, 12)
        Assert.False(ef.df.Dots(20, 12).isUnderSoshi)
        Assert.Equal(3, Elements(ef.df).Length)
        ' On a wire, the eraser clears the dot's links and the matching link on its neighbour.
        Click(ef, 28, 12)
        Assert.Equal(0, ef.df.Dots(28, 12).CNDCount)
        Assert.False(ef.df.Dots(27, 12).isConnectedTo(1, 0))
        ' Moving with the left button held down erases along the way.
        Drag(ef, 13, 11)
        Assert.Equal(0, ef.df.Dots(13, 11).CNDCount)
    End Sub

    <Fact> Sub RenameWritesOnOkAndKeepsOnCancel()
        Dim ef As EditorForm = AndBoard()
        ef.テキスト変更ボタン.PerformClick()
        ' The timer answers the dialog once the click below opens it.
        WhenOpen("SoshiTextDialog", Sub(f)
                                        Dim dlg As SoshiTextDialog = f
                                        dlg.TextBox1.Text = "A"
                                        dlg.OK_Button.PerformClick()
                                    End Sub)
        Click(ef, 5, 10)
        Assert.Equal("A", Elements(ef.df)(0).Text)
        WhenOpen("SoshiTextDialog", Sub(f)
                                        Dim dlg As SoshiTextDialog = f
                                        ' The dialog opens showing the current name.
                                        Assert.Equal("A", dlg.TextBox1.Text)
                                        dlg.TextBox1.Text = "B"
                                        dlg.Cancel_Button.PerformClick()
                                    End Sub)
        Click(ef, 5, 10)
        ' Cancel keeps the name from the first rename.
        Assert.Equal("A", Elements(ef.df)(0).Text)
    End Sub

    <Fact> Sub NewEmptiesTheBoard()
        Dim ef As EditorForm = AndBoard()
        ef.新規作成NToolStripMenuItem.PerformClick()
        Dim sd As DrawingField.SaveData = ef.df.GetSaveData(0, 0, 127, 127)
        ' An empty board saves no wire dots and no elements; both are Nothing.
        Assert.Null(sd.DPs)
        Assert.Null(sd.DSs)
        ef.Button15.PerformClick()
        Click(ef, 5, 10)
        ' Numbering starts again at Input-0.
        Assert.Equal("Input-0", Elements(ef.df)(0).Text)
    End Sub

    Private Shared Sub AssertSameBoard(ByVal expected As DrawingField.SaveData, ByVal actual As DrawingField.SaveData)
        ' Wires are compared dot by dot, in saved order, by position, links and crossing flag;
        ' elements are compared by position, kind and name.
        Assert.Equal(expected.DPs.Select(Function(p) (p.X, p.Y, p.CI, p.isKouten)), actual.DPs.Select(Function(p) (p.X, p.Y, p.CI, p.isKouten)))
        Assert.Equal(expected.DSs.Select(Function(s) (s.X, s.Y, s.guisoshi, s.Text)), actual.DSs.Select(Function(s) (s.X, s.Y, s.guisoshi, s.Text)))
    End Sub

    ' Save and open, the way 上書き保存 and 開く call DrawingField; opened over the board it came from.
    <Fact> Sub OpenOverTheBoardBringsBackTheWholeSavedBoard()
        Dim ef As EditorForm = AndBoard()
        Dim path As String = IO.Path.GetTempFileName()
        Dim saved As DrawingField.SaveData = ef.df.GetSaveData(0, 0, 127, 127)
        ef.df.SaveToBinary(saved, path, Nothing)
        ' Replase empties the whole 128 by 128 area before the load, so only the file's contents
        ' can pass the comparison.
        ef.df.Replase(0, 0, 127, 127)
        ef.df.LoadData(path, 0, 0)
        ' Two inputs, the AND and the output.
        Assert.Equal(4, saved.DSs.Length)
        AssertSameBoard(saved, ef.df.GetSaveData(0, 0, 127, 127))
    End Sub

    <Fact> Sub TextFormatReadsBackTheSameBoard()
        Dim ef As EditorForm = AndBoard()
        Dim path As String = IO.Path.GetTempFileName()
        Dim saved As DrawingField.SaveData = ef.df.GetSaveData(0, 0, 127, 127)
        ef.df.SaveToText(saved, path)
        ef.新規作成NToolStripMenuItem.PerformClick()
        ' LoadFromText returns the data it read and also places it on the board, so both are
        ' compared.
        AssertSameBoard(saved, ef.df.LoadFromText(path, 0, 0))
        AssertSameBoard(saved, ef.df.GetSaveData(0, 0, 127, 127))
    End Sub

    <Fact> Sub PrintPageDrawsTheBoard()
        Dim ef As EditorForm = AndBoard()
        ' A preview controller keeps the pages as images instead of sending them to a printer.
        ef.PrintDocument1.PrintController = New Printing.PreviewPrintController()
        ef.PrintDocument1.Print()
        Dim page As Bitmap = New Bitmap(DirectCast(ef.PrintDocument1.PrintController, Printing.PreviewPrintController).GetPreviewPageInfo()(0).Image)
        ' At the board's own scale, (280, 125) falls on the wire from (25, 12) to (31, 12).
        Assert.Equal(Color.Black.ToArgb(), page.GetPixel(280, 125).ToArgb())
    End Sub

    <Fact> Sub OpenCancelledKeepsTheBoard()
        Dim ef As EditorForm = AndBoard()
        ' The open dialog is cancelled, so nothing is loaded or cleared.
        WhenOpen("DialogForm", Sub(f) f.CancelButton.PerformClick())
        ef.開くOToolStripMenuItem.PerformClick()
        Assert.Equal(4, Elements(ef.df).Length)
    End Sub

    <Fact> Sub SaveAsCancelledKeepsTheFileSavedTo()
        Dim ef As EditorForm = AndBoard()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".rsv")
        WhenOpen("DialogForm", Sub(f)
                                   ' The file name goes into the dialog's editable combo box.
                                   f.Controls.OfType(Of ComboBox)().Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                                   f.AcceptButton.PerformClick()
                               End Sub)
        ef.名前を付けて保存AToolStripMenuItem.PerformClick()
        WhenOpen("DialogForm", Sub(f) f.CancelButton.PerformClick())
        ef.名前を付けて保存AToolStripMenuItem.PerformClick()
        ' The cancelled second Save As leaves the title, and the file path, from the first.
        Assert.Equal("Editor2 - " & path, ef.Text)
        IO.File.Delete(path)
        ' Overwrite save writes to the remembered path and recreates the deleted file.
        ef.上書き保存SToolStripMenuItem.PerformClick()
        Assert.True(IO.File.Exists(path))
    End Sub

    ''' <summary>
    ''' Whether each page that PrintDocument1 draws from now on goes to a preview.
    ''' </summary>
    Private Shared Function PagesToPreview(ByVal ef As EditorForm) As List(Of Boolean)
        Dim seen As New List(Of Boolean)
        ' Records for each page whether the controller in use at that moment is a preview.
        AddHandler ef.PrintDocument1.PrintPage, Sub() seen.Add(ef.PrintDocument1.PrintController.IsPreview)
        Return seen
    End Function

    Private Shared Sub PrintOk(ByVal ef As EditorForm)
        WhenOpen("DialogForm", Sub(f) f.AcceptButton.PerformClick())
        ef.印刷PToolStripMenuItem.PerformClick()
    End Sub

    Private Shared Sub PreviewAndClose(ByVal ef As EditorForm)
        ' Mono's preview tells of its own errors in a message box, which is answered too.
        Dim errorBox As Timer = WhenOpen("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.OK)
        WhenOpen("PrintPreviewDialog", Sub(f)
                                           f.Controls.OfType(Of PrintPreviewControl)().Single().Refresh()
                                           f.Close()
                                       End Sub)
        ef.印刷プレビューVToolStripMenuItem.PerformClick()
        ' The error box may never appear, so its wait is stopped here.
        errorBox.Stop()
    End Sub

    <Fact> Sub PrintRightAfterStartPrintsTheEmptyBoard()
        Dim ef As EditorForm = Editor()
        Dim previews As List(Of Boolean) = PagesToPreview(ef)
        PrintOk(ef)
        ' A print right after start gives one page, and it is not a preview.
        Assert.Equal({False}, previews)
    End Sub

    <Fact> Sub PreviewAndPrintEachReachTheirOwnController()
        Dim ef As EditorForm = AndBoard()
        Dim previews As List(Of Boolean) = PagesToPreview(ef)
        PreviewAndClose(ef)
        PrintOk(ef)
        PreviewAndClose(ef)
        ' A preview between prints does not leave its controller in place for the print, and the
        ' print does not leave its own for the next preview.
        Assert.Equal({True, False, True}, previews)
    End Sub

    <Fact> Sub ExitEndsTheProgram()
        Dim ef As EditorForm = Editor()
        ef.終了XToolStripMenuItem.PerformClick()
        ' Exit disposes the editor form.
        Assert.True(ef.IsDisposed)
    End Sub

    <Fact> Sub CopyPasteCutAndDeleteWorkOnTheSpannedArea()
        Dim ef As EditorForm = AndBoard()
        ef.コピーCToolStripMenuItem.PerformClick()
        Click(ef, 1, 8)
        ' The span (1, 8) to (9, 16) holds both inputs, and its centre is (5, 12).
        Click(ef, 9, 16)
        Click(ef, 60, 40)       'the copy of two inputs, 8 × 8 dots, centred here
        ' Centred on (60, 40), the inputs at (5, 10) and (5, 14) move to (60, 38) and (60, 42).
        Assert.True(ef.df.Dots(60, 38).isUnderSoshi And ef.df.Dots(60, 42).isUnderSoshi)
        ' Four elements were there before, and two are pasted.
        Assert.Equal(6, Elements(ef.df).Length)
        ef.切り取りTToolStripMenuItem.PerformClick()
        Click(ef, 50, 30)
        Click(ef, 70, 50)
        ' Cutting (50, 30) to (70, 50) removes the pasted pair.
        Assert.False(ef.df.Dots(60, 38).isUnderSoshi)
        Click(ef, 60, 80)
        ' The cut pair is pasted centred on (60, 80).
        Assert.True(ef.df.Dots(60, 78).isUnderSoshi And ef.df.Dots(60, 82).isUnderSoshi)
        ef.削除ToolStripMenuItem.PerformClick()
        Click(ef, 15, 5)
        Click(ef, 40, 20)
        ' Deleting (15, 5) to (40, 20) removes the AND and the wire to its right, while Input-0 at
        ' (5, 10), outside the span, stays.
        Assert.False(ef.df.Dots(20, 12).isUnderSoshi)
        Assert.Equal(0, ef.df.Dots(28, 12).CNDCount)
        Assert.True(ef.df.Dots(5, 10).isUnderSoshi)
        ' A piece of a wire pasted on the top row: the link up has no dot to go to.
        Wire(ef, 60, 100, 60, 110)
        ef.コピーCToolStripMenuItem.PerformClick()
        Click(ef, 60, 105)
        ' The span is the single dot (60, 105), which links up and down.
        Click(ef, 60, 105)
        Click(ef, 70, 0)
        Assert.Equal(1, ef.df.Dots(70, 0).CNDCount)
        Assert.True(ef.df.Dots(70, 1).isConnectedTo(0, -1))
    End Sub

    ' 画面出力 on a fresh editor, its parent シミュレーション opened by hovering, not by a click.
    <Fact> Sub ScreenSimulationFollowsClicksOnInputs()
        Dim ef As EditorForm = AndBoard()
        ef.Button10.PerformClick()
        Click(ef, 60, 0)        'a D flip-flop on the top row, its /Q wired to Output-1
        ef.Button16.PerformClick()
        Click(ef, 74, 1)
        Wire(ef, 64, 1, 70, 1)
        ef.画面ToolStripMenuItem.PerformClick()
        ' Elements(5) is Output-1, the sixth element placed, and it is already high when the
        ' screen simulation starts.
        Assert.True(ef.SimulationField.connection(Elements(ef.df)(5).Tanshi(16)).GetValue)
        ' Elements(3) is Output-0, fed by the AND.
        Dim out As DrawingSoshi = Elements(ef.df)(3)
        Click(ef, 5, 10)
        ' With only input 0 high, the AND stays low.
        Assert.False(ef.SimulationField.connection(out.Tanshi(16)).GetValue)
        Click(ef, 5, 14)
        Assert.True(ef.SimulationField.connection(out.Tanshi(16)).GetValue)
        Assert.Equal(High, Pixel(ef, (20 - 4) * 10 + 6, (12 - 3) * 10 + 4))    'ANDH.GIF
        Assert.Equal(High, Pixel(ef, (35 - 4) * 10 + 6, (12 - 1) * 10 + 4))    'OUTH.GIF
        Click(ef, 5, 10)
        Assert.False(ef.SimulationField.connection(out.Tanshi(16)).GetValue)
    End Sub

    <Fact> Sub ScreenSimulationReportsAnUnstableCircuit()
        Dim ef As EditorForm = Editor()
        ef.Button3.PerformClick()
        Click(ef, 20, 20)       'a NOT whose output feeds its input
        Wire(ef, 24, 20, 24, 25)
        Wire(ef, 24, 25, 18, 25)
        ' The three wires close the loop from (24, 20) back to (18, 20).
        Wire(ef, 18, 25, 18, 20)
        Dim said As String = Nothing
        WhenOpen("MessageBoxForm", Sub(f)
                                       said = f.Text
                                       f.DialogResult = DialogResult.OK
                                   End Sub)
        ef.シミュレーションSToolStripMenuItem.PerformClick()
        ef.画面ToolStripMenuItem.PerformClick()
        ' The warning comes in a box titled エラー.
        Assert.Equal("エラー", said)
    End Sub

    <Fact> Sub OpenRefusesAFileThatHoldsNoBoard()
        Dim ef As EditorForm = AndBoard()
        Dim path As String = IO.Path.GetTempFileName()
        ' The file holds an ArrayList of one string, not board data.
        ef.df.SaveToBinary(New Collections.ArrayList From {"not a board"}, path, Nothing)
        Dim told As Boolean = False
        WhenOpen("MessageBoxForm", Sub(f)
                                       told = True
                                       f.DialogResult = DialogResult.OK
                                   End Sub)
        ef.df.Replase(0, 0, 127, 127)
        ef.df.LoadData(path, 0, 0)
        ' Loading warns instead of placing anything, so the emptied board keeps no elements.
        Assert.True(told)
        Assert.Null(ef.df.GetSaveData(0, 0, 127, 127).DSs)
    End Sub
End Class
