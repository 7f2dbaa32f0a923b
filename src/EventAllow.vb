''' <summary>
''' Holds the on/off switch shared by a field tree; enabling it also runs the given field's elements
''' once.
''' </summary>
Public Class EventAllow
    Dim Value
    Sub New()
        Value = False
    End Sub
    Sub Enable(ByVal sf As Field)
        Value = True
        sf.FirstRun()
    End Sub
    Sub Disable()
        Value = False
    End Sub
    Function read() As Boolean
        Return Value
    End Function

End Class
