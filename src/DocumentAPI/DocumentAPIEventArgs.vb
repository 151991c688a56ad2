Namespace DocumentAPI
''' <summary>
''' Just the event args for doc api.
''' </summary>
Public Class DocumentAPIEventArgs(Of T)
    Inherits EventArgs

    Private _objectValue As T = Nothing

    Public ReadOnly Property Value() As T
        Get
            Return _objectValue
        End Get
    End Property

    ''' <summary>
    ''' The value is fixed at construction and exposed only through Value.
    ''' </summary>
    Public Sub New(ByVal value As T)
    _objectValue = value
    End Sub
End Class
End Namespace
