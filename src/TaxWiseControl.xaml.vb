' A WPF control for running TaxWise calls. Its text boxes hold title and vehicle fields, exposed
' as string properties that notify when set from code. Submission details arrive through
' SetSubmissionInfo and must be present before Send, or the credential check throws. Send takes
' the source from the radio buttons and the call type from the selected list item's Tag, checks
' the fields that call needs, calls a new TaxWiseProxy, and writes the returned string, or any
' exception message, into the result box. Save writes that box's text to a file the user picks.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports DocuPro_TaxWise_Portal.Authentication
Imports CalroDor.Domain
Imports CalroDor.Settings
Imports BrateNoUtilities.Utility
Imports DocuPro_eRecording_Portal.Domain


Public Class TaxWiseControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Set by SetSubmissionInfo and passed to every proxy that Send creates.
    ''' </summary>
    Public Property SubmissionInfo As TaxWiseSubmissionInformation
    Public Property PackageFileContents As String
    ''' <summary>
    ''' These properties store nothing themselves and read or write the text box directly. Typing in
    ''' a box changes the getter's value but raises no PropertyChanged; only the setter notifies.
    ''' </summary>
    Public Property TitleNumber As String
        Get
            Return TitleNumberTextBox.Text
        End Get
        Set(value As String)
            TitleNumberTextBox.Text = value
            Notify("TitleNumber")
        End Set
    End Property
    Public Property SalesTaxNumber As String
        Get
            Return SalesTaxNumberTextBox.Text
        End Get

        Set(value As String)
            SalesTaxNumberTextBox.Text = value
            Notify("SalesTaxNumber")
        End Set
    End Property

    Public Property MakeCode As String
        Get
            Return MakeCodeTextBox.Text
        End Get

        Set(value As String)
            MakeCodeTextBox.Text = value
            Notify("MakeCode")
        End Set
    End Property
    Public Property ModelCode As String
        Get
            Return ModelCodeTextBox.Text
        End Get
        Set(value As String)
            ModelCodeTextBox.Text = value
            Notify("ModelCode")
        End Set
    End Property
    Public Property BodyTypeCode As String
        Get
            Return BodyTypeCodeTextBox.Text
        End Get
        Set(value As String)
            BodyTypeCodeTextBox.Text = value
            Notify("BodyTypeCode")
        End Set
    End Property
    Public Property Year As String
        Get
            Return YearTextBox.Text
        End Get
        Set(value As String)
            YearTextBox.Text = value
            Notify("Year")
        End Set
    End Property
    Public Property OwnerName As String
        Get
            Return OwnerNameTextBox.Text
        End Get
        Set(value As String)
            OwnerNameTextBox.Text = value
            Notify("OwnerName")
        End Set
    End Property
    Public Property IssueDate As String
        Get
            Return IssueDateTextBox.Text
        End Get
        Set(value As String)
            IssueDateTextBox.Text = value
            Notify("IssueDate")
        End Set
    End Property
    Public Property VIN As String
        Get
            Return VinTextBox.Text
        End Get
        Set(value As String)
            VinTextBox.Text = value
            Notify("VIN")
        End Set
    End Property
    Public Property TypeCode As String
        Get
            Return TypeCodeTextBox.Text
        End Get
        Set(value As String)
            TypeCodeTextBox.Text = value
            Notify("TypeCode")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The signature fits an event handler, so it can be attached to any event that carries
    ''' TaxWiseSubmissionInformation. Each call replaces the info held before.
    ''' </summary>
    Public Sub SetSubmissionInfo(sender As Object, e As Domain.ERecordingEventArgs(Of TaxWiseSubmissionInformation))
        SubmissionInfo = e.Value
    End Sub

    Public Sub SetSelectedFileContents(packageFileContents As String)
        PackageFileContents = packageFileContents
    End Sub

    Private Sub SendButton_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles SendButton.Click
        ResultTextBlock.Text = String.Empty

        Try
            ' An unset SubmissionInfo or a credential check that throws shows in the result box.
            generateCredentials(SubmissionInfo)

            Dim result As String = String.Empty

            Dim uploadSource As SourceType

            ' If neither button is checked, uploadSource keeps its default enum value, which is
            ' zero.
            If RadioButtonPlugin.IsChecked.Value Then
                uploadSource = SourceType.LocalPlugin
            ElseIf RadioButtonWebService.IsChecked Then
                uploadSource = SourceType.BasicService
            End If

            ' The selected item must be a ListBoxItem whose Tag holds an integer as text. A Tag of
            ' "3" parses to 3 and is cast to TaxWiseSubmissionType. With no selection, selection
            ' is Nothing, and the catch below shows the resulting error.
            Dim selection As ListBoxItem = CType(CallTypeListBox.SelectedItem, ListBoxItem)
            Dim selectedCallType As TaxWiseSubmissionType = CType(Integer.Parse(CStr(selection.Tag)), TaxWiseSubmissionType)


            ' Each case builds a fresh proxy from the current info and source. A value that
            ' matches no case leaves result empty, so the result box ends up blank.
            Select Case selectedCallType
                Case TaxWiseSubmissionType.GetMatchingTitle
                    ' No local check is made here, so empty boxes are passed on as empty strings.
                    result = (New TaxWiseProxy(SubmissionInfo, uploadSource)).GetMatchingTitles(TitleNumber, OwnerName, IssueDate, VIN,
                                                                                           SalesTaxNumber, TypeCode, MakeCode, ModelCode, BodyTypeCode, Year)
                Case TaxWiseSubmissionType.GetTitle
                    ' Missing required fields produce a prompt in the result box, and the proxy is
                    ' never called.
                    If String.IsNullOrWhiteSpace(TitleNumber) Then
                        result = "Please enter the Title Number"
                    Else
                        result = (New TaxWiseProxy(SubmissionInfo, uploadSource)).GetTitle(TitleNumber)
                    End If
                Case TaxWiseSubmissionType.UpdateSalesTaxNumber
                    If String.IsNullOrWhiteSpace(TitleNumber) Then
                        result = "Please enter the Title Number"
                    ElseIf String.IsNullOrWhiteSpace(SalesTaxNumber) Then
                        result = "Please enter the Sales Tax Number"
                    Else
                        result = (New TaxWiseProxy(SubmissionInfo, uploadSource)).UpdateSalesTaxNumber(TitleNumber, SalesTaxNumber)
                    End If
                Case TaxWiseSubmissionType.TestConnectionInfo
                    result = (New TaxWiseProxy(SubmissionInfo, uploadSource)).CanConnect()
                Case TaxWiseSubmissionType.GetTitles
                    ' At least one pipe is required, so "A1|B2" passes but a lone "A1" does not.
                    ' The whole string goes to the proxy without being split.
                    If String.IsNullOrWhiteSpace(TitleNumber) OrElse Not TitleNumber.Contains("|") Then
                        result = "Please enter the Title Numbers separated by pipes (|)"
                    Else
                        result = (New TaxWiseProxy(SubmissionInfo, uploadSource)).GetTitles(TitleNumber)
                    End If
            End Select

            displayResult(result)
        Catch ex As Exception
            ' Failures from the credential check, the Tag parse or the proxy all end up here as
            ' their message and are not rethrown.
            displayResult(ex.Message)
        End Try
    End Sub

    Private Sub SaveButton_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles SaveButton.Click

        ' ShowDialog blocks until the dialog closes. Any result other than OK writes nothing.
        Using dialog As New Forms.SaveFileDialog

            If dialog.ShowDialog() = Forms.DialogResult.OK Then
                ' FileMode.Create overwrites any existing file of that name, truncating it.
                Using myStream As New FileStream(dialog.FileName, FileMode.Create, FileAccess.ReadWrite)

                    Dim streamData() As Byte
                    ' Encoding.Default depends on the platform and the system code page, so
                    ' non-ASCII text may be saved as different bytes on different machines.
                    streamData =
                        System.Text.Encoding.Default.GetBytes(ResultTextBlock.Text)
                    myStream.Write(streamData, 0, streamData.Length)
                    myStream.Flush()
                    myStream.Close()
                End Using
            End If

        End Using

    End Sub

    ''' <summary>
    ''' This validates rather than builds anything. Any exception from the validator reaches Send's
    ''' catch and is shown.
    ''' </summary>
    Private Sub generateCredentials(submissionInformation As TaxWiseSubmissionInformation)

        ' _submissionInfo is the backing field of the SubmissionInfo auto-property, so this tests
        ' the stored property, not the parameter.
        If _submissionInfo Is Nothing Then
            ' Thrown explicitly so Send shows this message in place of a generic null error.
            Throw New NullReferenceException("The Submission information is not set.")
        End If

        Dim validator As New UserAuthenticationValidator

        validator.Validate(submissionInformation.Username, submissionInformation.Password)

    End Sub

    ''' <summary>
    ''' Example: the package "&lt;u&gt;{0}&lt;/u&gt;" with username "a&amp;b" becomes
    ''' "&lt;u&gt;a&amp;amp;b&lt;/u&gt;".
    ''' </summary>
    Private Function FormatXMlPackage(packageFileContents As String, submissionInformation As TaxWiseSubmissionInformation) As String
        ' The package is a format string in which {0} becomes the username and {1} the password,
        ' both escaped as XML text. Literal braces must be doubled, or String.Format throws a
        ' FormatException.
        Return String.Format(packageFileContents, System.Security.SecurityElement.Escape(submissionInformation.Username), System.Security.SecurityElement.Escape(submissionInformation.Password))
    End Function

    Private Sub displayResult(result As String)
        ResultTextBlock.Text = result
    End Sub

    ''' <summary>
    ''' The name must match the property's name exactly, or bindings to that property are not
    ''' refreshed.
    ''' </summary>
    Private Sub Notify(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
