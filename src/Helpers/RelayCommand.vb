' Adapts an action and an optional predicate to ICommand: bound controls ask CanExecute, call
' Execute, and re-query whenever the CommandManager raises RequerySuggested.
Imports System.Windows.Input

Namespace Helpers
Public Class RelayCommand
    Implements ICommand

#Region "Fields"

    ReadOnly _execute As Action(Of Object)
    ReadOnly _canExecute As Predicate(Of Object)

#End Region ' Fields

#Region "Constructors"

    Public Sub New(ByVal execute As Action(Of Object))
        ' A Nothing predicate makes CanExecute return True for every parameter.
        Me.New(execute, Nothing)
    End Sub
    Public Sub New(ByVal execute As Action(Of Object), ByVal canExecute As Predicate(Of Object))

        ' Only the action is required; the predicate may be missing.
        If execute Is Nothing Then
            Throw New ArgumentNullException("execute")
        End If

        _execute = execute
        _canExecute = canExecute
    End Sub

#End Region ' Constructors

#Region "ICommand Members"

    <System.Diagnostics.DebuggerStepThrough()>
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        Return If(_canExecute Is Nothing, True, _canExecute(parameter))
    End Function

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            ' Handlers go to the global RequerySuggested event instead of being stored here, so
            ' re-evaluation follows the command manager's own timing.
            AddHandler CommandManager.RequerySuggested, value
        End AddHandler

        RemoveHandler(value As EventHandler)
            RemoveHandler CommandManager.RequerySuggested, value
        End RemoveHandler

        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        ' The predicate is not consulted here, so calling Execute directly runs the action even
        ' when CanExecute would be False.
        _execute(parameter)
    End Sub

#End Region ' ICommand Members

End Class
End Namespace
