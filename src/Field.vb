''' <summary>
''' Holds one level of a logic circuit: an array of connection points, the elements wired to them by
''' index, and up to eight child fields. Changes spread through the ValueChanged events each point
''' raises while the shared EventAllow is on. A child links to its parent through a mapping table:
''' input rows copy parent points down, output rows copy child points up. ResetCount should precede
''' a run, since SMN and each element's count only grow until they hit their limits and switch
''' simulation off for the whole tree.
''' </summary>
Public Class Field
    ''' <summary>
    ''' Indexes 0 to &amp;H82F are ordinary points; index &amp;H830 is the never-written constant
    ''' that unassigned element terminals point to.
    ''' </summary>
    Public connection(&H830) As Setten  '全接点
    Public checker As EventAllow  '動作させるかチェック用　下位フィールドと共通
    Public soshi(1024) As Soshi    '自フィールドに存在する全論理素子
    Public field(7) As Field        '自フィールド下部に連なる下位フィールド
    Private myfield As Field        '自身の親フィールド
    Private master As Boolean = False   '最上位であるならTrue
    Dim outnum As UShort = 0     '下位とのI/Oの数
    Dim innum As UShort = 0      '下位とのI/Oの数
    ''' <summary>
    ''' Rows 0 to 510 hold input links and rows 512 to 1022 output links; column 0 is this field's
    ''' point and column 1 the parent's.
    ''' </summary>
    Dim tanshi(1023, 1) As UShort  '下位とのI/O対応表ｘ,0->下位の接点番号、１上位の接点番号
    Dim c As Boolean   'ConnectedならTrue
    Const stand As Byte = 0 'AND
    Const stor As Byte = 1 'OR
    Const stnand As Byte = 2 'NAND
    Const stnor As Byte = 3 'NOR
    Const stnot As Byte = 4 'NOT
    Const stjkffne As Byte = 5 'JK-FF(M-S)(ネガ)
    Const stdffne As Byte = 6 'D-FF(M-S)(ネガ)
    Const sttffne As Byte = 7 'T-FF(M-S)(ネガ)
    Const stjkffpe As Byte = 8 'JK-FF(M-S)(ポジ)
    Const stdffpe As Byte = 9 'D-FF(M-S)(ポジ)
    Const sttffpe As Byte = 10 'T-FF(M-S)(ポジ)
    Dim snum As UShort = 0      '論理素子の数
    Dim fnum As UShort = 0      '下位フィールドの数
    ''' <summary>
    ''' SMN counts RunSimulate calls from all elements of this field together, not per element.
    ''' </summary>
    Public SMN As UShort = 0 '内部計算回数
    Public GENKAI As UShort = 2500  '1つの素子の内部計算上限

    Sub ResetValue(Optional ByVal value As Boolean = False)
        '全接点の値をリセット
        If Me.checker.read() = True Then Exit Sub
        ' Runs only while the shared switch is off, so these writes raise no ValueChanged events
        ' and nothing is re-evaluated.
        For i As Integer = 0 To &H82F
            Me.connection(i).SetValue(value)
        Next
        For i As Integer = 0 To snum - 1
            ' Clearing each stored clock means the next clock level is compared against this value
            ' when detecting an edge.
            Me.soshi(i).BValue = value
        Next
    End Sub
    Sub FirstRun()
        For i As Integer = 0 To snum - 1
            ' Each element evaluates once from the current point values; further work happens
            ' through the events its writes raise.
            Me.soshi(i).RunSimulate(Me)
        Next
    End Sub
    Sub ResetCount()
        '合計再帰数をリセット
        SMN = 0
        For i As Int16 = 0 To snum - 1
            Me.soshi(i).nos = 0
        Next
    End Sub

    Sub Simulate(ByVal sender As Object)
        '下位フィールドとのコネクションが存在し、かつConnectedならシミュレートを実行する
        If Me.master Then Exit Sub
        For i As UShort = 0 To innum - 1
            ' Handler for a parent point change: copies every input-linked parent value into the
            ' matching point here, which then triggers the elements subscribed to it.
            Me.connection(tanshi(i, 0)).SetValue(myfield.connection(tanshi(i, 1)).GetValue)
        Next
    End Sub
    Sub Output(ByVal sender As Object)
        '上位フィールドとのコネクションが存在し、かつ下位フィールドがConnectedならシミュレートを実行する
        If Me.master Then Exit Sub
        For i As UShort = 0 To outnum - 1
            ' For example, row 512 = (7, 30) copies point 7 of this field to point 30 of the
            ' parent.
            Me.myfield.connection(tanshi(512 + i, 1)).SetValue(Me.connection(tanshi(512 + i, 0)).GetValue)
        Next
    End Sub
    Function AddField() As Field
        If fnum < 8 Then
            ' Children share this field's switch, so disabling it at any level stops all levels.
            Me.field(fnum) = New Field(Me, checker)
            fnum += 1
            Return Me.field(fnum - 1)
        Else
            Return Nothing
        End If
    End Function
    Function AddSoshi(ByVal 素子の種類 As Byte, Optional ByVal 入力数 As Byte = 1, Optional ByVal 素子番号 As UShort = 1025) As Soshi
        ' The default number 1025 means append at snum; a number under 1025 replaces that slot
        ' without changing snum, so a slot at or beyond snum is skipped by FirstRun, ResetValue
        ' and ResetCount.
        If 素子番号 = 1025 And snum < 1025 Then
            '追加の場合
            Me.soshi(snum) = New Soshi(素子の種類, Me, 入力数)
            snum += 1
            Return Me.soshi(snum - 1)
        ElseIf 素子番号 < 1025 Then
            '所与が優先
            Me.soshi(素子番号) = New Soshi(素子の種類, Me, 入力数)
            Return Me.soshi(素子番号)
        Else
            MsgBox("論理回路シミュレータ：設置できる論理素子の上限を超えています。", MsgBoxStyle.Critical)
            Return Nothing
        End If
    End Function
    Sub Connect(ByVal IO As Byte, ByVal 下位フィールドの接点 As UShort, ByVal 上位フィールドの接点 As UShort)
        '1:入力　0：出力
        If IO = 0 Then
            If outnum < 511 Then
                ' Output link: any change of this field's point is pushed up to the parent through
                ' Output.
                tanshi(512 + outnum, 0) = 下位フィールドの接点
                tanshi(512 + outnum, 1) = 上位フィールドの接点
                outnum += 1
                AddHandler Me.connection(下位フィールドの接点).ValueChanged, AddressOf Me.Output
            End If
        Else
            If innum < 511 Then
                tanshi(innum, 0) = 下位フィールドの接点
                tanshi(innum, 1) = 上位フィールドの接点
                innum += 1
                ' A top field has no parent, so for it only the mapping is stored.
                If master = False Then AddHandler myfield.connection(上位フィールドの接点).ValueChanged, AddressOf Me.Simulate
            End If
        End If
    End Sub

    Sub New(ByVal EA As EventAllow)
        checker = EA
        For i As UShort = 0 To &H82F
            connection(i) = New Setten(checker)
        Next
        ' Built unconnected, so SetValue ignores it and GetValue keeps returning False.
        Me.connection(&H82F + 1) = New Setten(True)  '0Vの定数
        Me.master = True
    End Sub
    Sub New(ByVal sender As Field, ByVal EA As EventAllow)
        checker = EA
        For i As UShort = 0 To &H82F
            connection(i) = New Setten(checker)
        Next
        Me.connection(&H82F + 1) = New Setten(True)    '0Vの定数
        myfield = sender
    End Sub

End Class
