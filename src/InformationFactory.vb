' Loads, caches and saves the program's local settings as XML in the user's Documents folder.
' GetInformation builds the settings once through initializeSession, which reads the saved file
' and falls back to the built-in SettingsXml defaults when the file is missing or older. It then
' fills the document API part from application settings. The result lives in a shared field, so
' every instance of the factory sees the same object, and StoreInformation serializes that object
' back to the same file. GetInformation has to run before StoreInformation, otherwise there is
' nothing to serialize.
Imports System.IO
Imports CalroDor.Settings
Imports BrateNoUtilities.Portals.Utilities

Public Class InformationFactory

    ''' <summary>
    ''' Shared across all instances for the life of the process; the first GetInformation fills it
    ''' and later calls return the same object, so edits by one caller are seen by all.
    ''' </summary>
    Private Shared _localInformation As LocalInformation = Nothing

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The Documents folder joined with the fixed file name, for example
    ''' &lt;Documents&gt;\CalroDorSettings.xml; both reading and writing use this path.
    ''' </summary>
    Private ReadOnly Property DefaultSettingsFilePath()
        Get
            Return String.Format("{0}\{1}", Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments),
                                 SettingsXml.SettingsFileName)
        End Get
    End Property

    Public Function GetInformation() As LocalInformation
        ' Lazy load: the file is read, and possibly rewritten, only on the first call.
        If _localInformation Is Nothing Then
            _localInformation = initializeSession()
        End If

        Return _localInformation
    End Function

    Public Sub StoreInformation()
        ' Throws if GetInformation has not run yet, since the shared field is still Nothing and
        ' convertInfoToXml dereferences it.
        writeSettings(DefaultSettingsFilePath, convertInfoToXml(_localInformation))
    End Sub

