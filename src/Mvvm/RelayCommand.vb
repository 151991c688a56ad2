Imports System.Windows.Input

Namespace ViewModel.Mvvm
	
	''' <summary>
	''' A command whose sole purpose is to 
	''' relay its functionality to other
	''' objects by invoking delegates. The
	''' default return value for the CanExecute
	''' method is 'true'.
	''' </summary>
	Public Class RelayCommand(Of T)
		Implements ICommand
		#Region "Fields"

		ReadOnly _execute As Action(Of T) = Nothing
		ReadOnly _canExecute As Predicate(Of T) = Nothing

		#End Region ' Fields

		#Region "Constructors"

		''' <summary>
		''' Creates a new command that can always execute.
		''' </summary>
		''' <param name="execute">The execution logic.</param>
		Public Sub New(execute As Action(Of T))
			' A null predicate means CanExecute always returns True and no requery subscription is
			' made.
			Me.New(execute, Nothing)
		End Sub

		''' <summary>
		''' Creates a new command.
		''' </summary>
		''' <param name="execute">The execution logic.</param>
		''' <param name="canExecute">The execution status logic.</param>
		Public Sub New(execute As Action(Of T), canExecute As Predicate(Of T))
			If execute Is Nothing Then
				Throw New ArgumentNullException("execute")
			End If

			_execute = execute
			_canExecute = canExecute
		End Sub

		#End Region ' Constructors

		#Region "ICommand Members"

		<System.Diagnostics.DebuggerStepThrough()> _
		Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
			' CType throws InvalidCastException when the parameter cannot convert to T.
			Return If(_canExecute Is Nothing, True, _canExecute(CType(parameter, T)))
		End Function

		Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
			AddHandler(value As EventHandler)
				' Without a predicate the answer never changes, so handlers are dropped instead of
				' subscribed.
				If _canExecute IsNot Nothing Then
					' CommandManager keeps RequerySuggested handlers only weakly, so the
					' subscriber must hold its own reference to the handler.
					AddHandler CommandManager.RequerySuggested, value
				End If
			End AddHandler
			RemoveHandler(value As EventHandler)
				If _canExecute IsNot Nothing Then
					RemoveHandler CommandManager.RequerySuggested, value
				End If
			End RemoveHandler
			RaiseEvent(sender As Object, e As EventArgs)
				' Asks WPF to requery every command, not just this one.
				CommandManager.InvalidateRequerySuggested()
			End RaiseEvent
		End Event

		Public Sub Execute(parameter As Object) Implements ICommand.Execute
			_execute(CType(parameter, T))
		End Sub

		#End Region ' ICommand Members
	End Class

	''' <summary>
	''' A command whose sole purpose is to 
	''' relay its functionality to other
	''' objects by invoking delegates. The
	''' default return value for the CanExecute
	''' method is 'true'.
	''' </summary>
	Public Class RelayCommand
		Implements ICommand
		#Region "Fields"

		ReadOnly _execute As Action
		ReadOnly _canExecute As Func(Of Boolean)

		#End Region ' Fields

		#Region "Constructors"

		''' <summary>
		''' Creates a new command that can always execute.
		''' </summary>
		''' <param name="execute">The execution logic.</param>
		Public Sub New(execute As Action)
			Me.New(execute, Nothing)
		End Sub

		''' <summary>
		''' Creates a new command.
		''' </summary>
		''' <param name="execute">The execution logic.</param>
		''' <param name="canExecute">The execution status logic.</param>
		Public Sub New(execute As Action, canExecute As Func(Of Boolean))
			If execute Is Nothing Then
				Throw New ArgumentNullException("execute")
			End If

			_execute = execute
			_canExecute = canExecute
		End Sub

		#End Region ' Constructors

		#Region "ICommand Members"

		<System.Diagnostics.DebuggerStepThrough()> _
		Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
			' The parameter is ignored, and only the parameterless predicate decides.
			Return If(_canExecute Is Nothing, True, _canExecute())
		End Function

		Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
			AddHandler(value As EventHandler)
				If _canExecute IsNot Nothing Then
					AddHandler CommandManager.RequerySuggested, value
				End If
			End AddHandler
			RemoveHandler(value As EventHandler)
				If _canExecute IsNot Nothing Then
					RemoveHandler CommandManager.RequerySuggested, value
				End If
			End RemoveHandler
			RaiseEvent(sender As Object, e As EventArgs)
				CommandManager.InvalidateRequerySuggested()
			End RaiseEvent
		End Event

		Public Sub Execute(parameter As Object) Implements ICommand.Execute
			' The parameter is ignored.
			_execute()
		End Sub

		#End Region ' ICommand Members
	End Class
End Namespace
