Option Explicit On


''' <summary>
''' Represents a consonant, with the attributes its definition supplies. CharacterRecognizer
''' reads SubPosition from it to choose the subscript form after COEUNG.
''' </summary>
Public Class Consonant
    Inherits KhmerScript
    ''' <summary>
    ''' These backing fields hold the constructor values as given, with no validation. The
    ''' properties below can overwrite them.
    ''' </summary>
    Private VS As Byte
    Private G As Byte
    Private T As Boolean
    Private SS As Boolean
    Private SP As Byte
    Private CC As Char

    Public Sub New(ByVal code As Char, ByVal vowelsound As Byte, ByVal group As Byte, ByVal tamroutable As Boolean, ByVal soundshiftable As Boolean, ByVal subPosition As Byte, ByVal correspondentChar As Char)
        MyBase.New(code)
        VS = vowelsound
        G = group
        T = tamroutable
        SS = soundshiftable
        SP = subPosition
        CC = correspondentChar
    End Sub

    ''' <summary>
    ''' This overload leaves CC at the Char default, so CoChar returns that default unless it is
    ''' set later.
    ''' </summary>
    Public Sub New(ByVal code As Char, ByVal vowelsound As Byte, ByVal group As Byte, ByVal tamroutable As Boolean, ByVal soundshiftable As Boolean, ByVal subPosition As Byte)
        MyBase.New(code)
        VS = vowelsound
        G = group
        T = tamroutable
        SS = soundshiftable
        SP = subPosition
    End Sub

    ''' <summary>
    ''' Opens a cluster when state is -1. Otherwise the consonant joins only if the graph allows
    ''' it and the cluster has no consonant yet. For example, after one consonant the state is
    ''' CONSONANT, and a second consonant ends the cluster when graph(CONSONANT, CONSONANT) is
    ''' false. Even if that cell is true, the filled slot still ends the cluster.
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
            ' Reached only at cluster start or after both checks pass. The consonant becomes
            ' the cluster's consonant and the index moves past it.
            buffer(KCCBufferInfo.CONSONANT) = Me
            currentState = TerminatorGraphInfo.CONSONANT
            Return index + 1
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the graph forbids a consonant after currentState. An out-of-range
    ''' state throws, and the error is rethrown with only its message.
    ''' </summary>
    Protected Function isTerminator(ByVal terminatorGraph(,) As Boolean, ByVal currentState As Integer) As Boolean
        Try
            If terminatorGraph(currentState, TerminatorGraphInfo.CONSONANT) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Property VowelSound() As Byte
        Get
            Return VS
        End Get
        Set(ByVal Value As Byte)
            VS = Value
        End Set
    End Property

    Public Property Group() As Byte
        Get
            Return G
        End Get
        Set(ByVal Value As Byte)
            G = Value
        End Set
    End Property

    Public Property Tamroutable() As Boolean
        Get
            Return T
        End Get
        Set(ByVal Value As Boolean)
            T = Value
        End Set
    End Property

    Public Property SoundShiftable() As Boolean
        Get
            Return SS
        End Get
        Set(ByVal Value As Boolean)
            SS = Value
        End Set
    End Property

    ''' <summary>
    ''' CharacterRecognizer compares this value with the KhmerTypeset subscript constants. Any
    ''' other value causes a COEUNG pair to produce no element.
    ''' </summary>
    Public Property SubPosition() As Byte
        Get
            Return SP
        End Get
        Set(ByVal Value As Byte)
            SP = Value
        End Set
    End Property

    Public Property CoChar() As Char
        Get
            Return CC
        End Get
        Set(ByVal Value As Char)
            CC = Value
        End Set
    End Property


End Class
