''' <summary>
''' Plays 256 steps of recorded input through the simulated field, animating the editor picture.
''' Each step writes every input graph's sample at pos to its terminal's connection, runs the field,
''' redraws the picture, then advances pos. After step 255, pos wraps to 0 and play stops. Button1
''' toggles play, while Button3 stops play and returns to the chart that opened this form.
''' </summary>
Public Class AnimationBarForm
    ''' <summary>
    ''' Index of the sample played next, kept in 0 to 255 between steps, so a pause resumes where it
    ''' left off.
    ''' </summary>
    Private pos As Integer
    Private g() As DrawingGraph
    Private sf As Field
    Private ea As EventAllow
    Private ef As EditorForm
    Private tc As TimeChart2

    ''' <summary>
    ''' Starts True so that Load begins playback at once.
    ''' </summary>
    Private play As Boolean = True


    Public Sub New(ByVal graphs() As DrawingGraph, ByVal simField As Field, ByVal eAllow As EventAllow, ByVal eForm As EditorForm, ByVal sender As TimeChart2)
        InitializeComponent()
        g = graphs
        sf = simField
        ea = eAllow
        ef = eForm
        tc = sender
    End Sub

    Public Sub StartPlaying()
        While play
            For Each dgr As DrawingGraph In g
                If dgr.IsInput Then
                    sf.connection(dgr.soshi.Tanshi(16)).SetValue(dgr.value(pos))
                End If
            Next

            ' Inputs are written before the run so this step uses sample pos, and events stay
            ' enabled only until drawing finishes.
            sf.ResetCount()
            ea.Enable(sf)
            sf.FirstRun()
            '------関連付けされたウィンドウの中のグラフ------
            pos += 1
            ' After the step at pos 255, pos becomes 256, resets to 0, and this last frame is
            ' still drawn.
            If 255 < pos Then
                pos = 0
                play = False
                Button1.Text = "再生"
            End If
            ef.df.Draw(sf)
            ef.PictureBox.Image = ef.df.DImage

            ef.Refresh()

            ea.Disable()
            ' Each step reaches the screen, and a click on 一時停止 stops the play here.
            Application.DoEvents()

        End While
    End Sub

    ''' <summary>
    ''' Writes inputs and redraws without running the field, toggling events or calling DoEvents.
    ''' </summary>
    Public Sub StartPlayingWithGraph()
        While play
            For Each dgr As DrawingGraph In g
                If dgr.IsInput Then
                    sf.connection(dgr.soshi.Tanshi(16)).SetValue(dgr.value(pos))
                End If
            Next
            pos += 1
            If 255 < pos Then
                pos = 0
                play = False
                Button1.Text = "再生"
            End If
            ef.df.Draw(sf)
            ef.PictureBox.Image = ef.df.DImage
            Me.Refresh()
            ef.Refresh()
        End While
    End Sub

    Private Sub AnimationBarForm_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        tc.Show()
    End Sub

    Private Sub AnimationBarForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        StartPlaying()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        play = Not play
        If play Then
            Button1.Text = "一時停止"
            ' Runs inside this handler until a later click, processed through DoEvents, clears
            ' play.
            StartPlaying()
        Else
            Button1.Text = "再生"
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        play = False
        ea.Disable()
        tc.Show()
        Close()
    End Sub
End Class
