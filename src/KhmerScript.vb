''' <summary>
''' Base for every entry in the character dictionary. Each subclass decides through detectTerminator
''' whether its character joins the current cluster.
''' </summary>
Public MustInherit Class KhmerScript

    Protected c As Char

    Public Sub New(ByVal code As Char)
        c = code
    End Sub

    Public Property code() As Object
        Get
            Return c
        End Get
        Set(ByVal value As Object)
            ' The setter relies on implicit conversion from Object to Char, so a value that does
            ' not convert to Char fails here.
            c = value
        End Set
    End Property

    ''' <summary>
    ''' Fills a buffer slot and updates currentState. Returns index + 1 when the character is taken,
    ''' or index when the cluster ends before it.
    ''' </summary>
    Public MustOverride Function detectTerminator(ByRef buffer As KhmerScript(), _
                                                  ByRef currentState As Integer, _
                                                  ByVal index As Long, _
                                                  ByVal terminatorGraph As Boolean(,)) As Long

End Class
