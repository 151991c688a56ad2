Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports Microsoft.Win32

Partial Public Class FileSelectionControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Must be assigned before the button is used; the click handler invokes it without a null
    ''' check.
    ''' </summary>
    Public FileContentsSelected As Action(Of String)

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Property SelectedFilePath As String
        Get
            Return SelectedFileTextBox.Text
        End Get
        Set(value As String)
            SelectedFileTextBox.Text = value
            Notify("SelectedFilePath")
        End Set
    End Property

    Public Property FileContents As String
        Get
            Return m_FileContents
        End Get
        Set(value As String)
            m_FileContents = value
        End Set
    End Property
    Private m_FileContents As String

    Private Sub FileDialogButton_Click(sender As Object, e As RoutedEventArgs) Handles FileDialogButton.Click
        ' Instance the dialog window.
        Dim dialog As New OpenFileDialog()
        dialog.Filter = "eRecord Packages|*.xml"
        ' The dialog result is ignored. On cancel FileName is empty, so the path and contents
        ' become empty and the callback still runs with an empty string.
        dialog.ShowDialog()
        SelectedFilePath = dialog.FileName
        FileContents = readXmlPackage(SelectedFilePath)

        ' Notifies that a FileContents property has been selected.
        FileContentsSelected.Invoke(FileContents)
    End Sub

    ''' <summary>
    ''' Reads in the contents of an xml file.
    ''' </summary>
    ''' <param name="path">The path of the file to read.</param>
    ''' <returns>A string</returns>
    Public Shared Function readXmlPackage(ByVal path As String) As String
        ' An empty string is returned when the file is missing or cannot be read; read errors
        ' go to a message box instead of being thrown.
        Dim fileContents As String = String.Empty

        Try
            If File.Exists(path) Then
                Using streamReader = File.OpenText(path)
                    fileContents = streamReader.ReadToEnd
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return fileContents
    End Function


    Protected Sub Notify(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

End Class
