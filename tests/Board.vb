''' <summary>
''' Drives EditorForm as a user does: its buttons and menus, and clicks on dots of the board.
''' </summary>
Module Board
    Private ReadOnly MouseClick As MethodInfo = GetType(EditorForm).GetMethod("PictureBox_MouseClick", BindingFlags.NonPublic Or BindingFlags.Instance)
    Private ReadOnly MouseMove As MethodInfo = GetType(EditorForm).GetMethod("PictureBox_MouseMove", BindingFlags.NonPublic Or BindingFlags.Instance)

    Function Editor() As EditorForm
        Dim ef As New EditorForm
        ef.Show()
        Return ef
    End Function

    Sub Click(ByVal ef As EditorForm, ByVal x As Integer, ByVal y As Integer)
        MouseClick.Invoke(ef, New Object() {ef.PictureBox, New MouseEventArgs(MouseButtons.Left, 1, x * 10 + 5, y * 10 + 5, 0)})
    End Sub

    Sub Drag(ByVal ef As EditorForm, ByVal x As Integer, ByVal y As Integer)
        MouseMove.Invoke(ef, New Object() {ef.PictureBox, New MouseEventArgs(MouseButtons.Left, 0, x * 10 + 5, y * 10 + 5, 0)})
    End Sub

    Sub Wire(ByVal ef As EditorForm, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ef.Button6.PerformClick()
        Click(ef, x1, y1)
        Click(ef, x2, y2)
    End Sub

    ''' <summary>
    ''' Input-0 at (5, 10) and Input-1 at (5, 14) wired to an AND at (20, 12), whose output is wired
    ''' to Output-0 at (35, 12).
    ''' </summary>
    Function AndBoard() As EditorForm
        Dim ef As EditorForm = Editor()
        ef.Button15.PerformClick()
        Click(ef, 5, 10)
        Click(ef, 5, 14)
        ef.Button1.PerformClick()
        Click(ef, 20, 12)
        ef.Button16.PerformClick()
        Click(ef, 35, 12)
        Wire(ef, 10, 10, 16, 11)
        Wire(ef, 10, 14, 16, 13)
        Wire(ef, 25, 12, 31, 12)
        Return ef
    End Function

    Function Elements(ByVal df As DrawingField) As DrawingSoshi()
        Dim placed() As DrawingField.DS = df.GetSaveData(0, 0, 127, 127).DSs
        Return df.Soshis.Take(If(placed Is Nothing, 0, placed.Length)).ToArray()
    End Function

    ''' <summary>
    ''' Once a form whose type is named typeName opens (a modal dialog, say), hands it to answer.
    ''' Stopping the timer that it gives back stops the wait.
    ''' </summary>
    Function WhenOpen(ByVal typeName As String, ByVal answer As Action(Of Form)) As Timer
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.GetType().Name = typeName)
                                If f IsNot Nothing Then
                                    tm.Stop()
                                    answer(f)
                                End If
                            End Sub
        tm.Start()
        Return tm
    End Function

    Function Pixel(ByVal ef As EditorForm, ByVal px As Integer, ByVal py As Integer) As Integer
        Return DirectCast(ef.df.DImage, Bitmap).GetPixel(px, py).ToArgb()
    End Function
End Module

''' <summary>
''' Closes every form a test left open, the newest first.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).Reverse().ToList()
            f.Dispose()
        Next
    End Sub
End Class
