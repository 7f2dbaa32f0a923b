''' <summary>
''' Models a wiring editor on a 128 by 128 grid of dots, where each dot links to up to eight
''' neighbours and a wire is numbered by flooding one number along those links. A DrawingSoshi
''' places an element on the grid and numbers its output dots with StartSettingDnum. After
''' numbering, PutOnSimField copies the numbers found at its pin dots into a simulation Field.
''' ConnectTo records a link only after the neighbour's ConnectFrom accepts the reverse link, and
''' DisconnectTo removes both sides. A linked byte list, a 256-sample waveform renderer and numbered
''' WinForms controls support the surrounding interface.
''' </summary>
Public Class DrawingDot
    ''' <summary>
    ''' X座標
    ''' </summary>
    Public X As Byte
    ''' <summary>
    ''' Y座標
    ''' </summary>
    Public Y As Byte
    ''' <summary>
    ''' 端子かどうか
    ''' </summary>
    Public isTanshi As Boolean = False
    ''' <summary>
    ''' 交点かどうか
    ''' </summary>
    Public isKouten As Boolean = False
    ''' <summary>
    ''' Dots under a placed element refuse new links and count as occupied.
    ''' </summary>
    Public isUnderSoshi As Boolean = False
    Private df As DrawingField
    ''' <summary>
    ''' soshinum indexes df.Soshis, and Tanshi is the pin slot that SetDnum fills when this dot is a
    ''' terminal.
    ''' </summary>
    Public soshinum As UShort
    Public Tanshi As Byte
    Public Dnum As UShort = 0
    ''' <summary>
    ''' Only slots 0 to CNDCount-1 are meaningful; Disconnect shifts entries left to keep them
    ''' packed, and the slot just past the count may still hold an old reference.
    ''' </summary>
    Public ConnectingNextDots(7) As DrawingDot '8方向に繋がる点を一つずつしまう
    Public CNDCount As Byte = 0
    ''' <summary>
    ''' Floods a wire number outward from this dot. With from Nothing this is the starting output
    ''' dot: with no links it records the number directly, otherwise it sends the number down every
    ''' link with itself as sender.
    ''' </summary>
    Public Sub SetDnum(ByVal newDnum As UShort, ByRef from As DrawingDot)
        If from Is Nothing Then
            If CNDCount = 0 Then
                df.Soshis(soshinum).Tanshi(Tanshi) = newDnum
                df.LastDot = Me
            Else
                For i As SByte = 0 To CNDCount - 1
                    ConnectingNextDots(i).SetDnum(newDnum, Me)
                Next
            End If

        Else

            ' dx and dy give the offset from this dot back to the sender, each -1, 0 or 1; a
            ' sender at (5,3) reaching (6,3) gives dx = -1, dy = 0.
            Dim dx As SByte = from.X
            dx -= Me.X
            Dim dy As SByte = from.Y
            dy -= Me.Y
            ' A terminal records the number, but a crossing terminal does so only when the wire
            ' arrives from its left (dx = -1).
            If Me.isTanshi And Not (isKouten And dx <> -1) Then
                df.Soshis(soshinum).Tanshi(Tanshi) = newDnum
                df.LastDot = Me
            End If
            ' At a crossing the number passes straight through to the dot opposite the sender, so
            ' the two crossing wires keep separate numbers.
            If isKouten Then
                GetNextDot(-dx, -dy).SetDnum(newDnum, Me)
            Else
                ' Skipping dots that already carry the number stops the flood from circling a
                ' closed loop; Dnum is set before recursing for the same reason.
                If Not Dnum = newDnum Then

                    For i As SByte = 0 To CNDCount - 1
                        If (Me.X + dx = ConnectingNextDots(i).X And Me.Y + dy = ConnectingNextDots(i).Y) Then
                            Continue For
                        End If
                        ' Number 0 is logged instead of being spread.
                        If newDnum = 0 Then
                            df.writelog("(" & dx & "," & dy & ")から導線番号0指定。", Me)
                        Else
                            Dnum = newDnum
                            ConnectingNextDots(i).SetDnum(newDnum, Me)
                        End If

                    Next
                End If

            End If
        End If
        ' Also reached when the only link leads back to the sender, as at the far end of a wire.
        Dnum = newDnum
    End Sub
    ''' <summary>
    ''' Toggles crossing status; clearing always succeeds. Setting needs links in opposite pairs:
    ''' (1,0),(-1,0),(0,1),(0,-1) qualifies, but (1,0),(0,1) fails because (1,0) has no (-1,0)
    ''' partner. A dot with no links can always be set.
    ''' </summary>
    Public Function SetKouten() As Boolean
        If isKouten Then
            isKouten = False
            Return True
        End If
        If CNDCount Mod 2 = 1 Then
            Return False
        End If
        If CNDCount = 0 Then
            isKouten = True
            Return True
        Else
            Dim paired As Boolean = False
            For i As Byte = 0 To CNDCount - 1
                ' Each wire looks for its own opposite partner.
                paired = False
                Dim x1 As SByte = ConnectingNextDots(i).X
                Dim y1 As SByte = ConnectingNextDots(i).Y
                x1 -= Me.X
                y1 -= Me.Y
                For j As Byte = 0 To CNDCount - 1

                    Dim x2 As SByte = ConnectingNextDots(j).X
                    Dim y2 As SByte = ConnectingNextDots(j).Y
                    x2 -= Me.X
                    y2 -= Me.Y
                    If (-x1 = x2 And -y1 = y2) Then
                        paired = True
                        Exit For
                    End If
                Next
                If Not paired Then Return False
            Next
            isKouten = True
            Return True
        End If
    End Function
    ''' <summary>
    ''' Links to the neighbour at offset (x,y), each in -1..1 and not both zero. If the neighbour
    ''' refuses the reverse link, neither dot changes.
    ''' </summary>
    Public Function ConnectTo(ByVal x As SByte, ByVal y As SByte) As Boolean
        If x = 0 And y = 0 Or x > 1 Or y > 1 Or x < -1 Or y < -1 Then Return False
        If CNDCount = 8 Then Return False
        If isConnectedTo(x, y) Then Return False
        If isUnderSoshi Then Return False
        ' Off the grid GetNextDot gives this dot itself, and there is no neighbour to link to.
        If GetNextDot(x, y) Is Me Then Return False

        If GetNextDot(x, y).ConnectFrom(-x, -y) Then
            ConnectingNextDots(freec()) = GetNextDot(x, y)
            Return True
        End If
        Return False

    End Function
    ''' <summary>
    ''' Reverse half of a link. It refuses at a crossing, so a new wire cannot join an existing
    ''' crossing. LastDot is updated even when the link is refused.
    ''' </summary>
    Public Function ConnectFrom(ByVal x As SByte, ByVal y As SByte) As Boolean
        df.LastDot = Me
        If x = 0 And y = 0 Or x > 1 Or y > 1 Or x < -1 Or y < -1 Then Return False
        If CNDCount = 8 Then Return False
        If isConnectedTo(x, y) Then Return False
        If isUnderSoshi Then Return False
        If isKouten Then Return False
        ConnectingNextDots(freec()) = GetNextDot(x, y)
        Return True
    End Function
    Public Function DisconnectTo(ByVal x As SByte, ByVal y As SByte) As Boolean
        If x = 0 And y = 0 Or x > 1 Or y > 1 Or x < -1 Or y < -1 Then Return False
        If Not isConnectedTo(x, y) Then Return False

        GetNextDot(x, y).Disconnect(-x, -y)
        Disconnect(x, y)
        Return True
    End Function
    Public Sub Disconnect(ByVal x As SByte, ByVal y As SByte)
        Dim i As SByte = 0
        If x = 0 And y = 0 Or x > 1 Or y > 1 Or x < -1 Or y < -1 Then Exit Sub
        If Not isConnectedTo(x, y) Then Exit Sub

        For i = 0 To CNDCount - 1

            If ConnectingNextDots(i).X = Me.X + x And ConnectingNextDots(i).Y = Me.Y + y Then

                For j As SByte = i To CNDCount - 2
                    ConnectingNextDots(j) = ConnectingNextDots(j + 1)

                Next
                CNDCount -= 1
                ' Removing one leg of a crossing also removes the straight-through leg opposite
                ' it. Once fewer than three links remain, the dot stops being a crossing.
                If Me.isKouten Then
                    DisconnectTo(-x, -y)
                    If CNDCount < 3 Then Me.isKouten = False
                End If
                df.LastDot = Me
                Exit Sub

            End If
        Next
    End Sub
    Public Sub New(ByVal X As Byte, ByVal Y As Byte, ByRef you As DrawingField)
        Me.X = X : Me.Y = Y
        df = you
    End Sub
    ''' <summary>
    ''' Off the grid this returns the dot itself, which callers compare with Me to detect the edge.
    ''' </summary>
    Public Function GetNextDot(ByVal x As SByte, ByVal y As SByte) As DrawingDot
        If Me.X + x < 128 And Me.X + x > -1 And Me.Y + y < 128 And Me.Y + y > -1 Then
            Return df.Dots(Me.X + x, Me.Y + y)
        Else
            Return Me
        End If
    End Function
    ''' <summary>
    ''' Claims the slot at index CNDCount by incrementing the count; callers reject a full list
    ''' (CNDCount = 8) before calling.
    ''' </summary>
    Public Function freec() As Byte
        Dim n As Byte
        If n < 7 Then
            CNDCount += 1
            Return CNDCount - 1
        Else
            CNDCount = 8
        End If
        Return n
    End Function
    Public Function isOccupied() As Boolean
        If CNDCount > 0 Or isKouten Or isUnderSoshi Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Compares each link's position relative to this dot with the requested offset.
    ''' </summary>
    Public Function isConnectedTo(ByVal x As SByte, ByVal y As SByte) As Boolean

        For i As SByte = 0 To CNDCount - 1
            Dim tx As SByte = ConnectingNextDots(i).X : Dim ty As SByte = ConnectingNextDots(i).Y
            tx -= Me.X : ty -= Me.Y
            If tx = x And ty = y Then

                Return True


            End If
        Next
        Return False
    End Function

