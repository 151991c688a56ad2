' Wraps the given TaxWiseSubmissionInformation in a view model, sets it as the window's
' DataContext and re-raises the view model's change notification as this dialog's own event. The
' focus and close handlers cast DataContext back to that view model, so replacing DataContext with
' another type makes them throw.
Imports System.Windows
Imports System.Windows.Input
Imports CalroDor.Domain
Imports CalroDor.Settings
Imports CalroDor.ViewModel

Partial Public Class TaxWiseSubmissionInformationDialog

    Public Sub New(submissionInformation As TaxWiseSubmissionInformation)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim viewModel = New Viewmodel.TaxWiseSubmissionViewModel(submissionInformation)
        ' Forwards the view model's sender and arguments as they are, so handlers see the view
        ' model, not the dialog, as sender.
        AddHandler viewModel.SubmissionInformationChanged, Sub(o As Object, e As Domain.ERecordingEventArgs(Of TaxWiseSubmissionInformation))
                                                               RaiseEvent OnSubmissionInformationChanged(o, e)
                                                           End Sub
        DataContext = viewModel
    End Sub

    Public Event OnSubmissionInformationChanged As EventHandler(Of Domain.ERecordingEventArgs(Of TaxWiseSubmissionInformation))

    Private Sub TextBox_GotFocus(sender As Object, e As RoutedEventArgs)
        ' A Nothing DataContext casts to Nothing and is skipped by the check below, so focusing a
        ' text box then does nothing.
        Dim viewModel = DirectCast(Me.DataContext, TaxWiseSubmissionViewModel)
        If viewModel IsNot Nothing Then
            viewModel.SubmissionInformation.SetToDirty()
        End If
    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs)
        Dim viewModel = DirectCast(Me.DataContext, TaxWiseSubmissionViewModel)
        If viewModel IsNot Nothing Then
            viewModel.Closing()
        End If
    End Sub

    Private Sub TaxWiseSubmissionInformationDialog_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.Key
            Case Key.Enter
                ' Pressing Enter anywhere in the window closes it; the key event is not marked as
                ' handled.
                Me.Close()
        End Select
    End Sub
End Class
