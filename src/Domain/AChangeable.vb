' Base class that lets derived objects announce property changes to data-binding listeners through
' INotifyPropertyChanged.
Imports System.ComponentModel

Namespace Domain
    Public Class AChangeable
        Implements INotifyPropertyChanged

#Region "EVents"

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

#Region "Functions"

        ''' <summary>
        ''' Derived setters call this with the changed property's name; RaiseEvent does nothing when
        ''' no handler is attached.
        ''' </summary>
        Protected Sub Notify(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

#End Region

    End Class
End Namespace
