' Edits a Settings.ClientInformation through a ClientViewModel set as the window's DataContext,
' and re-raises the view model's ClientInformationChanged as this dialog's
' OnClientInformationChanged. TextBox_GotFocus flags the information as dirty, Window_Closed calls
' the view model's Closing, and pressing Enter closes the window.
Imports CalroDor.Settings
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports CalroDor.Domain

''' <summary>
''' Interaction logic for ClientInformationDialog.xaml
''' </summary>
Partial Public Class ClientInformationDialog
    Inherits Window

    Event OnClientInformationChanged As EventHandler(Of Domain.ERecordingEventArgs(Of Settings.ClientInformation))

    Sub New(ByVal clientInformation As Settings.ClientInformation)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim clientViewModel As New ViewModel.ClientViewModel(clientInformation)

        ' The sender and arguments are passed through unchanged, so listeners receive the
        ' ClientViewModel as sender rather than the dialog.
        AddHandler clientViewModel.ClientInformationChanged, Sub(o, e)
                                                                 ' sync changes to parent attributes
                                                                 RaiseEvent OnClientInformationChanged(o, e)
                                                             End Sub


        Me.DataContext = clientViewModel
    End Sub

    Private Sub TextBox_GotFocus(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim context = DirectCast(Me.DataContext, ViewModel.ClientViewModel)
        If context IsNot Nothing Then
            ' SetToDirty runs as soon as a text box gains focus, before any text is typed, so just
            ' entering a field counts.
            context.ClientInformation.SetToDirty()
        End If
    End Sub

    Private Sub Window_Closed(sender As Object, e As EventArgs)
        ' DirectCast throws if DataContext holds another type; the Nothing check only covers an
        ' unset DataContext.
        Dim context = DirectCast(Me.DataContext, ViewModel.ClientViewModel)
        If context IsNot Nothing Then
            context.Closing()
        End If
    End Sub

    Private Sub ClientInformationDialog_KeyDown(sender As Object, e As Input.KeyEventArgs) Handles Me.KeyDown
        Select Case e.Key
            Case Key.Enter
                ' Only Enter is handled; every other key passes through untouched.
                Me.Close()
        End Select
    End Sub
End Class