End Class
''' <summary>
''' A placed element; soshi selects the pin layout, and Tanshi stores wire numbers per pin, with
''' outputs at 16 and 17.
''' </summary>
Public Class DrawingSoshi
    Public Snum As UShort
    Public soshi As Byte
    Private df As DrawingField
    Public X As Byte
    Public Y As Byte
    Public Canvas As Image
    Public Tanshi(31) As UShort
    Public guisoshi As Byte
    Public Text As String

    Public Sub New(ByVal guisoshi As Byte, ByVal df As DrawingField)

        Me.guisoshi = guisoshi
        Me.df = df
    End Sub
    ''' <summary>
    ''' Gives each output dot a fresh wire number starting at dnum and returns the next unused
    ''' number. Type 6 called with 10 stores 10 in Tanshi(16) and 11 in Tanshi(17), then returns 12;
    ''' types not handled here return dnum unchanged.
    ''' </summary>
    Public Function StartSettingDnum(ByVal dnum As UShort) As UShort

        Dim need As Integer
        Select Case soshi
            Case 0 To 3, 253
                need = 1
            Case 5 To 10
                need = 2
        End Select
        Dim dt As UShort = dnum
        If need = 1 Then
            Tanshi(16) = dt

            df.Dots(X + 5, Y).SetDnum(dt, Nothing)
            dt += 1
        ElseIf need = 2 Then
            Tanshi(16) = dt
            ' On the top row the upper output dot is skipped, but its number is still consumed.
            If Y > 0 Then
                df.Dots(X + 4, Y - 1).SetDnum(dt, Nothing)
            End If
            dt += 1
            Tanshi(17) = dt
            df.Dots(X + 4, Y + 1).SetDnum(dt, Nothing)
            dt += 1
        ElseIf soshi = 4 Then
            Tanshi(16) = dt
            df.Dots(X + 4, Y).SetDnum(dt, Nothing)
            dt += 1
        End If
        Return dt
    End Function
    ''' <summary>
    ''' For types 0 to 10 this adds a simulation element and connects its pins to the numbers
    ''' already flooded onto nearby dots. Pins 0 and 1 are inputs and 16 and 17 are outputs; 18 and
    ''' 19 are left-side pins on two-output types.
    ''' </summary>
    Public Function PutOnSimField(ByRef sf As Field) As UShort
        If soshi < 11 Then
            Dim s As Soshi = sf.AddSoshi(soshi, 1, &H401)
            Select Case soshi
                Case 0 To 3
                    ' These guards keep dot indices from going below zero near the top and left
                    ' edges.
                    If X > 3 Then
                        If Y > 0 Then s.Connect(df.Dots(X - 4, Y - 1).Dnum, 0)
                        s.Connect(df.Dots(X - 4, Y + 1).Dnum, 1)

                    End If
                    s.Connect(df.Dots(X + 5, Y).Dnum, 16)
                Case 4
                    If X > 1 Then s.Connect(df.Dots(X - 2, Y).Dnum, 0)
                    s.Connect(df.Dots(X + 4, Y).Dnum, 16)
                Case 5, 8
                    If X > 3 Then
                        If Y > 0 Then s.Connect(df.Dots(X - 4, Y - 1).Dnum, 18)
                        s.Connect(df.Dots(X - 4, Y + 1).Dnum, 19)
                    End If
                    If Y > 0 Then s.Connect(df.Dots(X + 4, Y - 1).Dnum, 16)
                    s.Connect(df.Dots(X + 4, Y + 1).Dnum, 17)
                    If Y > 2 Then s.Connect(df.Dots(X, Y - 3).Dnum, 0)

                Case 6, 7, 9, 10
                    If X > 3 Then
                        If Y > 0 Then s.Connect(df.Dots(X - 4, Y - 1).Dnum, 18)
                    End If
                    If Y > 0 Then s.Connect(df.Dots(X + 4, Y - 1).Dnum, 16)
                    s.Connect(df.Dots(X + 4, Y + 1).Dnum, 17)
                    If Y > 2 Then s.Connect(df.Dots(X, Y - 3).Dnum, 0)
            End Select
            Return 0
        ElseIf soshi = 253 Then
            'output
            Return df.Dots(X + 5, Y).Dnum
        ElseIf soshi = 254 Then
            ' Type 254 returns the wire number at the dot four columns to its left.
            Return df.Dots(X - 4, Y).Dnum
        End If
        Return 0
    End Function
