' Generic event-argument wrapper that carries one value of any type, set once by the constructor
' and exposed read-only.
Namespace Domain
    Public Class DocumentAPIEventArgs(Of T)
        Inherits EventArgs

        Private _objectValue As T = Nothing
        Public ReadOnly Property Value As T
            Get
                Return _objectValue
            End Get
        End Property

        Public Sub New(ByVal value As T)
            _objectValue = value
        End Sub

    End Class
End Namespace
