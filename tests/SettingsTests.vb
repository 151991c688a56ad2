Imports System.IO
Imports Xunit

''' <summary>
''' InformationFactory caches what it first loads in a Shared field for the whole run, so the first
''' load happens once, here, with no settings file, and every settings test shares it.
''' </summary>
Public Class FirstStartFixture
    ''' <summary>
    ''' The path is the current user's real Documents folder, so running these tests deletes and
    ''' rewrites that user's settings file.
    ''' </summary>
    Public ReadOnly SettingsFilePath As String = $"{Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)}\{Settings.SettingsXml.SettingsFileName}"
    Public ReadOnly FileExistedBefore As Boolean
    Public ReadOnly Information As Settings.LocalInformation
    Public ReadOnly WrittenSettings As XElement

    Public Sub New()
        ' The file is deleted before the first load so that load takes the no-file path;
        ' FileExistedBefore records that the delete worked.
        If File.Exists(SettingsFilePath) Then File.Delete(SettingsFilePath)
        FileExistedBefore = File.Exists(SettingsFilePath)
        ' This is the run's first GetInformation call, so its result is what the factory caches,
        ' and every later factory instance returns it.
        Information = New Settings.InformationFactory().GetInformation()
        ' Reading the file only after the load shows the load itself wrote the defaults.
        WrittenSettings = XElement.Parse(File.ReadAllText(SettingsFilePath))
    End Sub
End Class

''' <summary>
''' The collection fixture is built once, so all SettingsTests share one first load and one cached
''' object.
''' </summary>
<CollectionDefinition("Settings")>
Public Class SettingsCollection
    Implements ICollectionFixture(Of FirstStartFixture)
End Class

