''' <summary>
''' Models one logic gate or master-slave flip-flop that reads and writes points of its owning field
''' by index. Connect maps a terminal to a point; terminals 0 to 15 also subscribe RunSimulate to
''' that point's ValueChanged, so an input change re-evaluates the element, and its own writes can
''' raise further events down the circuit. RunSimulate counts against the field-wide SMN limit and
''' Simulate against the element's own nos limit; reaching either disables the shared switch so
''' propagation stops. Flip-flops keep the last clock level in BValue to detect edges.
''' </summary>
Public Class Soshi
    Private type As Byte   '論理素子の種類
    Private outnum As Byte = 0
    Private innum As Byte = 1
    '端子番号
    Private tanshi(&H1F) As UShort  '所属フィールドに登録された接点の番号を指す
    Private myfield As Field    '所属するフィールド
    ''' <summary>
    ''' Holds the clock level seen at the end of the previous flip-flop evaluation; the gate types
    ''' do not use it.
    ''' </summary>
    Public BValue As Boolean = False    '過去の入力項（同期）
    Const MAXnos As UShort = 500    '再帰の上限
    ''' <summary>
    ''' Evaluations since the last Field.ResetCount; Simulate stops working once it reaches MAXnos.
    ''' </summary>
    Public nos As UShort = 0

    Function get_type() As Byte
        '地味だがこれを定義しないと他から見れない
        Return Me.type
    End Function
    ''' <summary>
    ''' Terminals 0 to 15 are inputs, with 0 the clock on flip-flops; 16 is Q, 17 is Q-bar, 18 is J,
    ''' D or T and 19 is K.
    ''' </summary>
    Sub Simulate(ByVal sender As Object)
        Try
            If nos < MAXnos Then
                ' Since only ResetCount clears nos, a loop that keeps flipping values ends after
                ' 500 evaluations of this element.
                Me.nos += 1
                Select Case Me.type    '種類ごとに異なる処理
                    Case 0
                        Dim a As Boolean = True
                        ' The loop includes innum, so terminals 0 through innum are read; an
                        ' unassigned terminal reads the &H830 constant, which is False.
                        For i As Byte = 0 To Me.innum
                            a = a And Me.myfield.connection(Me.tanshi(i)).GetValue
                        Next
                        ' SetValue raises ValueChanged only when the value changes, so downstream
                        ' elements run synchronously inside this call.
                        Me.myfield.connection(Me.tanshi(16)).SetValue(a)  'AND素子
                    Case 1
                        Dim a As Boolean = False
                        For i As Byte = 0 To Me.innum
                            a = a Or Me.myfield.connection(Me.tanshi(i)).GetValue
                        Next
                        Me.myfield.connection(Me.tanshi(16)).SetValue(a)   'OR素子
                    Case 2
                        Dim a As Boolean = True
                        For i As Byte = 0 To Me.innum
                            a = a And Me.myfield.connection(Me.tanshi(i)).GetValue
                        Next
                        Me.myfield.connection(Me.tanshi(16)).SetValue(Not a)  'NAND素子
                    Case 3
                        Dim a As Boolean = False
                        For i As Byte = 0 To Me.innum
                            a = a Or Me.myfield.connection(Me.tanshi(i)).GetValue
                        Next
                        Me.myfield.connection(Me.tanshi(16)).SetValue(Not a)   'NOR素子
                    Case 4
                        ' NOT reads terminal 0 only.
                        Me.myfield.connection(Me.tanshi(16)).SetValue(Not Me.myfield.connection(Me.tanshi(0)).GetValue)   'NOT素子
                    Case 5 'JK-FF(M-S)(ネガ)
                        ' Negative edge: acts only when the clock is now False and was True at the
                        ' last evaluation.
                        If Not Me.myfield.connection(Me.tanshi(0)).GetValue And Me.BValue Then
                            ' J=1, K=1 toggles; J=1, K=0 sets; J=0, K=1 clears; J=0, K=0 leaves Q
                            ' as it is.
                            If Me.myfield.connection(Me.tanshi(18)).GetValue And Me.myfield.connection(Me.tanshi(19)).GetValue Then
                                Me.myfield.connection(Me.tanshi(16)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                            ElseIf Me.myfield.connection(Me.tanshi(18)).GetValue And Not Me.myfield.connection(Me.tanshi(19)).GetValue Then
                                Me.myfield.connection(Me.tanshi(16)).SetValue(True)
                            ElseIf Not Me.myfield.connection(Me.tanshi(18)).GetValue And Me.myfield.connection(Me.tanshi(19)).GetValue Then
                                Me.myfield.connection(Me.tanshi(16)).SetValue(False)
                            End If
                        End If
                        ' Q-bar is rewritten from Q on every call, whether or not an edge
                        ' occurred.
                        Me.myfield.connection(Me.tanshi(17)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                        ' Example: BValue True, clock now False, J=1, K=0 gives Q True, Q-bar
                        ' False and BValue False, so another call at the same level changes
                        ' nothing.
                        Me.BValue = Me.myfield.connection(Me.tanshi(0)).GetValue
                    Case 6 'D-FF(M-S)(ネガ)
                        If Not Me.myfield.connection(Me.tanshi(0)).GetValue And Me.BValue Then
                            ' D is sampled only at the edge; a change on terminal 18 alone never
                            ' triggers this element, since only terminals 0 to 15 subscribe.
                            Me.myfield.connection(Me.tanshi(16)).SetValue(Me.myfield.connection(Me.tanshi(18)).GetValue)
                        End If
                        Me.myfield.connection(Me.tanshi(17)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                        Me.BValue = Me.myfield.connection(Me.tanshi(0)).GetValue
                    Case 7 'T-FF(M-S)(ネガ)
                        ' Toggles only if terminal 18 is True at the falling edge.
                        If Not Me.myfield.connection(Me.tanshi(0)).GetValue And Me.myfield.connection(Me.tanshi(18)).GetValue And Me.BValue Then
                            Me.myfield.connection(Me.tanshi(16)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                        End If
                        Me.myfield.connection(Me.tanshi(17)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                        Me.BValue = Me.myfield.connection(Me.tanshi(0)).GetValue
                    Case 8 'JK-FF(M-S)(ポジ)
                        ' Positive edge: clock now True and was False last time; otherwise the
                        ' same rules as type 5.
                        If Me.myfield.connection(Me.tanshi(0)).GetValue And Not Me.BValue Then
                            If Me.myfield.connection(Me.tanshi(18)).GetValue And Me.myfield.connection(Me.tanshi(19)).GetValue Then
                                Me.myfield.connection(Me.tanshi(16)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                            ElseIf Me.myfield.connection(Me.tanshi(18)).GetValue And Not Me.myfield.connection(Me.tanshi(19)).GetValue Then
                                Me.myfield.connection(Me.tanshi(16)).SetValue(True)
                            ElseIf Not Me.myfield.connection(Me.tanshi(18)).GetValue And Me.myfield.connection(Me.tanshi(19)).GetValue Then
                                Me.myfield.connection(Me.tanshi(16)).SetValue(False)
                            End If
                        End If
                        Me.myfield.connection(Me.tanshi(17)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                        Me.BValue = Me.myfield.connection(Me.tanshi(0)).GetValue
                    Case 9 'D-FF(M-S)(ポジ)
                        ' Copies D into Q only on the rising edge.
                        If Me.myfield.connection(Me.tanshi(0)).GetValue And Not Me.BValue Then
                            Me.myfield.connection(Me.tanshi(16)).SetValue(Me.myfield.connection(Me.tanshi(18)).GetValue)
                        End If
                        Me.myfield.connection(Me.tanshi(17)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                        Me.BValue = Me.myfield.connection(Me.tanshi(0)).GetValue
                    Case 10 'T-FF(M-S)(ポジ)
                        ' Toggles only if terminal 18 is True at the rising edge.
                        If Me.myfield.connection(Me.tanshi(0)).GetValue And Me.myfield.connection(Me.tanshi(18)).GetValue And Not Me.BValue Then
                            Me.myfield.connection(Me.tanshi(16)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                        End If
                        Me.myfield.connection(Me.tanshi(17)).SetValue(Not Me.myfield.connection(Me.tanshi(16)).GetValue)
                        Me.BValue = Me.myfield.connection(Me.tanshi(0)).GetValue
                End Select
            Else
                ' The switch is shared by the whole field tree, so this stops every further event,
                ' not just this element.
                Me.myfield.checker.Disable()  '再帰上限に達した場合処理を切断する
            End If
        Catch ex As StackOverflowException
            Me.myfield.checker.Disable()  '再帰上限に達した場合処理を切断する
        End Try
    End Sub
    Sub RunSimulate(ByVal sender As Object)
        '再帰を開始する本体
        Try
            ' SMN < 2500 allows at most 2499 Simulate calls through here across all elements of
            ' the field before the switch is turned off.
            Me.myfield.SMN += 1
            If Me.myfield.SMN < myfield.GENKAI Then
                Simulate(sender)
            Else
                Me.myfield.checker.Disable()  '再帰上限に達した場合処理を切断する
            End If
        Catch ex As StackOverflowException  ' <- ←にブレークをセット
            Me.myfield.checker.Disable()  '再帰上限に達した場合処理を切断する
        End Try
    End Sub
    Function Connect(ByVal 接点番号 As UShort, ByVal 端子番号 As Byte) As Boolean
        '端子番号に接点番号を対応させる。
        Me.tanshi(端子番号) = 接点番号
        ' Only terminals 0 to 15 subscribe; terminals 16 and up are read only when an input fires.
        If 端子番号 < 16 Then
            ' Connecting the same point twice adds a second handler, so the element then runs
            ' twice per change.
            AddHandler Me.myfield.connection(接点番号).ValueChanged, AddressOf Me.RunSimulate
        End If
    End Function

    Sub New(ByVal type As Byte, ByVal sender As Field, Optional ByVal 入力数 As Byte = 1)
        ' Input count must be under 16 and type one of 0 to 10; otherwise only a message box is
        ' shown and type and field stay unset.
        If 入力数 < 16 And type < 11 Then    '仮
            innum = 入力数

            Select Case type
                ' Single-input and flip-flop types force innum 0, so terminal 0 is their only
                ' input or clock.
                Case 4, 5, 6, 7, 8, 9, 10
                    innum = 0    '0数はNOT素子
                    outnum = 1
            End Select

            Me.type = type    '種類
            myfield = sender
        Else
            MsgBox("エラー:" & Me.ToString)    'エラー表示
        End If
        For i As Integer = 0 To &H1F
            ' Every terminal starts at &H830, the never-written constant point, so an unconnected
            ' input reads False and writes to an unconnected output are dropped.
            Me.tanshi(i) = &H830
        Next
    End Sub
End Class