End Class
''' <summary>
''' Singly linked byte list whose tail is always an empty item with isLast True.
''' </summary>
Class ByteItem
    Public Value As Byte
    Public NextByte As ByteItem
    Public isLast As Boolean = True
    ''' <summary>
    ''' Walks to the tail, stores the value there and appends a new empty tail.
    ''' </summary>
    Public Sub SetByte(ByVal value As Byte)
        If isLast Then
            Me.Value = value
            isLast = False
            NextByte = New ByteItem
        Else
            NextByte.SetByte(value)
        End If
    End Sub
    Public Sub New()
        Value = 0
        isLast = True
    End Sub
End Class
Class ByteList
    Inherits ByteItem
    Private c As UShort = 0
    ''' <summary>
    ''' Follows index links from the head, where index 0 is the list itself. An index past the empty
    ''' tail runs into a missing link.
    ''' </summary>
    Public Function Items(ByVal index As UShort) As ByteItem
        Dim temp As ByteItem = Me
        For i As UShort = 1 To index
            temp = temp.NextByte
        Next
        Return temp
    End Function
    Public Sub SetByte()
        c += 1
    End Sub
    Public Function ToArray() As Byte()
        ' ba(c) has c+1 elements, so items 0 to c are copied; c = 2 yields three bytes.
        Dim ba(c) As Byte
        For i As UShort = 0 To c
            ba(i) = Items(i).Value
        Next
        Return ba
    End Function
