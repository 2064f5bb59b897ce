Public Class Subscript
    Inherits KhmerScript

    Sub New(ByVal code As Char)
        MyBase.New(code)
    End Sub
    ''' <summary>
    ''' The body is empty, so this returns 0. The subscript kinds used for splitting override it.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer As KhmerScript(), ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph As Boolean(,)) As Long
    End Function
End Class
