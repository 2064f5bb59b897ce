Public Class ROBAT
    Inherits KhmerScript

    Sub New(ByVal code As Char)
        MyBase.New(code)
    End Sub
    ''' <summary>
    ''' The robat has a single slot of its own, so one cluster can take at most one.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer() As KhmerScript, ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph(,) As Boolean) As Long

        Try
            ' An empty cluster takes the robat and sets the state to ROBAT, which is 13 in the
            ' graph.
            If currentState = -1 Then
                buffer(KCCBufferInfo.ROBAT) = Me
                currentState = TerminatorGraphInfo.ROBAT
                Return index + 1
            End If

            ' If the graph has no edge from the current state to ROBAT, index is returned so the
            ' caller closes the cluster here.
            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If

            ' A second robat returns index, which ends the cluster before it.
            If buffer(KCCBufferInfo.ROBAT) Is Nothing Then
                buffer(KCCBufferInfo.ROBAT) = Me
                currentState = TerminatorGraphInfo.ROBAT
                Return index + 1
            Else
                Return index
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    Protected Overloads Function isTerminator(ByVal terminatorGraph As Boolean(,), ByVal currentState As Integer) As Boolean

        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.ROBAT) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
