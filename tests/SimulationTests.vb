''' <summary>
''' Elements on a Field as DrawingSoshi.PutOnSimField puts them there.
''' </summary>
Public Class SimulationTests

    <Fact> Sub GatesFollowTheirTruthTables()
        ' Outputs for inputs (a, b) = (L, L), (L, H), (H, L), (H, H); NOT reads a alone.
        Dim tables = {(0, {False, False, False, True}), (1, {False, True, True, True}),
                      (2, {True, True, True, False}), (3, {True, False, False, False}), (4, {True, True, False, False})}
        For Each table In tables
            Dim ea As New EventAllow
            Dim f As New Field(ea)
            Dim s As Soshi = f.AddSoshi(table.Item1, 1, &H401)
            s.Connect(1, 0)
            s.Connect(2, 1)
            s.Connect(3, 16)
            f.ResetValue(False)
            ea.Enable(f)
            For i As Integer = 0 To 3
                f.connection(1).SetValue(i >= 2)
                f.connection(2).SetValue(i Mod 2 = 1)
                Assert.Equal(table.Item2(i), f.connection(3).GetValue)
            Next
        Next
    End Sub

    <Fact> Sub AnOutputLeftUnconnectedLeavesTheZeroVoltContactAlone()
        Dim ea As New EventAllow
        Dim f As New Field(ea)
        Dim dff As Soshi = f.AddSoshi(9, 1, &H401)     '/Q left on the constant contact
        dff.Connect(1, 18)
        dff.Connect(3, 0)
        dff.Connect(4, 16)
        Dim gate As Soshi = f.AddSoshi(1, 1, &H401)    'an OR whose input 1 is left unconnected
        gate.Connect(6, 0)
        gate.Connect(7, 16)
        f.ResetValue(False)
        ea.Enable(f)
        Assert.False(f.connection(7).GetValue)
    End Sub

    ''' <summary>
    ''' Contact 1 is J, D or T, 2 is K, 3 the clock, 4 is Q and 5 is /Q.
    ''' </summary>
    Private Shared Function FlipFlop(ByVal kind As Byte) As Field
        Dim ea As New EventAllow
        Dim f As New Field(ea)
        Dim s As Soshi = f.AddSoshi(kind, 1, &H401)
        s.Connect(1, 18)
        s.Connect(2, 19)
        s.Connect(3, 0)
        s.Connect(4, 16)
        s.Connect(5, 17)
        f.ResetValue(False)
        ea.Enable(f)
        Return f
    End Function

    ''' <summary>
    ''' Sets the clock to level and gives back Q.
    ''' </summary>
    Private Shared Function Clock(ByVal f As Field, ByVal level As Boolean) As Boolean
        f.connection(3).SetValue(level)
        Return f.connection(4).GetValue
    End Function

    <Theory, InlineData(9, True), InlineData(6, False)>
    Sub DFlipFlopTakesDOnItsEdgeOnly(ByVal kind As Byte, ByVal rising As Boolean)
        Dim f As Field = FlipFlop(kind)
        f.connection(1).SetValue(True)
        Assert.Equal(rising, Clock(f, True))
        Assert.True(Clock(f, False))
        f.connection(1).SetValue(False)
        Assert.Equal(Not rising, Clock(f, True))
        Assert.False(Clock(f, False))
        Assert.True(f.connection(5).GetValue)
    End Sub

    <Theory, InlineData(10, True), InlineData(7, False)>
    Sub TFlipFlopTogglesOnItsEdgeWhileTIsHigh(ByVal kind As Byte, ByVal rising As Boolean)
        Dim f As Field = FlipFlop(kind)
        Dim q As New List(Of Boolean)
        f.connection(1).SetValue(True)
        For Each level As Boolean In {True, False, True, False}
            q.Add(Clock(f, level))
        Next
        f.connection(1).SetValue(False)
        q.Add(Clock(f, True))
        q.Add(Clock(f, False))
        Assert.Equal(If(rising, {True, True, False, False, False, False}, {False, True, True, False, False, False}), q)
    End Sub

    <Theory, InlineData(8), InlineData(5)>
    Sub JKFlipFlopSetsHoldsTogglesAndResets(ByVal kind As Byte)
        Dim f As Field = FlipFlop(kind)
        Dim q As New List(Of Boolean)
        For Each jk In {(True, False), (False, False), (True, True), (False, True), (True, True)}
            f.connection(1).SetValue(jk.Item1)
            f.connection(2).SetValue(jk.Item2)
            Clock(f, True)
            q.Add(Clock(f, False))      'a whole pulse holds one edge of either kind
        Next
        Assert.Equal({True, True, False, False, True}, q)
    End Sub
End Class