<Collection("Settings")>
Public Class SettingsTests
    ''' <summary>
    ''' The dialog tests change this shared object's fields, so assertions on it must avoid fields
    ''' another test in the collection changes.
    ''' </summary>
    Private ReadOnly _start As FirstStartFixture

    Public Sub New(start As FirstStartFixture)
        _start = start
    End Sub

    <Fact>
    Public Sub FirstStartWritesTheDefaultsFileAndReturnsItsValues()
        Assert.False(_start.FileExistedBefore)
        Assert.Equal("1.0", _start.WrittenSettings.@version)
        Dim info = _start.Information
        Assert.Equal(1.0, info.Version)
        Assert.Equal("SIMP", info.SubmissionInformation.VendorCode)
        Assert.Equal("8733", info.SubmissionInformation.ERecordingPluginPort)
        Assert.Equal("YOUR_VENDOR_USERNAME", info.SubmissionInformation.Username)
        Assert.Equal("8733", info.ClientInformation.DocuProServerPort)
        Assert.Equal("yes", info.ClientInformation.SoundForERecording)
        Assert.Equal(500, info.DocumentAPIInformation.MaxRecords)
        ' A second factory returns the very same object, which shows the Shared cache, not the
        ' file, answers later calls.
        Assert.Same(info, New Settings.InformationFactory().GetInformation())
    End Sub

    ''' <summary>
    ''' The factory keeps what it loaded for the whole run: this loads the file afresh, as the next
    ''' start does, and puts the run's cache back.
    ''' </summary>
    Private Shared Function loadAsNextStart() As Settings.LocalInformation
        ' If the field is ever renamed, GetField returns Nothing and the next line throws a
        ' NullReferenceException.
        Dim cache = GetType(Settings.InformationFactory).GetField("_localInformation", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim loaded = cache.GetValue(Nothing)
        ' Clearing the cache makes GetInformation read the file again; the Finally puts the
        ' first-start object back even when the load throws, so other tests keep sharing it.
        cache.SetValue(Nothing, Nothing)
        Try
            Return New Settings.InformationFactory().GetInformation()
        Finally
            cache.SetValue(Nothing, loaded)
        End Try
    End Function

    <Fact>
    Public Sub AStoredFileOlderThanTheDefaultsIsReplacedAndACurrentOneIsKept()
        ' Version 0.9 is below the defaults' 1.0, so the load drops the stored values and rewrites
        ' the file with the defaults.
        File.WriteAllText(_start.SettingsFilePath, "<LocalCommunicator version=""0.9""><SubmissionInformation><VendorCode>OLD</VendorCode></SubmissionInformation></LocalCommunicator>")
        Assert.Equal("SIMP", loadAsNextStart().SubmissionInformation.VendorCode)
        Assert.Equal("SIMP", XElement.Parse(File.ReadAllText(_start.SettingsFilePath)).<SubmissionInformation>.<VendorCode>.Value)
        ' Version 1 equals 1.0, so this file is kept as it is; its VendorPassword element is read
        ' into the Password property.
        File.WriteAllText(_start.SettingsFilePath, "<LocalCommunicator version=""1""><SubmissionInformation><VendorCode>KEPT</VendorCode><VendorPassword>typed-in</VendorPassword></SubmissionInformation></LocalCommunicator>")
        Dim kept = loadAsNextStart().SubmissionInformation
        Assert.Equal("KEPT", kept.VendorCode)
        Assert.Equal("typed-in", kept.Password)
    End Sub

    <Fact>
    Public Sub AStoredFileThatCannotBeReadFailsTheLoadAndIsLeftAsItWas()
        Dim stored = "<LocalCommunicator version=""1""><SubmissionInformation><VendorCode>MINE</VendorCode></SubmissionInformation></LocalCommunicator>"
        File.WriteAllText(_start.SettingsFilePath, stored)
        ' Opening the file with FileShare.None makes the load fail with an IOException, and the
        ' file must still hold exactly what was written.
        Using File.Open(_start.SettingsFilePath, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.Throws(Of IOException)(Function() loadAsNextStart())
        End Using
        Assert.Equal(stored, File.ReadAllText(_start.SettingsFilePath))
    End Sub

    ''' <summary>
    ''' Closing stores the whole cached settings object, so the file then holds what the dialog changed.
    ''' </summary>
    Private Function closeAndReadFile(closing As Action) As XElement
        ' Deleting first means the file's existence afterwards proves that closing wrote it.
        File.Delete(_start.SettingsFilePath)
        closing()
        Return XElement.Parse(File.ReadAllText(_start.SettingsFilePath))
    End Function

    <Fact>
    Public Sub ERecordingDialogStoresAChangedSubmissionAndRaisesTheEvent()
        ' The view model wraps the cached object itself, so the Same assertion shows the event
        ' hands out that object, not a copy.
        Dim viewModel As New ViewModel.SubmissionViewModel(_start.Information.SubmissionInformation)
        Dim raised As Settings.SubmissionInformation = Nothing
        AddHandler viewModel.SubmissionInformationChanged, Sub(s, e) raised = e.Value
        viewModel.SubmissionInformation.ERecordingPluginAddress = "127.0.0.1"
        viewModel.SubmissionInformation.Password = "vendor-secret"
        ' SetToDirty is what makes Closing store and raise;
        ' UnchangedInformationIsNotStoredAndRaisesNoEvent shows that without it nothing happens.
        viewModel.SubmissionInformation.SetToDirty()
        Dim stored = closeAndReadFile(AddressOf viewModel.Closing)
        Assert.Equal("127.0.0.1", stored.<SubmissionInformation>.<ERecordingPluginAddress>.Value)
        ' The password must not appear as typed in the file, yet the next load must give it back
        ' as it was.
        Assert.DoesNotContain("vendor-secret", stored.ToString())
        Assert.Equal("vendor-secret", loadAsNextStart().SubmissionInformation.Password)
        Assert.Same(_start.Information.SubmissionInformation, raised)
    End Sub

    <Fact>
    Public Sub ERequestDialogStoresAChangedSubmissionAndRaisesTheEvent()
        Dim viewModel As New ViewModel.ERequestSubmissionViewModel(_start.Information.ERequestSubmissionInformation)
        Dim raised As Settings.ERequestSubmissionInformation = Nothing
        AddHandler viewModel.SubmissionInformationChanged, Sub(s, e) raised = e.Value
        viewModel.SubmissionInformation.ERequestBasicServiceURL = "http://127.0.0.1:8733/"
        viewModel.SubmissionInformation.SetToDirty()
        Dim stored = closeAndReadFile(AddressOf viewModel.Closing)
        Assert.Equal("http://127.0.0.1:8733/", stored.<ERequestSubmissionInformation>.<ERequestBasicServiceURL>.Value)
        Assert.Same(_start.Information.ERequestSubmissionInformation, raised)
    End Sub

    <Fact>
    Public Sub TaxWiseDialogStoresAChangedSubmissionAndRaisesTheEvent()
        Dim viewModel As New ViewModel.TaxWiseSubmissionViewModel(_start.Information.TaxWiseSubmissionInformation)
        Dim raised As Settings.TaxWiseSubmissionInformation = Nothing
        AddHandler viewModel.SubmissionInformationChanged, Sub(s, e) raised = e.Value
        viewModel.SubmissionInformation.TaxWisePluginPort = "8744"
        viewModel.SubmissionInformation.SetToDirty()
        Dim stored = closeAndReadFile(AddressOf viewModel.Closing)
        Assert.Equal("8744", stored.<TaxWiseSubmissionInformation>.<TaxWisePluginPort>.Value)
        Assert.Same(_start.Information.TaxWiseSubmissionInformation, raised)
    End Sub

    <Fact>
    Public Sub ClientDialogStoresChangedClientInformationAndRaisesTheEvent()
        Dim viewModel As New ViewModel.ClientViewModel(_start.Information.ClientInformation)
        Dim raised As Settings.ClientInformation = Nothing
        AddHandler viewModel.ClientInformationChanged, Sub(s, e) raised = e.Value
        viewModel.ClientInformation.DocuProServerAddress = "localhost"
        viewModel.ClientInformation.SetToDirty()
        Dim stored = closeAndReadFile(AddressOf viewModel.Closing)
        ' The DocuProServerAddress property is written to an element named DocuProServerLocation.
        Assert.Equal("localhost", stored.<ClientInformation>.<DocuProServerLocation>.Value)
        Assert.Same(_start.Information.ClientInformation, raised)
    End Sub

    ''' <summary>
    ''' The file has no Document API section: MainWindow's handler of the event saves these values
    ''' to My.Settings instead.
    ''' </summary>
    <Fact>
    Public Sub DocumentAPIDialogStoresAndRaisesTheEventWithTheChangedValues()
        Dim viewModel As New ViewModel.DocumentAPIInformationViewModel(_start.Information.DocumentAPIInformation)
        Dim raised As Settings.DocumentAPIInformation = Nothing
        AddHandler viewModel.DocumentAPIInformationChanged, Sub(s, e) raised = e.Value
        viewModel.DocumentAPIInformation.Username = "clerk"
        viewModel.DocumentAPIInformation.SetToDirty()
        ' The file is not checked here; only the values carried by the event matter.
        closeAndReadFile(AddressOf viewModel.Closing)
        Assert.Equal("clerk", raised.Username)
    End Sub

    <Fact>
    Public Sub UnchangedInformationIsNotStoredAndRaisesNoEvent()
        ' A new SubmissionInformation has never been marked dirty, so Closing must neither create
        ' the deleted file nor raise the event.
        Dim viewModel As New ViewModel.SubmissionViewModel(New Settings.SubmissionInformation)
        Dim raised = False
        AddHandler viewModel.SubmissionInformationChanged, Sub(s, e) raised = True
        File.Delete(_start.SettingsFilePath)
        viewModel.Closing()
        Assert.False(File.Exists(_start.SettingsFilePath))
        Assert.False(raised)
    End Sub
End Class
