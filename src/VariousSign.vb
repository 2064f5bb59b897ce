Public Class VariousSign
    Inherits KhmerScript

    ''' <summary>
    ''' Public flag taken from the data file's third field when ReaderEngine builds the entry.
    ''' </summary>
    Public Omittable As Boolean
    Sub New(ByVal code As Char, ByVal omittable As Boolean)
        MyBase.New(code)
        Me.Omittable = omittable
    End Sub
    ''' <summary>
    ''' Unlike the single-slot kinds, up to two signs can sit in one cluster.
    ''' </summary>
    Public Overrides Function detectTerminator(ByRef buffer() As KhmerScript, ByRef currentState As Integer, ByVal index As Long, ByVal terminatorGraph(,) As Boolean) As Long

        Try
            ' An empty cluster takes the sign in the first sign slot.
            If currentState = -1 Then
                buffer(KCCBufferInfo.VARIOUS_SIGN_1) = Me
                currentState = TerminatorGraphInfo.VARIOUS_SIGN
                Return index + 1
            End If

            ' A forbidden transition from the current state returns index so the sign opens the
            ' next cluster.
            If isTerminator(terminatorGraph, currentState) Then
                Return index
            End If

            ' The first free slot of VARIOUS_SIGN_1 and VARIOUS_SIGN_2 takes the sign and keeps
            ' the state at VARIOUS_SIGN.
            If buffer(KCCBufferInfo.VARIOUS_SIGN_1) Is Nothing Then
                buffer(KCCBufferInfo.VARIOUS_SIGN_1) = Me
                currentState = TerminatorGraphInfo.VARIOUS_SIGN
                Return index + 1
            End If

            If buffer(KCCBufferInfo.VARIOUS_SIGN_2) Is Nothing Then
                buffer(KCCBufferInfo.VARIOUS_SIGN_2) = Me
                currentState = TerminatorGraphInfo.VARIOUS_SIGN
                Return index + 1
            End If

            ' With both slots full, a third sign is not consumed and starts a new cluster.
            Return index

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' For example, if terminatorGraph(VARIOUS_SIGN, VARIOUS_SIGN) is False, two signs cannot
    ''' follow each other even though two slots exist.
    ''' </summary>
    Protected Overloads Function isTerminator(ByVal terminatorGraph As Boolean(,), ByVal currentState As Integer) As Boolean

        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.VARIOUS_SIGN) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
