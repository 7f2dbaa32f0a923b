Public Class Setten
    ''' <summary>
    ''' 0 means never set and reads False through table; 1 is True and 2 is False.
    ''' </summary>
    Private current As Byte = 0   '現在のValueを指す
    Dim c As Boolean = True  'ConnectedならTrue
    Dim table() As Boolean = {False, True, False}  '文字列<=>Boolean
    Dim check As EventAllow '動作させるかチェック用
    Public Event ValueChanged(ByVal sender As Object) '中身の変更の通知
    Public name As String = "初期値" 'この接点の名前

    Sub SetName(ByVal name As String)
        Me.name = name
    End Sub
    Sub New(ByVal Not_connected As Boolean)
        If Not_connected Then    '下位フィールドとコネクトしていない用のもの
            c = False
        End If
    End Sub
    Sub New(ByVal Emer As EventAllow)    '下位フィールドとコネクトしている側の初期化
        check = Emer
    End Sub

    Function SetValue(ByVal Value As Boolean) As Boolean
        '値の割り当て
        ' The 0 V constant, made with New(True), is never written, so an element output left on
        ' it cannot turn the unconnected inputs that read it True.
        If Not c Then Exit Function
        If Me.current = 0 Or Not (Me.table(Me.current) = Value) Then
            If Value Then
                Me.current = 1
            Else
                Me.current = 2
            End If
            'イベントを発火する
            Try
                ' State is updated before raising, so handlers read the new value. A handler's
                ' exception ends the remaining handlers and is discarded.
                If c And check.read Then
                    RaiseEvent ValueChanged(Me)
                End If
            Catch ex As Exception
            End Try
        End If
    End Function
    Function GetValue() As Boolean
        '値を返す。
        Return table(Me.current)
    End Function
End Class
