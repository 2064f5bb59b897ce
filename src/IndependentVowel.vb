''' <summary>
''' A vowel written as a letter of its own. It stands as a cluster's base, as a consonant does.
''' </summary>
Public Class IndependentVowel
    Inherits KhmerScript
    ''' <summary>
    ''' The byte and the string it reads as, both from the data file's third and fourth fields.
    ''' </summary>
    Private VS As Byte
    Private EQ As String

    Public Sub New(ByVal code As Char, ByVal vowelsound As Byte, ByVal equivalent As String)
        MyBase.New(code)
        VS = vowelsound
        EQ = equivalent
    End Sub

    ''' <summary>
    ''' Opens a cluster when state is -1. Otherwise it joins only if the graph allows it and the
    ''' cluster has no base in the CONSONANT slot yet.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer() As KhmerScript, ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph(,) As Boolean) As Long
        Try
            If currentState <> -1 Then
                If isTerminator(terminatorGraph, currentState) Then
                    Return index
                End If
                If Not buffer(KCCBufferInfo.CONSONANT) Is Nothing Then
                    Return index
                End If
            End If
            buffer(KCCBufferInfo.CONSONANT) = Me
            currentState = TerminatorGraphInfo.INDEPENDENT_VOWEL
            Return index + 1
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' True when terminatorGraph(currentState, INDEPENDENT_VOWEL) is False.
    ''' </summary>
    Protected Function isTerminator(ByVal terminatorGraph(,) As Boolean, ByVal currentState As Integer) As Boolean
        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.INDEPENDENT_VOWEL) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
