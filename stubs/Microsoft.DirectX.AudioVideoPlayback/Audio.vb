' Stand-in for Managed DirectX's audio player, which is not to be had here, with only the members
' that WaveConverter calls. It plays nothing, since there is no sound device: it reads the length
' from the WAV header and keeps time from Play, as if the sound played.
Namespace Microsoft.DirectX.AudioVideoPlayback
    Public Class Audio
        Private ReadOnly length As Double   '秒
        Private started As Date
        Private playing As Boolean

        Public Sub New(ByVal fileName As String)
            Dim header(43) As Byte
            Using fs As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                fs.Read(header, 0, header.Length)
            End Using
            ' The data size (offset 40) over the byte rate (offset 28).
            length = BitConverter.ToUInt32(header, 40) / BitConverter.ToUInt32(header, 28)
        End Sub

        Public Sub Play()
            started = Date.Now
            playing = True
        End Sub

        ''' <summary>
        ''' Seconds since Play, up to the length of the sound.
        ''' </summary>
        Public ReadOnly Property CurrentPosition() As Double
            Get
                If Not playing Then Return 0
                Return Math.Min((Date.Now - started).TotalSeconds, length)
            End Get
        End Property

        Public Sub Dispose()
            playing = False
        End Sub
    End Class
End Namespace
