Option Explicit On

Public Class ConsonantShifter
    Inherits KhmerScript

    Public Sub New(ByVal code As Char)
        MyBase.New(code)
    End Sub

    ''' <summary>
    ''' Places this shifter in its buffer slot and returns index + 1 when it can join the
    ''' current cluster. Otherwise it returns index unchanged, so the caller closes the cluster
    ''' before this character. The new state is passed back through currentState.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer() As KhmerScript, ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph(,) As Boolean) As Long
        Try
            ' A state of -1 means no cluster is open yet, so the shifter starts one without
            ' checking the graph.
            If currentState = -1 Then
                buffer(KCCBufferInfo.CONSONANT_SHIFTER) = Me
                currentState = TerminatorGraphInfo.CONSONANT_SHIFTER
                Return index + 1
            End If
            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If
            ' A cluster holds at most one shifter, so a second shifter ends the cluster even
            ' when the graph allows the transition.
            If buffer(KCCBufferInfo.CONSONANT_SHIFTER) Is Nothing Then
                buffer(KCCBufferInfo.CONSONANT_SHIFTER) = Me
                currentState = TerminatorGraphInfo.CONSONANT_SHIFTER
                Return index + 1
            Else
                Return index
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Protected Function isTerminator(ByVal terminatorGraph(,) As Boolean, ByVal currentState As Integer) As Boolean
        Try
            ' Row is the current state and column is the incoming element. A true cell means
            ' the shifter may follow that state. A currentState outside the array throws, and
            ' the error is rethrown with only its message.
            If terminatorGraph(currentState, TerminatorGraphInfo.CONSONANT_SHIFTER) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