End Class
''' <summary>
''' Waveform of 256 Boolean samples belonging to an element.
''' </summary>
Public Class DrawingGraph

    Public soshi As DrawingSoshi
    Public ReadOnly Property IsInput() As Boolean
        Get
            If soshi.guisoshi = 100 Then Return True Else Return False

        End Get
    End Property
    Public ReadOnly value(255) As Boolean
    Public Sub New(ByRef dsoshi As Object)


        soshi = dsoshi
    End Sub
    Public Function GetText() As String
        ' guisoshi 100 and 101 get input and output suffixes, and other elements show their
        ' number.
        If soshi.guisoshi = 100 Then
            Return soshi.Text & "（入力）"
        ElseIf soshi.guisoshi = 101 Then
            Return soshi.Text & "（出力）"
        Else
            Return soshi.Text & "（" & soshi.guisoshi & "）"
        End If
    End Function
    ''' <summary>
    ''' Shared loop counter used by SwitchValue, SetValue and Draw.
    ''' </summary>
    Private i As Integer
    ''' <summary>
    ''' Inverts the inclusive range between a and b in either order; SwitchValue(5,3) flips samples
    ''' 3, 4 and 5.
    ''' </summary>
    Public Sub SwitchValue(ByVal a As Byte, ByVal b As Byte)
        If a < b Then
            For i = a To b
                value(i) = Not value(i)
            Next
        Else
            For i = b To a
                value(i) = Not value(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sets the inclusive range between a and b, in either order, to v.
    ''' </summary>
    Public Sub SetValue(ByVal a As Byte, ByVal b As Byte, ByVal v As Boolean)
        If a < b Then
            For i = a To b
                value(i) = v
            Next
        Else
            For i = b To a
                value(i) = v
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws true samples at 20% of the height and false at 80%; image y grows downward, so true is
    ''' drawn higher. Each sample is width/256 pixels wide: with width 512, sample 10 spans x 20 to
    ''' 22, and loc = 10 puts the red marker at x 21.
    ''' </summary>
    Public Function Draw(ByVal width As UShort, ByVal height As UShort, Optional ByVal loc As Integer = -1) As Image
        Dim bi As New Bitmap(width, height)
        Dim g As Graphics
        g = Graphics.FromImage(bi)
        Dim hi As Single = height * 0.8
        Dim he As Single = height * 0.2

        Dim y As Single
        Dim wi As Single
        wi = width / 256
        For i = 0 To 255
            If value(i) Then y = he Else y = hi
            Dim x As Single = i * wi
            g.DrawLine(Pens.Black, x, y, x + wi, y)
            ' A vertical edge joins the two levels wherever a sample differs from the one before.
            If i > 0 Then
                If value(i - 1) = Not value(i) Then
                    g.DrawLine(Pens.Black, x, hi, x, he)
                End If
            End If
        Next
        If loc > -1 Then
            Dim x As Single = loc * wi + wi / 2
            g.DrawLine(Pens.Red, x, height, x, 0)
        End If
        g.Dispose()
        Return bi
    End Function
End Class
''' <summary>
''' PictureBox with a read-only number that identifies it among similar controls.
''' </summary>
Class NumberedPBox
    Inherits PictureBox
    Public ReadOnly number As Byte
    Public Sub New(ByVal number)
        Me.number = number
    End Sub
End Class

Class NumberedNumericTextBox
    Inherits TextBox
    Public Sub New(ByVal number As Byte)
        Me.number = number
        TextAlign = HorizontalAlignment.Right
        Me.Size = New Size(30, 10)
        Text = 0
    End Sub
    ''' <summary>
    ''' Normalises the text on losing focus. Non-numeric input becomes 0, and numbers are rounded by
    ''' CInt and clamped to 0..255, so 300 becomes 255 and -5 becomes 0.
    ''' </summary>
    Private Sub NumberedNumericTextBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Try
            Text = CInt(Text)
        Catch ex As Exception
            Text = 0
        End Try
        If Text > 255 Then Text = 255
        If Text < 0 Then Text = 0
    End Sub
    Public ReadOnly number As Byte
End Class
''' <summary>
''' Auto-sized radio button that carries an identifying number.
''' </summary>
Class NumberedRadioButton
    Inherits RadioButton
    Public ReadOnly number As Byte
    Public Sub New(ByVal number)
        Me.number = number
        AutoSize = True
    End Sub

End Class
''' <summary>
''' Button that carries an identifying number.
''' </summary>
Class NumberedButton

    Inherits Button
    Public ReadOnly number As Byte
    Public Sub New(ByVal number As Byte)
        Me.number = number
    End Sub
End Class