#Region "Private Methods"
    Private Function initializeSession() As LocalInformation
        ' Defaults are always parsed first, so their version can be compared with the saved file
        ' and they can serve as the fallback.
        Dim defaultInfo As LocalInformation = convertXmlToLocalInformation(SettingsXml.SettingsFile())
        Dim savedInfoStream As String = getSettingsFromFileSystem(String.Empty)
        Dim savedInfo As LocalInformation

        If Not String.IsNullOrEmpty(savedInfoStream) Then
            savedInfo = convertXmlToLocalInformation(savedInfoStream)

            'Check the version of the settings file on the hard drive with the version that comes with the program.
            'If the version on the hard drive is older than the one loaded from the program then the default settings
            'are used with the latest version.
            If defaultInfo.Version > savedInfo.Version Then
                ' Example: built-in 1.0 against a saved 0.9 rewrites the file with defaults and
                ' drops every saved value, including the vendor password; a saved 1.0 or 2.0 is
                ' kept.
                writeSettings(String.Empty, SettingsXml.SettingsFile())
                savedInfo = defaultInfo
            End If
        Else
            savedInfo = defaultInfo
            ' On a first run or with an empty file, the defaults are written out so the next start
            ' finds a file.
            writeSettings(String.Empty, SettingsXml.SettingsFile())
        End If

        ' Document API details always come from application settings and replace whatever the
        ' object held; convertInfoToXml never writes them, so they are not kept in the XML file.
        savedInfo.DocumentAPIInformation = New DocumentAPIInformation
        savedInfo.DocumentAPIInformation.DocuProServerAddress = My.Settings.DocumentAPIServerAddress
        savedInfo.DocumentAPIInformation.DocumentAPIPort = My.Settings.DocumentAPIPort
        savedInfo.DocumentAPIInformation.Username = My.Settings.DocumentAPIUser
        savedInfo.DocumentAPIInformation.Password = My.Settings.DocumentAPIPassword
        savedInfo.DocumentAPIInformation.DocumentWebAPIUri = My.Settings.DocumentWebAPIUri

        Return savedInfo
    End Function

    Private Function getSettingsFromFileSystem(ByVal path As String) As String
        If String.IsNullOrEmpty(path) Then path = DefaultSettingsFilePath

        Dim settingsText As String = String.Empty

        ' A missing file yields an empty string, which makes the caller write defaults. A read
        ' failure is passed on, so the next save cannot overwrite the stored settings with the
        ' built-in defaults.
        If File.Exists(path) Then
            Using sr As StreamReader = File.OpenText(path)
                settingsText = sr.ReadToEnd()
            End Using
        End If

        Return settingsText
    End Function

    Private Sub writeSettings(ByVal path As String, ByVal newInfo As String)
        If String.IsNullOrEmpty(path) Then
            path = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If

        ' File.WriteAllText creates or fully replaces the file at DefaultSettingsFilePath.
        File.WriteAllText(DefaultSettingsFilePath, newInfo)
    End Sub

    Private Function convertXmlToLocalInformation(ByVal xmlText As String) As LocalInformation
        Dim xmlElements As IEnumerable(Of XElement) = xmlText.ToXmlElements()
        ' Maps each element into a version, submission and client tuple. Element names differ from
        ' property names in places, for example BrateNoServerLocation feeds BrateNoServerAddress.
        ' A missing child element yields Nothing from .Value rather than an error, and the vendor
        ' password is decrypted on the way in.
        Dim settings As IEnumerable(Of Tuple(Of Double, SubmissionInformation, ClientInformation)) =
            From settings1 As XElement In xmlElements
            Select New Tuple(Of Double, SubmissionInformation, ClientInformation)(settings1.@version.ToDouble(),
New SubmissionInformation() With
{
    .ERecordingPluginAddress = settings1.<SubmissionInformation>.<ERecordingPluginAddress>.Value,
    .Password = CalroDor.Settings.InformationFactory.decryptPassword(settings1.<SubmissionInformation>.<VendorPassword>.Value),
    .Username = settings1.<SubmissionInformation>.<VendorUsername>.Value,
    .ERecordingPluginPort = settings1.<SubmissionInformation>.<ERecordingPluginPort>.Value,
    .ERecordingServiceURL = settings1.<SubmissionInformation>.<ERecordingServiceURL>.Value,
     .ERecordingBasicServiceURL = settings1.<SubmissionInformation>.<ERecordingBasicServiceURL>.Value,
     .ERecordingAlternateServiceURL = settings1.<SubmissionInformation>.<ERecordingAlternateServiceURL>.Value,
      .VendorCode = settings1.<SubmissionInformation>.<VendorCode>.Value,
      .Version = settings1.<SubmissionInformation>.@version.ToDouble()
},
New ClientInformation() With
{
    .BrateNoServerAddress = settings1.<ClientInformation>.<BrateNoServerLocation>.Value,
    .BrateNoServerPort = settings1.<ClientInformation>.<BrateNoServerPort>.Value,
    .SoundForERecording = settings1.<ClientInformation>.<PlaySoundForERecording>.Value,
     .ToastForERecording = settings1.<ClientInformation>.<ShowToastForERecording>.Value
})

        ' Only the first settings element counts; if none was found, an empty LocalInformation
        ' with Nothing sections and Version 0.0 is returned.
        Dim information As Tuple(Of Double, SubmissionInformation, ClientInformation) = settings.FirstOrDefault()

        If information IsNot Nothing Then Return New LocalInformation() With {.ClientInformation = information.Item3, .SubmissionInformation = information.Item2, .Version = information.Item1}

        Return New LocalInformation
    End Function

    Private Function convertInfoToXml(ByVal localInformation As LocalInformation) As String
        Dim info As SubmissionInformation = localInformation.SubmissionInformation
        Dim ci As ClientInformation = localInformation.ClientInformation
        Dim version As Double = localInformation.Version

        ' Element names mirror those read in convertXmlToLocalInformation so the file round-trips.
        ' The password is encrypted on the way out, and ClientInformation carries no version
        ' attribute.
        Dim DocumentElement = New XElement("LocalCommunicator",
              New XAttribute("version", version.ToString),
              New XElement("SubmissionInformation",
                           New XAttribute("version", info.Version.ToString),
                           New XElement("ERecordingPluginAddress", info.ERecordingPluginAddress),
                           New XElement("ERecordingPluginPort", info.ERecordingPluginPort),
                           New XElement("ERecordingServiceURL", info.ERecordingServiceURL),
                           New XElement("ERecordingBasicServiceURL", info.ERecordingBasicServiceURL),
                           New XElement("ERecordingAlternateServiceURL", info.ERecordingAlternateServiceURL),
                           New XElement("VendorUsername", info.Username),
                           New XElement("VendorPassword", CalroDor.Settings.InformationFactory.encryptPassword(info.Password)),
                           New XElement("VendorCode", info.VendorCode)),
               New XElement("ClientInformation",
                  New XElement("BrateNoServerLocation", ci.BrateNoServerAddress),
                  New XElement("BrateNoServerPort", ci.BrateNoServerPort),
                  New XElement("PlaySoundForERecording", ci.SoundForERecording),
                  New XElement("ShowToastForERecording", ci.ToastForERecording)))
        Return DocumentElement.ToString
    End Function
#End Region


End Class
