Imports System.Windows
Imports System.Windows.Input
Imports CalroDor.Domain
Imports CalroDor.Settings
Imports CalroDor.ViewModel
Imports BrateNoNotificationModule

Public Class ERequestSubmissionInformationDialog

    Public Event OnSubmissionInformationChanged As EventHandler(Of Domain.ERecordingEventArgs(Of ERequestSubmissionInformation))

    Public Sub New(submissionInformation As ERequestSubmissionInformation)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim submissionViewModel As New ERequestSubmissionViewModel(submissionInformation)
        ' Re-raise the view model's event from the dialog so callers subscribe here. The sender
        ' passed on is the view model's, not the dialog.
        AddHandler submissionViewModel.SubmissionInformationChanged, Sub(o, e)
                                                                         RaiseEvent OnSubmissionInformationChanged(o, e)
                                                                     End Sub

        ' The focus and close handlers cast DataContext back to this view model type, so it must
        ' stay this type.
        Me.DataContext = submissionViewModel

    End Sub

    Private Sub TextBox_GotFocus(sender As Object, e As RoutedEventArgs)

        ' Sets this submisison information object to dirty, in order for it to rewrite it's configuration
        ' when changing between TabItems
        Dim submissionViewModel = CType(Me.DataContext, ERequestSubmissionViewModel)
        If Not submissionViewModel Is Nothing Then
            submissionViewModel.SubmissionInformation.SetToDirty()
        End If

    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs)

        ' Triggers the submissionchanged event if something has changed
        Dim submissionViewModel = CType(Me.DataContext, ERequestSubmissionViewModel)
        If Not submissionViewModel Is Nothing Then
            submissionViewModel.Closing()
        End If

    End Sub

    Private Sub ERequestSubmissionInformationDialog_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.Key
            Case Key.Enter
                ' Closing with Enter still runs Window_Closed, so it makes the same Closing call
                ' as any other close.
                Me.Close()
        End Select
    End Sub

End Class
