' Turns a byte into sound: each bit becomes a short run of 8-bit mono samples at SampleR, the run
' is repeated, and the samples are wrapped in a 44-byte wave header and then either written to
' out.wav under the application folder or returned as an array. Every builder writes through push,
' which stores at the shared index i, so each one resets i to 0 before filling a buffer, and two
' builds must not overlap. Output plays the written file through a DirectX Audio player and spins
' until len samples have passed, while OutputBuf plays an in-memory file image through winmm
' PlaySound.
Imports Microsoft.DirectX.AudioVideoPlayback
Imports System.Runtime.InteropServices
Imports System.IO
Friend Class WaveConverter
    Private OutputData As Byte
    ''' <summary>
    ''' Number of times the encoded byte is repeated in one short output; it also scales len.
    ''' </summary>
    Private OutNum As Byte = 10
    Private InputData As Byte
    Private OutputWavePath As String = My.Application.Info.DirectoryPath + "/Wave/out.wav"
    Private InputWavePath As String = My.Application.Info.DirectoryPath + "/Wave/in.wav"
    Private audio As Audio
    ''' <summary>
    ''' Samples per bit in every encoding below.
    ''' </summary>
    Private T As Integer = 4 'タブ数
    '音一桁あたり含まれるバイト数　幅含める
    Private max As Byte = 255
    ''' <summary>
    ''' A 0 bit is T samples at mid, while a 1 bit swings from max down to min.
    ''' </summary>
    Private mid As Byte = 127
    Private min As Byte = 0
    ''' <summary>
    ''' Field initializers run top to bottom, so len must stay below T and OutNum to see their
    ''' values: 4 * 8 * 10 = 320 samples.
    ''' </summary>
    Private len As Integer = T * 8 * OutNum
    ''' <summary>
    ''' Samples per second, written into every header and used by Output to turn the playback
    ''' position into a sample count.
    ''' </summary>
    Private SampleR As Integer = 8000
    ''' <summary>
    ''' Copy of the last complete file image, header included, built by MakeOutputWave or
    ''' MakeLongOutputWave.
    ''' </summary>
    Private buf() As Byte
    ''' <summary>
    ''' Shared write index for push; every builder rewinds it, so only one build may run at a time.
    ''' </summary>
    Private i As Integer
    ''' <summary>
    ''' Flag values for PlaySound; only SND_MEMORY is used here.
    ''' </summary>
    Private Enum Flags As Integer
        SND_SYNC = 0
        SND_ASYNC = 1
        SND_NODEFAULT = 2
        SND_MEMORY = 4
        SND_LOOP = 8
        SND_NOSTOP = 16
        SND_NOWAIT = 8192
    End Enum
    ''' <summary>
    ''' Two entry points to the same function: a path passed as an ANSI string, or a byte array
    ''' passed as a pointer to a whole file image in memory.
    ''' </summary>
    <DllImport("winmm.dll", EntryPoint:="PlaySound")> _
    Private Shared Function PlaySound(<MarshalAs(UnmanagedType.LPStr)> ByVal pszSound As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer
    End Function
    <DllImport("winmm.dll", EntryPoint:="PlaySound")> _
    Private Shared Function PlaySound(<MarshalAs(UnmanagedType.LPArray)> ByVal pszSound As Byte(), ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer
    End Function
    Public Function GetOutWavePath() As String
        Return OutputWavePath
    End Function
#Region "wave用bit転送"
    Public Sub SetOutputData(ByVal value As Byte)
        OutputData = value
    End Sub
    Public Function GetInputData() As Byte
        Return InputData
    End Function
    ''' <summary>
    ''' Builds the long file: the OutputData pattern (len samples) plus five mid samples, repeated
    ''' SampleR * 2 times and written to out.wav, and returns the raw samples without the header.
    ''' </summary>
    Public Function MakeLongOutputWave() As Object
        OutputWavePath = My.Application.Info.DirectoryPath + "/Wave/out.wav"
        Dim bw As BinaryWriter

        ' Each repetition is len + 5 samples, so with 320 and 8000 this gives 325 * 16000 =
        ' 5,200,000 bytes, filled exactly by the loop below; wav adds 44 header bytes.
        Dim outlen2 As Integer = (len + 5) * SampleR * 2
        Dim buf2(outlen2 - 1) As Byte
        Dim wav(outlen2 + 43) As Byte
        ' Disposing first releases the player made on this same path before FileMode.Create
        ' replaces the file.
        If audio IsNot Nothing Then
            audio.Dispose()
        End If
        ' The samples start at the head of buf2, whatever an earlier build left in i.
        i = 0
        For cnt As Integer = 0 To SampleR * 2 - 1
            ' Each repetition holds the byte OutNum times, len samples, as MakeOutputWave does.
            For n As Integer = 1 To OutNum
                ' v restarts from OutputData on each repetition because the bit loop halves it
                ' down to zero.
                Dim v As Single = OutputData
                For j = 0 To 7
                    If v Mod 2 > 0.5 Then
                        For k As Integer = 0 To (T / 2 - 1)
                            push(buf2, max)
                        Next
                        For k As Integer = T / 2 To T - 1
                            push(buf2, min)
                        Next
                    Else
                        For k As Integer = 0 To T - 1
                            push(buf2, mid)

                        Next
                    End If
                    v = Int(v / 2)
                Next
            Next

            ' Five mid samples separate one repetition from the next.
            For j = 0 To 4
                push(buf2, mid)
            Next
        Next

        '各種バイトを、全てiより前とする
        i = 0
        '開始バイト
        push(wav, 82)
        push(wav, 73)
        push(wav, 70)
        push(wav, 70)
        'ファイルサイズ
        Dim filesizeB() As Byte = ToBytes(wav.Length - 8)
        push(wav, filesizeB(0))
        push(wav, filesizeB(1))
        push(wav, filesizeB(2))
        push(wav, filesizeB(3))
        '開始バイト
        push(wav, 87)
        push(wav, 65)
        push(wav, 86)
        push(wav, 69)
        '開始バイト
        push(wav, 102)
        push(wav, 109)
        push(wav, 116)
        push(wav, 32)
        push(wav, 16)
        push(wav, 0)
        push(wav, 0)
        push(wav, 0)
        push(wav, 1)
        push(wav, 0)
        push(wav, 1)
        push(wav, 0)

        ' ToBytes gives little-endian bytes, so 8000 becomes 64, 31, 0, 0, and the same four bytes
        ' are written twice.
        Dim SampleR2() As Byte = ToBytes(SampleR)

        push(wav, SampleR2(0))
        push(wav, SampleR2(1))
        push(wav, SampleR2(2))
        push(wav, SampleR2(3))
        SampleR2 = ToBytes(SampleR)
        push(wav, SampleR2(0))
        push(wav, SampleR2(1))
        push(wav, SampleR2(2))
        push(wav, SampleR2(3))
        push(wav, 1)
        push(wav, 0)
        push(wav, 8)
        push(wav, 0)
        push(wav, 100)
        push(wav, 97)
        push(wav, 116)
        push(wav, 97)
        ' The data length equals the sample count, since each sample is one byte.
        Dim datalen() As Byte = ToBytes(outlen2)

        push(wav, datalen(0))
        push(wav, datalen(1))
        push(wav, datalen(2))
        push(wav, datalen(3))

        For i2 As Integer = 0 To outlen2 - 1
            push(wav, buf2(i2))
        Next

        i = 0
        Dim btf As FileStream = New FileStream(OutputWavePath, FileMode.Create)
        bw = New BinaryWriter(btf)
        bw.Write(wav)
        bw.Close()
        buf = CType(wav.Clone(), Byte())
        ' Returned as Object: the header-less samples, not the file image kept in buf.
        Return buf2
    End Function

    ''' <summary>
    ''' Builds the short file: OutputData is encoded once and then copied until there are len
    ''' samples, giving 364 bytes with the header for len 320.
    ''' </summary>
    Public Sub MakeOutputWave()
        OutputWavePath = My.Application.Info.DirectoryPath + "/Wave/out.wav"
        Dim bw As BinaryWriter

        Dim v As Single = OutputData
        Dim buf2(len - 1) As Byte
        Dim wav(len + 43) As Byte
        If audio IsNot Nothing Then
            audio.Dispose()
        End If
        ' The samples start at the head of buf2, whatever an earlier build left in i.
        i = 0
        ' Bits go least significant first: v Mod 2 is the low bit and Int(v / 2) drops it. For
        ' example, OutputData 5 with T = 4 gives max,max,min,min then mid×4 then max,max,min,min,
        ' then five more groups of mid.
        For j = 0 To 7
            If v Mod 2 > 0.5 Then
                ' T / 2 is floating division and the bounds are rounded to Integer, so an odd T
                ' breaks the split: with T = 3 this loop runs 0 To 0 and the next runs 2 To 2,
                ' giving two samples instead of three.
                For k As Integer = 0 To (T / 2 - 1)
                    push(buf2, max)
                Next
                For k As Integer = T / 2 To T - 1
                    push(buf2, min)
                Next
            Else
                For k As Integer = 0 To T - 1
                    push(buf2, mid)
                Next
            End If
            v = Int(v / 2)
        Next
        ' The first T * 8 samples (32) are appended OutNum - 1 more times, reaching len = 320.
        For i2 As Integer = 2 To OutNum
            For j = 0 To T * 8 - 1
                'iを変数にしてしまうと上書きしていくので
                push(buf2, buf2(j))
            Next
        Next
        '各種バイトを、全てiより前とする
        i = 0
        '開始バイト
        push(wav, 82)
        push(wav, 73)
        push(wav, 70)
        push(wav, 70)
        'ファイルサイズ
        Dim filesizeB() As Byte = ToBytes(wav.Length - 8)
        push(wav, filesizeB(0))
        push(wav, filesizeB(1))
        push(wav, filesizeB(2))
        push(wav, filesizeB(3))
        '開始バイト
        push(wav, 87)
        push(wav, 65)
        push(wav, 86)
        push(wav, 69)
        '開始バイト
        push(wav, 102)
        push(wav, 109)
        push(wav, 116)
        push(wav, 32)
        push(wav, 16)
        push(wav, 0)
        push(wav, 0)
        push(wav, 0)
        '比較コードはPCMが0x1
        push(wav, 1)
        push(wav, 0)
        push(wav, 1)
        push(wav, 0)

        Dim SampleR2() As Byte = ToBytes(SampleR)

        push(wav, SampleR2(0))
        push(wav, SampleR2(1))
        push(wav, SampleR2(2))
        push(wav, SampleR2(3))
        SampleR2 = ToBytes(SampleR)
        push(wav, SampleR2(0))
        push(wav, SampleR2(1))
        push(wav, SampleR2(2))
        push(wav, SampleR2(3))
        push(wav, 1)
        push(wav, 0)
        push(wav, 8)
        push(wav, 0)
        push(wav, 100)
        push(wav, 97)
        push(wav, 116)
        push(wav, 97)

        Dim datalen() As Byte = ToBytes(len)
        push(wav, datalen(0))
        push(wav, datalen(1))
        push(wav, datalen(2))
        push(wav, datalen(3))

        For i3 As Integer = 0 To len - 1
            push(wav, buf2(i3))
        Next


        i = 0

        Dim btf As FileStream = New FileStream(OutputWavePath, FileMode.Create)
        bw = New BinaryWriter(btf)
        bw.Write(wav)
        bw.Close()

        buf = CType(wav.Clone(), Byte())
    End Sub

    Public Sub Output()
        ' The player of an earlier Output is released first.
        If audio IsNot Nothing Then
            audio.Dispose()
        End If
        audio = New Audio(OutputWavePath)
        audio.Play()
        ' Spins until CurrentPosition * SampleR reaches len; with 320 and 8000 that is a position
        ' of 0.04, and the caller's thread stays busy until then.
        While len > audio.CurrentPosition * SampleR
        End While
    End Sub
#End Region

    Public Sub ConvertInputData()

    End Sub
    Public Sub RecInputWave()

    End Sub
    ''' <summary>
    ''' Stores at i and advances it; once i reaches the array length, further values are dropped
    ''' without error, which is what bounds the fill loops.
    ''' </summary>
    Public Sub push(ByRef b() As Byte, ByVal value As Byte)
        If b.Length > i Then
            b(i) = value
            i += 1
        End If
    End Sub

    ''' <summary>
    ''' Four bytes, low byte first: 356 gives 100, 1, 0, 0. The top byte comes from a plain shift,
    ''' so value should not be negative.
    ''' </summary>
    Public Function ToBytes(ByVal value As Integer) As Byte()
        Dim res(3) As Byte
        res(3) = value >> 24
        res(2) = (value And &HFF0000) >> 16
        res(1) = (value And &HFF00) >> 8
        res(0) = value And &HFF
        Return res
    End Function

    Public Sub OutputBuf(ByRef buf() As Byte)
        ' No SND_ASYNC flag is passed, so PlaySound returns only after playback; buf must hold a
        ' full file image such as the one ConvertWaveFile returns.
        PlaySound(buf, 0, Flags.SND_MEMORY)
    End Sub

    ''' <summary>
    ''' Wraps ready-made samples in the 44-byte header and returns the image without writing it; 100
    ''' samples give 144 bytes with a size field of 136.
    ''' </summary>
    Public Function ConvertWaveFile(ByRef dl() As Byte) As Byte()
        OutputWavePath = My.Application.Info.DirectoryPath + "/Wave/out.wav"
        Dim buf2(dl.Length + 43) As Byte

        '各種バイトを、全てiより前とする
        i = 0
        '開始バイト
        push(buf2, 82)
        push(buf2, 73)
        push(buf2, 70)
        push(buf2, 70)
        'ファイルサイズ
        Dim filesizeB() As Byte = ToBytes(buf2.Length - 8)
        push(buf2, filesizeB(0))
        push(buf2, filesizeB(1))
        push(buf2, filesizeB(2))
        push(buf2, filesizeB(3))
        '開始バイト
        push(buf2, 87)
        push(buf2, 65)
        push(buf2, 86)
        push(buf2, 69)
        '開始バイト
        push(buf2, 102)
        push(buf2, 109)
        push(buf2, 116)
        push(buf2, 32)
        push(buf2, 16)
        push(buf2, 0)
        push(buf2, 0)
        push(buf2, 0)
        push(buf2, 1)
        push(buf2, 0)
        push(buf2, 1)
        push(buf2, 0)

        Dim SampleR2() As Byte = ToBytes(SampleR)

        push(buf2, SampleR2(0))
        push(buf2, SampleR2(1))
        push(buf2, SampleR2(2))
        push(buf2, SampleR2(3))
        SampleR2 = ToBytes(SampleR)
        push(buf2, SampleR2(0))
        push(buf2, SampleR2(1))
        push(buf2, SampleR2(2))
        push(buf2, SampleR2(3))
        push(buf2, 1)
        push(buf2, 0)
        push(buf2, 8)
        push(buf2, 0)
        push(buf2, 100)
        push(buf2, 97)
        push(buf2, 116)
        push(buf2, 97)
        Dim datalen() As Byte = ToBytes(dl.Length)

        push(buf2, datalen(0))
        push(buf2, datalen(1))
        push(buf2, datalen(2))
        push(buf2, datalen(3))
        For Each bit As Byte In dl
            push(buf2, bit)
        Next

        Return buf2
    End Function

    ''' <summary>
    ''' Builds the same image as ConvertWaveFile, but writes it to out.wav and returns the path
    ''' instead of the bytes.
    ''' </summary>
    Public Function ConvertWaveFile2(ByRef dl() As Byte) As String
        OutputWavePath = My.Application.Info.DirectoryPath + "/Wave/out.wav"

        Dim buf2(dl.Length + 43) As Byte

        '各種バイトを、全てiより前とする
        i = 0
        '開始バイト
        push(buf2, 82)
        push(buf2, 73)
        push(buf2, 70)
        push(buf2, 70)
        'ファイルサイズ
        Dim filesizeB() As Byte = ToBytes(buf2.Length - 8)
        push(buf2, filesizeB(0))
        push(buf2, filesizeB(1))
        push(buf2, filesizeB(2))
        push(buf2, filesizeB(3))
        '開始バイト
        push(buf2, 87)
        push(buf2, 65)
        push(buf2, 86)
        push(buf2, 69)
        '開始バイト
        push(buf2, 102)
        push(buf2, 109)
        push(buf2, 116)
        push(buf2, 32)
        push(buf2, 16)
        push(buf2, 0)
        push(buf2, 0)
        push(buf2, 0)
        push(buf2, 1)
        push(buf2, 0)
        push(buf2, 1)
        push(buf2, 0)

        Dim SampleR2() As Byte = ToBytes(SampleR)

        push(buf2, SampleR2(0))
        push(buf2, SampleR2(1))
        push(buf2, SampleR2(2))
        push(buf2, SampleR2(3))
        SampleR2 = ToBytes(SampleR)
        push(buf2, SampleR2(0))
        push(buf2, SampleR2(1))
        push(buf2, SampleR2(2))
        push(buf2, SampleR2(3))
        push(buf2, 1)
        push(buf2, 0)
        push(buf2, 8)
        push(buf2, 0)
        push(buf2, 100)
        push(buf2, 97)
        push(buf2, 116)
        push(buf2, 97)
        Dim datalen() As Byte = ToBytes(dl.Length)

        push(buf2, datalen(0))
        push(buf2, datalen(1))
        push(buf2, datalen(2))
        push(buf2, datalen(3))
        For Each bit As Byte In dl
            push(buf2, bit)
        Next
        Dim fi As New FileStream(OutputWavePath, FileMode.Create)
        Dim bw As BinaryWriter

        bw = New BinaryWriter(fi)
        bw.Write(buf2)
        bw.Close()

        Return OutputWavePath
    End Function


    ''' <summary>
    ''' Encodes each byte as MakeOutputWave does but without repetition: 8 * T samples for the bits
    ''' plus a gap of T * 4 mid samples, 48 in all with T = 4, which the 12 * 4 sizing assumes.
    ''' </summary>
    Public Function MakeWaveData(ByRef data() As Byte) As Byte()
        Dim res(data.Length * 12 * 4) As Byte
        '一行に充てる
        i = 0

        For Each b As Byte In data
            Dim v As Single = b
            For j As Byte = 0 To 7
                If v Mod 2 > 0.5 Then
                    For k As Integer = 0 To (T / 2 - 1)
                        push(res, max)
                    Next
                    For k As Integer = T / 2 To T - 1
                        push(res, min)
                    Next
                Else
                    For k As Integer = 0 To T - 1
                        push(res, mid)
                    Next
                End If
                v = Int(v / 2)
            Next
            For j As Byte = 0 To T * 4 - 1
                push(res, mid)
            Next
        Next
        i = 0
        Return res
    End Function
End Class
