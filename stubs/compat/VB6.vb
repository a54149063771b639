' Stand-in for the VB6 compatibility library's FixedLengthString, which Mono lacks: only what
' main_win.vb calls.
Namespace VB6
    Public Class FixedLengthString
        Private ReadOnly length As Integer
        Private text As String

        ' Starts as that many Chr(0), as VB6 does.
        Public Sub New(ByVal length As Integer)
            Me.length = length
            text = New String(ChrW(0), length)
        End Sub

        ' An assignment is padded with spaces or cut to the length.
        Public Property Value() As String
            Get
                Return text
            End Get
            Set(ByVal value As String)
                text = Left(value & Space(length), length)
            End Set
        End Property
    End Class
End Namespace
