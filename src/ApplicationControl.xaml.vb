Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports CalroDor.Domain
Imports CalroDor.Settings
Imports DocuPro_eRecording_Portal


Partial Public Class eRecordingControl
    Implements INotifyPropertyChanged

#Region " Properties & Members "

    Private _submissionInformation As SubmissionInformation
    Private _packageFileContents As String          ' The contents of an xml package.
    Private _customPackageNumber As String

#Region " Public Properties "

    Public Property SubmissionInfo As SubmissionInformation
        Get
            Return _submissionInformation
        End Get
        Set(value As SubmissionInformation)
            _submissionInformation = value
        End Set
    End Property

    Public Property PackageFileContents As String
        Get
            Return _packageFileContents
        End Get
        Set(value As String)
            _packageFileContents = value
        End Set
    End Property

    Public Property CustomPackageNumber As String
        Get
            Return CustomNumberTextBox.Text
        End Get
        Set(value As String)
            CustomNumberTextBox.Text = value
            Notify("CustomPackageNumber")
        End Set
    End Property

#End Region

#End Region


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ' Event handler that notifies when the submission information has been changed
    Public Sub SetSubmissionInfo(sender As Object, e As Domain.ERecordingEventArgs(Of SubmissionInformation))
        SubmissionInfo = e.Value
    End Sub

    ' Event handler that notifies when file contents have been selected.
    Public Sub SetSelectedFileContents(packageFileContents As String)
        Me.PackageFileContents = packageFileContents
    End Sub


