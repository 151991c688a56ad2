Imports System.IO
Imports Xunit

''' <summary>
''' InformationFactory caches what it first loads in a Shared field for the whole run, so the first
''' load happens once, here, with no settings file, and every settings test shares it.
''' </summary>
Public Class FirstStartFixture
    Public ReadOnly SettingsFilePath As String = $"{Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)}\{Settings.SettingsXml.SettingsFileName}"
    Public ReadOnly FileExistedBefore As Boolean
    Public ReadOnly Information As Settings.LocalInformation

    Public Sub New()
        If File.Exists(SettingsFilePath) Then File.Delete(SettingsFilePath)
        FileExistedBefore = File.Exists(SettingsFilePath)
        Information = New Settings.InformationFactory().GetInformation()
    End Sub
End Class

<CollectionDefinition("Settings")>
Public Class SettingsCollection
    Implements ICollectionFixture(Of FirstStartFixture)
End Class

<Collection("Settings")>
Public Class SettingsTests
    Private ReadOnly _start As FirstStartFixture

    Public Sub New(start As FirstStartFixture)
        _start = start
    End Sub

    <Fact>
    Public Sub FirstStartWritesTheDefaultsFileAndReturnsItsValues()
        Assert.False(_start.FileExistedBefore)
        Dim written = XElement.Parse(File.ReadAllText(_start.SettingsFilePath))
        Assert.Equal("1.0", written.@version)
        Dim info = _start.Information
        Assert.Equal(1.0, info.Version)
        Assert.Equal("SIMP", info.SubmissionInformation.VendorCode)
        Assert.Equal("YOUR_VENDOR_USERNAME", info.SubmissionInformation.Username)
        Assert.Equal("8733", info.ClientInformation.DocuProServerPort)
        Assert.Equal("yes", info.ClientInformation.SoundForERecording)
        Assert.Equal(500, info.DocumentAPIInformation.MaxRecords)
        Assert.Same(info, New Settings.InformationFactory().GetInformation())
    End Sub
End Class
