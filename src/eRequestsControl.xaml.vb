' Lets a user send eRequest calls and view or save the text they return. Submission details come
' in through SetSubmissionInfo and package text through SetSelectedFileContents, and both must be
' set before Send needs them. On Send the credentials are validated, the source type is read from
' the radio buttons and the call type from the selected list item's tag. An eRequestProxy built
' from these runs the call, and its text or any exception message goes to the result box, which
' Save writes to a chosen file.
Option Strict On

Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports DocuPro_eRequest_Portal.Authentication
Imports CalroDor.Domain
Imports CalroDor.Settings
Imports DocuPro_eRecording_Portal.Domain


Partial Public Class eRequestsControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Set only through SubmissionInfo or SetSubmissionInfo; while it is Nothing, Send reports an
    ''' error message instead of calling.
    ''' </summary>
    Private _submissionInformation As ERequestSubmissionInformation
    ''' <summary>
    ''' Raw package text, read only by the SubmitERequest call, where it is used as a format string.
    ''' </summary>
    Private _packageFileContents As String

    Public Property SubmissionInfo() As ERequestSubmissionInformation
        Get
            Return _submissionInformation
        End Get
        Set(ByVal value As ERequestSubmissionInformation)
            _submissionInformation = value
        End Set
    End Property

    Public Property PackageFileContents() As String
        Get
            Return _packageFileContents
        End Get
        Set(ByVal value As String)
            _packageFileContents = value
        End Set
    End Property

    ''' <summary>
    ''' Backed directly by the text box, so only this setter raises PropertyChanged; typing into the
    ''' box does not.
    ''' </summary>
    Public Property InputText() As String
        Get
            Return InputTextBox.Text
        End Get
        Set(ByVal value As String)
            InputTextBox.Text = value
            Notify("InputText")
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Has an event-handler signature so it can be attached to an event; it keeps only the event's
    ''' Value.
    ''' </summary>
    Public Sub SetSubmissionInfo(ByVal sender As Object, ByVal e As Domain.ERecordingEventArgs(Of ERequestSubmissionInformation))
        SubmissionInfo = e.Value
    End Sub

    Public Sub SetSelectedFileContents(ByVal packageFileContents As String)
        Me.PackageFileContents = packageFileContents
    End Sub

    Private Sub SendButton_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles SendButton.Click
        Try
            ' A missing submission info or a failed credential check is shown in the result box.
            generateCredentials(SubmissionInfo)
            Dim result = String.Empty

            Dim selectedSourceType As SourceType
            ' If neither button is checked, selectedSourceType keeps its enum default of zero.
            If RadioButtonPlugin.IsChecked.Value Then
                selectedSourceType = SourceType.LocalPlugin
            ElseIf RadioButtonWebService.IsChecked.GetValueOrDefault() Then
                selectedSourceType = SourceType.BasicService
            End If

            Dim selectedCallItem = CType(CallTypeListBox.SelectedItem, ListBoxItem)
            ' The item's Tag must hold the integer value of an ERequestSubmissionType; no
            ' selection or a non-numeric tag throws, and the catch shows the message.
            Dim selectedCallType = CType(Integer.Parse(CStr(selectedCallItem.Tag)), ERequestSubmissionType)

            Dim eRequestProxy = New eRequestProxy(SubmissionInfo, selectedSourceType)

            Select Case selectedCallType
                Case ERequestSubmissionType.GetForms
                    result = eRequestProxy.GetForms()
                Case ERequestSubmissionType.GetFormFields
                    ' CInt turns the input box text into the id, so "12" becomes 12; text that is
                    ' not numeric throws and is reported through the catch.
                    result = eRequestProxy.GetFormFields(CInt(InputText))
                Case ERequestSubmissionType.GetFieldValueOptions
                    result = eRequestProxy.GetFieldValueOptions(CInt(InputText))
                Case ERequestSubmissionType.SubmitERequest
                    ' The package is a composite format string: {0} becomes the escaped username
                    ' and {1} the escaped password. Any literal braces in it must be doubled, or
                    ' String.Format throws a FormatException.
                    Dim updatedPackageFileContents = FormatXMlPackage(_packageFileContents, SubmissionInfo)
                    result = eRequestProxy.SubmitERequest(updatedPackageFileContents)
            End Select
            ' A call type with no matching case leaves result empty, so the result box is cleared.
            displayResult(result)
        Catch ex As Exception
            displayResult(ex.Message)
        End Try
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles SaveButton.Click
        Using saveFileDialog = New System.Windows.Forms.SaveFileDialog()
            If saveFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' FileMode.Create replaces any existing file, and cancelling the dialog writes
                ' nothing.
                Using fs As New FileStream(saveFileDialog.FileName, FileMode.Create, FileAccess.ReadWrite)
                    ' The bytes are written in the system's default encoding.
                    Dim contents = Encoding.Default.GetBytes(ResultTextBlock.Text)
                    fs.Write(contents, 0, contents.Length)
                    fs.Flush()
                    fs.Close()
                End Using
            End If
        End Using
    End Sub

    Private Sub generateCredentials(submissionInformation As ERequestSubmissionInformation)
        ' The check reads the field, which Send also passes as the parameter, so a null here stops
        ' before Validate is reached.
        If (_submissionInformation Is Nothing) Then
            Throw New NullReferenceException("The Submission information is not set.")
        End If
        Dim userAuthenticationValidator = New UserAuthenticationValidator()
        ' Nothing is returned from Validate here, so only an exception from it stops Send.
        userAuthenticationValidator.Validate(submissionInformation.Username, submissionInformation.Password)
    End Sub

    ''' <summary>
    ''' For example, a package "&lt;u&gt;{0}&lt;/u&gt;" with username "a&amp;b" becomes
    ''' "&lt;u&gt;a&amp;amp;b&lt;/u&gt;".
    ''' </summary>
    Private Function FormatXMlPackage(ByVal packageFileContents As String, submissionInformation As ERequestSubmissionInformation) As String
        ' The credentials are escaped, so their characters stay text within the XML package.
        Return String.Format(packageFileContents, System.Security.SecurityElement.Escape(submissionInformation.Username), System.Security.SecurityElement.Escape(submissionInformation.Password))
    End Function

    Private Sub displayResult(result As String)
        ResultTextBlock.Text = result
    End Sub

#Region " INotifyPropertyChanged Members "

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The sender is always this control; with no handlers attached, RaiseEvent does nothing.
    ''' </summary>
    Private Sub Notify(ByVal propertyName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

    End Sub

#End Region

End Class
