Imports System.Windows.Input

Namespace Mvvm
''' <summary>
''' The action and the optional predicate receive the CommandParameter converted to T.
''' </summary>
Public Class RelayCommand(Of T)
    Implements ICommand
    Private Shadows ReadOnly _execute As Action(Of T) = Nothing
    Private Shadows ReadOnly _canExecute As Predicate(Of T) = Nothing

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            ' Only a command with a predicate subscribes to WPF's requery signal. Without one,
            ' CanExecute is always True, so there is nothing to refresh.
            If _canExecute IsNot Nothing Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler

        RemoveHandler(ByVal value As EventHandler)
            If _canExecute IsNot Nothing Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            ' Raising this makes WPF requery every command, not only this one.
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event

    Public Sub New(ByVal execute As Action(Of T))
        Me.New(execute, Nothing)
    End Sub

    Public Sub New(ByVal execute As Action(Of T), ByVal canExecute As Predicate(Of T))
        ' canExecute may be Nothing, which means always executable; execute may not be Nothing.
        If execute Is Nothing Then Throw New ArgumentNullException("execute")

        _execute = execute
        _canExecute = canExecute
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        ' The Object parameter is converted to T implicitly. An incompatible value throws
        ' InvalidCastException, and Nothing becomes T's default for value types.
        Return If(_canExecute Is Nothing, True, _canExecute(parameter))
    End Function

    ''' <summary>
    ''' This does not consult CanExecute, so code that calls Execute directly must check CanExecute
    ''' first.
    ''' </summary>
    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        _execute(parameter)
    End Sub
End Class

''' <summary>
''' This variant ignores the CommandParameter in both CanExecute and Execute.
''' </summary>
Public Class RelayCommand
    Implements ICommand
    Private ReadOnly _execute As Action

    Public Shadows ReadOnly _canExecute As Func(Of Boolean)
    Public Shadows Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            If _canExecute IsNot Nothing Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler

        RemoveHandler(ByVal value As EventHandler)
            If _canExecute IsNot Nothing Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event
    Public Sub New(ByVal execute As Action)
        Me.New(execute, Nothing)
    End Sub

    Public Sub New(ByVal execute As Action, ByVal canExecute As Func(Of Boolean))
        If execute Is Nothing Then Throw New ArgumentNullException("execute")

        _execute = execute
        _canExecute = canExecute
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        Return If(_canExecute Is Nothing, True, _canExecute())
    End Function

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        _execute()
    End Sub
End Class
End Namespace
