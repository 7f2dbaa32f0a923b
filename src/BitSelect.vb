' Lets the user map up to four timing-chart signals onto output bits, encodes 256 samples of them
' into a byte buffer and plays the result as sound through the Windows MCI interface. The caller
' sets d and tc and calls SetComboBox before showing the form. The button handler builds the
' buffer, has WaveConverter write a sound file, opens it under the alias MySound and starts
' tc.LocateDrawer. GetPosition and StopSound then work on that same alias.
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices 'DLLを使えるようにする

Public Class BitSelect
    ''' <summary>
    ''' ANSI form of the MCI call: commands are passed as text, and any reply is written into the
    ''' lpstrReturnString buffer.
    ''' </summary>
    Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer

    ''' <summary>
    ''' Combo box item indices match indices into this array, so Button1_Click can use SelectedIndex
    ''' directly as an index into d.
    ''' </summary>
    Public d() As DrawingGraph   'タイムチャートから渡される配列のデータ
    Public tc As TimeChart2     'タイムチャートへの参照
    Private w As WaveConverter  'サウンドに変換したデータ
    Private splayer As System.Media.SoundPlayer 'サウンドプレイヤー
    ''' <summary>
    ''' Set only when playback starts, from the wave data length, and used by GetPosition as the
    ''' full-scale position.
    ''' </summary>
    Private waveTimeLength As UInt32    'サウンドプレイヤーの再生時間
    Public Sub SetComboBox()    'コンボボックスに項目追加
        For Each data As DrawingGraph In d
            Dim dat As String = data.soshi.Text
            If data.IsInput Then
                dat &= " (入力)"
            Else
                dat &= " (出力)"
            End If
            ComboBox1.Items.Add(dat)
            ComboBox2.Items.Add(dat)
            ComboBox3.Items.Add(dat)
            ComboBox4.Items.Add(dat)
        Next
        ' Presets combo box n to signal n only if that many signals exist; any box left unselected
        ' gets an empty graph at play time.
        If d.Length > 0 Then
            ComboBox1.SelectedIndex = 0
        End If
        If d.Length > 1 Then
            ComboBox2.SelectedIndex = 1
        End If
        If d.Length > 2 Then
            ComboBox3.SelectedIndex = 2
        End If
        If d.Length > 3 Then
            ComboBox4.SelectedIndex = 3
        End If
    End Sub

    'この下サウンドの出力
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If MsgBox("不快な音を再生するかもしれません。準備はいいですか？", MsgBoxStyle.OkCancel, "確認") = MsgBoxResult.Ok Then

            ' 255 matches the 0–255 scale that GetPosition returns.
            tc.ProgressBar1.Maximum = 255

            Me.Hide()
            tc.Focus()

            tc.Button1.Enabled = False
            tc.Button2.Enabled = False
            tc.Button3.Enabled = False

            Dim portData As Byte = 3
            w = New WaveConverter()
            Dim depo(3) As DrawingGraph
            Dim nullgraph As New DrawingGraph(Nothing)
            'ポート0選択
            If ComboBox1.SelectedIndex > -1 Then
                depo(0) = d(ComboBox1.SelectedIndex)
            Else
                depo(0) = nullgraph
            End If
            'ポート1選択
            If ComboBox2.SelectedIndex > -1 Then
                depo(1) = d(ComboBox2.SelectedIndex)
            Else
                depo(1) = nullgraph
            End If
            'ポート2選択
            If ComboBox3.SelectedIndex > -1 Then
                depo(2) = d(ComboBox3.SelectedIndex)
            Else
                depo(2) = nullgraph
            End If
            'ポート3選択
            If ComboBox4.SelectedIndex > -1 Then
                depo(3) = d(ComboBox4.SelectedIndex)
            Else
                depo(3) = nullgraph
            End If
            Dim inputs(2559) As Byte 'バッファメモリー確保
            For j = 0 To 256 - 1 '256個分繰り返し
                ' Bits 0 and 1 are always set, and ports 3, 2, 1 and 0 add bits 2, 3, 4 and 5.
                ' IsClock flips once for each true port, so bit 6 marks an odd count. For example,
                ' port 1 alone gives 3+16+64=83, while ports 0 and 3 give 3+4+32=39.
                portData = 3    'ビットを下位から0,1で読み取って16進数に変換する
                Dim IsClock As Boolean = False
                If depo(3).value(j) Then
                    portData += 4
                    IsClock = Not IsClock
                End If
                If depo(2).value(j) Then
                    portData += 8
                    IsClock = Not IsClock
                End If
                If depo(1).value(j) Then
                    portData += 16
                    IsClock = Not IsClock
                End If
                If depo(0).value(j) Then
                    portData += 32
                    IsClock = Not IsClock
                End If
                'ビットが0,1と交互に変化するか否か判定
                If IsClock Then
                    portData += 64
                End If
                ' Each sample fills 10 consecutive bytes, so the 256 samples fill all 2560 bytes
                ' of inputs.
                For k = j * 10 To j * 10 + 9
                    inputs(k) = portData 'データをバッファメモリーに書き込む
                Next
            Next
            Dim vals1() As Byte = w.MakeWaveData(inputs)   'バッファメモリーをワイヤーフォーマットに変換
            Dim s As String = w.ConvertWaveFile2(vals1)    'ワイヤーフォーマットをサウンド形式で保存
            waveTimeLength = vals1.Length / 8     'サウンドの時間
            '以下サウンドの再生
            mciSendString("open """ & s & """ alias MySound", "", 0, 0) '再生ソフトを開く
            mciSendString("play MySound", "", 0, 0)     '再生
            tc.LocateDrawer.Start()                     '再生に合わせて赤線を動かす
            tc.Button1.Enabled = True
            tc.Button2.Enabled = True
            tc.Button3.Enabled = True
            Me.Close()
            tc.ProgressBar1.PerformStep()
        End If
        ' Runs on both OK and Cancel, so the bar always ends at zero.
        tc.ProgressBar1.Value = 0
    End Sub
    Public Function GetPosition() As Byte
        Dim sp As String = New String(Chr(0), 255) 'サウンドの現在の再生時間
        Dim lv As System.Double
        Dim dd As Byte = 0
        mciSendString("status MySound position", sp, Len(sp), 0) '現在位置取得
        ' Val reads only the leading number in the reply and ignores the trailing null padding.
        lv = Val(sp)     '現在位置を数値に変換
        If waveTimeLength > 1 Then
            ' Scales the position to 0–255. For example, a position of 500 against a length of
            ' 1000 gives 127.5, which is stored as 128.
            dd = 255 * (lv / waveTimeLength) 'パーセントに変換
        End If
        Return dd   'パーセントを戻り値として返す
    End Function
    Public Sub StopSound()  '再生の停止と音源を閉じる
        mciSendString("stop MySound", "", 0, 0)
        ' Closing frees the MySound alias so that a later open can use it again.
        mciSendString("close MySound", "", 0, 0)
    End Sub

    Private Sub BitSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        w = New WaveConverter()
    End Sub
End Class
