' Declares a sound player, a stream and a writer; the constructor adds nothing.
Imports System.IO
Imports System.Media

Class AudioSender
    Private player As New SoundPlayer(astream)
    Private astream As Stream
    Private aswriter As StreamWriter
    Public Sub New()
    End Sub

End Class
