' Wraps the given DocumentAPIInformation in a view model, sets it as the window's DataContext and
' re-raises the view model's change notification as this dialog's own event. The focus and close
' handlers read that view model back from DataContext, so DataContext must keep holding it.
Imports System.Windows
Imports System.Windows.Input
Imports CalroDor.Domain
Imports CalroDor.Settings
Imports CalroDor.ViewModel

Partial Public Class DocumentAPIInformationDialog

    Public Sub New(documentAPIInformation As CalroDor.Settings.DocumentAPIInformation)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim viewModel = New Viewmodel.DocumentAPIInformationViewModel(documentAPIInformation)
        ' The original sender is passed on unchanged, so subscribers receive the view model as
        ' sender, not this dialog.
        AddHandler viewModel.DocumentAPIInformationChanged, Sub(o As Object, e As DocumentAPIEventArgs(Of DocumentAPIInformation))
                                                                RaiseEvent OnDocumentAPIInformationChanged(o, e)
                                                            End Sub
        DataContext = viewModel
    End Sub

    Public Event OnDocumentAPIInformationChanged As EventHandler(Of DocumentAPIEventArgs(Of DocumentAPIInformation))

    Private Sub TextBox_GotFocus(sender As Object, e As RoutedEventArgs)
        ' DirectCast gives Nothing when DataContext is Nothing, which the check below guards
        ' against; a DataContext of any other type throws here.
        Dim viewModel = DirectCast(Me.DataContext, DocumentAPIInformationViewModel)
        If viewModel IsNot Nothing Then
            viewModel.DocumentAPIInformation.SetToDirty()
        End If
    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs)
        Dim viewModel = DirectCast(Me.DataContext, DocumentAPIInformationViewModel)
        If viewModel IsNot Nothing Then
            viewModel.Closing()
        End If
    End Sub

    Private Sub DocumentAPIInformationDialog_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.Key
            Case Key.Enter
                ' Enter closes the dialog even while a text box has focus; this handler does
                ' nothing for other keys.
                Me.Close()
        End Select
    End Sub
End Class
