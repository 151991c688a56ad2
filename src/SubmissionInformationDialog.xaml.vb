Imports System.Windows
Imports System.Windows.Input
Imports CalroDor.Domain
Imports CalroDor.Settings
Imports CalroDor.ViewModel
Imports BrateNoNotificationModule

Public Class SubmissionInformationDialog

    Public Event OnSubmissionInformationChanged As EventHandler(Of Domain.ERecordingEventArgs(Of SubmissionInformation))

    Public Sub New(submissionInformation As SubmissionInformation)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim submissionViewModel As New SubmissionViewModel(submissionInformation)
        ' Forward the view model's change event from the dialog. The sender is passed through
        ' unchanged, so it is not this dialog.
        AddHandler submissionViewModel.SubmissionInformationChanged, Sub(o, e)
                                                                         RaiseEvent OnSubmissionInformationChanged(o, e)
                                                                     End Sub

        ' TextBox_GotFocus and Window_Closed cast DataContext back to SubmissionViewModel, so it
        ' must stay this type.
        Me.DataContext = submissionViewModel

    End Sub

    Private Sub TextBox_GotFocus(sender As Object, e As RoutedEventArgs)

        ' Sets this submisison information object to dirty, in order for it to rewrite it's configuration
        ' when changing between TabItems
        Dim submissionViewModel = CType(Me.DataContext, SubmissionViewModel)
        If Not submissionViewModel Is Nothing Then
            submissionViewModel.SubmissionInformation.SetToDirty()
        End If

    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs)

        ' Triggers the submissionchanged event if something has changed
        Dim submissionViewModel = CType(Me.DataContext, SubmissionViewModel)
        If Not submissionViewModel Is Nothing Then
            submissionViewModel.Closing()
        End If

    End Sub

    Private Sub SubmissionInformationDialog_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.Key
            Case Key.Enter
                ' Enter closes the dialog and so goes through Window_Closed, making the same
                ' Closing call as any other close.
                Me.Close()
        End Select
    End Sub

End Class