#Region " Events "


    ''' <summary>
    ''' A missing SubmissionInfo or a failed credential check shows in the result box, as every
    ''' other failure of the request does.
    ''' </summary>
    Private Sub SendButton_Click(sender As Object, e As RoutedEventArgs) Handles SendButton.Click

        ' Failures from here on, such as missing credentials, no list selection, a non-numeric
        ' Tag or a proxy error, end up as message text in the result box.
        Try
            ' Validate the credentials of the submission information.
            generateCredentials(SubmissionInfo)

            Dim result As String = String.Empty                                  ' The results of the request.
            ' If only Web Service or no option is checked, no branch below matches and this keeps
            ' the enum's default value.
            Dim authenticationSource As DocuPro_eRecording_Portal.Domain.SourceType         ' Authentication Source of request.

            ' Determine authentication source based on radio button selection.
            If RadioButtonPlugin.IsChecked.Value Then
                authenticationSource = DocuPro_eRecording_Portal.Domain.SourceType.LocalPlugin
            ElseIf RadioButtonService.IsChecked.GetValueOrDefault Then
                authenticationSource = DocuPro_eRecording_Portal.Domain.SourceType.Service
            ElseIf RadioButtonBasicService.IsChecked.GetValueOrDefault Then
                authenticationSource = DocuPro_eRecording_Portal.Domain.SourceType.BasicService
            ElseIf RadioButtonAlternateService.IsChecked.GetValueOrDefault Then
                authenticationSource = DocuPro_eRecording_Portal.Domain.SourceType.AlternateService
            End If

            ' The selected item must be a ListBoxItem whose Tag holds the integer value of a
            ' SubmissionType. With nothing selected this is Nothing and reading Tag throws.
            Dim selectedListBoxItem = CType(CallTypeListBox.SelectedItem, ListBoxItem)
            ' A number matching no Case below leaves result empty, which clears the result
            ' box.
            Dim selectedTransactionType As SubmissionType = CType(Integer.Parse(CStr(selectedListBoxItem.Tag)), SubmissionType)

            ' Create an proxy instance.
            Dim proxy As New Domain.eRecordingProxy(SubmissionInfo, authenticationSource)

            ' The request call is different for each submission type.
            Select Case selectedTransactionType
                Case SubmissionType.RecordNew

                    ' This will include the eRecoding Package XML with the vendor code and current date.
                    Dim packageContents As String = formatXMlPackage(_packageFileContents)

                    ' Assign the result of the submission.
                    result = proxy.SubmitPackage(packageContents)

                Case SubmissionType.GetDocumentTypes
                    result = proxy.GetDocumentTypes

                Case SubmissionType.GetDocumentTypesWithFees
                    result = proxy.GetDocumentTypesWithFees

                Case SubmissionType.RetrieveRecorded
                    ' The text box value is passed as typed, even when empty.
                    result = proxy.RetrieveRecordedPackage(CustomPackageNumber)

                Case SubmissionType.RetrieveRejected
                    result = proxy.RetrieveRejectedPackage(CustomPackageNumber)

                Case SubmissionType.GetStatus
                    result = proxy.GetStatus(CustomPackageNumber)

            End Select

            ' Display the results.
            displayResult(result)

        Catch ex As Exception
            displayResult(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling writes nothing. FileMode.Create overwrites an existing file. Encoding.Default
    ''' is the system ANSI code page, so characters outside it are not kept.
    ''' </summary>
    Private Sub SaveButton_Click(sender As Object, e As RoutedEventArgs) Handles SaveButton.Click
        Using dialog As New Forms.SaveFileDialog()
            If dialog.ShowDialog() = Forms.DialogResult.OK Then
                Using stream = New IO.FileStream(dialog.FileName, IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    Dim bytes As Byte() = Text.Encoding.Default.GetBytes(ResultTextBlock.Text)
                    stream.Write(bytes, 0, bytes.Length)
                    stream.Flush()
                    stream.Close()
                End Using
            End If
        End Using
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' The check is on the field, which SubmissionInfo also returns, so passing SubmissionInfo
    ''' makes the parameter and the field the same object.
    ''' </summary>
    Private Sub generateCredentials(ByVal submissionInformation As SubmissionInformation)
        If _submissionInformation Is Nothing Then
            Throw New NullReferenceException("The Submission information is not set.")
        Else
            ' Instance new authentication validator
            Dim userAuthenticationValidator As New DocuPro_eRecording_Portal.Authentication.UserAuthenticationValidator
            ' Validate the user name and password
            userAuthenticationValidator.Validate(submissionInformation.Username, submissionInformation.Password)
        End If
    End Sub

    Private Sub displayResult(result As String)
        ResultTextBlock.Text = result
    End Sub

    ''' <summary>
    ''' Sets all required document information to a format ready to be submitted.
    ''' </summary>
    ''' <param name="packageFileContents">The contents of the packageFile.</param>
    ''' <returns></returns>
    Private Function formatXMlPackage(packageFileContents As String) As String
        ' The package is used as a composite format string: {0} is the vendor code, {1} the
        ' local time and {2} the package number. Literal braces in the XML must be doubled ({{
        ' }}) or String.Format throws FormatException. A bare {1} uses the current culture's
        ' date format unless the package gives one, as in {1:yyyy-MM-dd}.
        Return String.Format(packageFileContents, SubmissionInfo.VendorCode, DateTime.Now, getPackageNumber())
    End Function

    ''' <summary>
    ''' A non-empty custom number wins, and whitespace is not trimmed. Otherwise the seed is the
    ''' millisecond part of the clock, 0 to 999, so at most 1000 different numbers can come out,
    ''' and two calls in the same millisecond give the same one.
    ''' </summary>
    Private Function getPackageNumber() As String
        ' Get the millisecond component of the current time
        Dim millisecond As Integer = DateTime.Now.Millisecond

        If String.IsNullOrEmpty(CustomPackageNumber) Then
            Dim randomGenerator As New Random(millisecond)
            ' Random.Next returns a non-negative value below Int32.MaxValue.
            Return randomGenerator.Next.ToString()
        Else
            Return CustomPackageNumber
        End If
    End Function

    Private Sub Notify(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub


#Region " Set Button Disabled States based on check box selections. "

    Private Sub RadioButtonPlugin_Click(sender As Object, e As RoutedEventArgs) Handles RadioButtonPlugin.Click
        _SetRadioEnabledState()
    End Sub

    Private Sub RadioButtonWebService_Click(sender As Object, e As RoutedEventArgs) Handles RadioButtonWebService.Click
        _SetRadioEnabledState()
    End Sub

    ''' <summary>
    ''' Set status of each radio button to disabled depending on other selections.
    ''' </summary>
    Private Sub _SetRadioEnabledState()
        ' All radio buttons share one parent and so form one group. Checking Plugin unchecks
        ' the rest, and only Plugin and Web Service clicks re-run this.
        If RadioButtonPlugin.IsChecked.GetValueOrDefault Then
            RadioButtonService.IsEnabled = False
            RadioButtonBasicService.IsEnabled = False
            RadioButtonAlternateService.IsEnabled = False
        Else
            RadioButtonService.IsEnabled = True
            RadioButtonBasicService.IsEnabled = True
            RadioButtonAlternateService.IsEnabled = True
        End If
    End Sub

#End Region

#End Region


End Class
