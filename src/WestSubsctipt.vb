''' <summary>
''' Puts a west subscript into the cluster buffer and moves the state, or reports that the cluster
''' has to end before this character.
''' </summary>
Public Class WestSubsctipt
    Inherits Subscript

    Sub New(ByVal code As Char)
        MyBase.New(code)
    End Sub

    Public Overrides Function detectTerminator(ByRef buffer As KhmerScript(), ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph As Boolean(,)) As Long

        Try
            ' A state of -1 means the cluster is empty, so this character always opens it in the
            ' first subscript slot and is consumed by returning index + 1.
            If currentState = -1 Then
                buffer(KCCBufferInfo.SUB_SCRIPT1) = Me
                currentState = TerminatorGraphInfo.WEST_SUBSCRIPT
                Return index + 1
            End If

            ' If the graph forbids this kind after the current state, index comes back unchanged
            ' so the caller starts a new cluster at this character.
            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If

            ' A later west subscript goes only to the second slot. Once that slot is taken, the
            ' cluster ends here.
            If buffer(KCCBufferInfo.SUB_SCRIPT2) Is Nothing Then
                buffer(KCCBufferInfo.SUB_SCRIPT2) = Me
                currentState = TerminatorGraphInfo.WEST_SUBSCRIPT
                Return index + 1
            Else
                Return index
            End If

        Catch ex As Exception
            ' Any failure, such as a state outside the graph's range, is rethrown as a plain
            ' Exception that carries only the message.
            Throw New Exception(ex.Message)
        End Try
    End Function

    Protected Overloads Function isTerminator(ByVal terminatorGraph As Boolean(,), ByVal currentState As Integer) As Boolean

        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.WEST_SUBSCRIPT) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
