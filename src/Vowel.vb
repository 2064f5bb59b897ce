Public Class Vowel
    Inherits KhmerScript
    ''' <summary>
    ''' Openness flag handed in by each vowel subclass from the data file's third field.
    ''' </summary>
    Protected open As Boolean
    Sub New(ByVal code As Char, ByVal openVowel As Boolean)
        MyBase.New(code)
        open = openVowel
    End Sub
    ''' <summary>
    ''' Returns Nothing, which is 0 as a Long. The positional vowel subclasses override it.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer() As KhmerScript, ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph(,) As Boolean) As Long
        Return Nothing
    End Function
End Class
