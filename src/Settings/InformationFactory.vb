' Keeps one settings object per process: the first GetInformation call builds it, later calls
' return it, and StoreInformation writes it back to the settings file in Documents. Building
' parses the built-in defaults from SettingsXml and the stored file, and keeps whichever has the
' higher root version, with the stored file winning a tie. When the defaults win, or when no file
' exists, the file is rewritten with the defaults. Document API values are then filled from
' My.Settings on every build and are never written to the XML. Passwords are plain text in memory
' and go through DPAPI only at the file boundary.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports CalroDor.Domain

Namespace Settings
''' <summary>
''' Loads, caches and saves the local settings file at
''' &lt;Documents&gt;\CalroDorSettings.xml.
''' </summary>
Public Class InformationFactory
    ''' <summary>
    ''' Shared across all instances, so every InformationFactory returns the same object, and a
    ''' change made through one is what StoreInformation on another writes.
    ''' </summary>
    Private Shared _localInformation As LocalInformation = Nothing

    Public Function GetInformation() As LocalInformation
        ' Built only here, and nothing in this class clears the cache. If building throws, the
        ' field stays Nothing and the next call tries again.
        If (_localInformation Is Nothing) Then
            _localInformation = initializeSession()
        End If

        Return _localInformation
    End Function

    Public Sub StoreInformation()
        ' Serializes the cached object, so GetInformation must have run first; with the cache
        ' still Nothing, convertInfoToXml fails on its first member access.
        writeSettings(DefaultSettingsFilePath, convertInfoToXml(_localInformation))
    End Sub

    Private Function initializeSession() As LocalInformation
        Dim result As LocalInformation
        ' The defaults are parsed every time, even when the stored file wins, because their
        ' version decides which one is used.
        Dim lastKnownSettings As LocalInformation = convertXmlToLocalInformation(SettingsXml.SettingsFile())

        Dim settingsFromFileSystem As String = getSettingsFromFileSystem(String.Empty)
        ' A missing file and a zero-length file both land in the Else branch, and the file is
        ' replaced by the defaults.
        If Not String.IsNullOrEmpty(settingsFromFileSystem) Then
            Dim storedSettings As LocalInformation = convertXmlToLocalInformation(settingsFromFileSystem)
            ' Only a strictly greater default version wins: if the values read are 1.0 and 0.9,
            ' the file is rewritten with the defaults, while 1.0 against 1.0 keeps the stored
            ' file. A stored file that yields no settings element has Version 0 and so loses to
            ' any positive default.
            If (lastKnownSettings.Version > storedSettings.Version) Then
                ' The defaults are written as their raw XML, so the vendor password is unencrypted
                ' in the file until the next StoreInformation; on load, decryptPassword returns
                ' such a value as it stands.
                writeSettings(String.Empty, SettingsXml.SettingsFile())
                result = lastKnownSettings
            Else
                result = storedSettings
            End If
        Else
            writeSettings(String.Empty, SettingsXml.SettingsFile())
            result = lastKnownSettings
        End If

        ' Replaced on every build, so Document API settings always come from My.Settings and never
        ' from the XML file, which convertInfoToXml does not write them to.
        result.DocumentAPIInformation = New DocumentAPIInformation()
        result.DocumentAPIInformation.DocuProServerAddress = My.Settings.DocumentAPIServerAddress
        result.DocumentAPIInformation.DocumentAPIPort = My.Settings.DocumentAPIPort
        result.DocumentAPIInformation.Username = My.Settings.DocumentAPIUser
        result.DocumentAPIInformation.Password = My.Settings.DocumentAPIPassword
        result.DocumentAPIInformation.DocumentWebAPIUri = My.Settings.DocumentWebAPIUri
        result.DocumentAPIInformation.MaxRecords = My.Settings.DocumentAPIMaxRecords

        Return result
    End Function

    Private Function getSettingsFromFileSystem(path As String) As String
        ' The only caller in this class passes String.Empty, so the read always targets the
        ' default path.
        If String.IsNullOrEmpty(path) Then
            path = DefaultSettingsFilePath()
        End If

        Dim contents As String = String.Empty
        ' A read error is passed on: loading the defaults here would let the next save
        ' overwrite the stored settings with them.
        If File.Exists(path) Then
            Using sr As StreamReader = File.OpenText(path)
                contents = sr.ReadToEnd
            End Using
        End If

        ' String.Empty when the file is absent, which initializeSession treats as having no stored
        ' settings.
        Return contents
    End Function

    Private Sub writeSettings(path As String, newInfo As String)
        If String.IsNullOrEmpty(path) Then
            path = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If

        ' File.WriteAllText creates the file or replaces its whole contents, and throws when the
        ' target cannot be written.
        File.WriteAllText(DefaultSettingsFilePath, newInfo)
    End Sub

    Private Function convertXmlToLocalInformation(xmlText As String) As LocalInformation
        ' Select is lazy and FirstOrDefault stops after the first element, so only that element is
        ' projected into settings and any further ones are ignored.
        Dim xmlElements = xmlText.ToXmlElements()

        Dim informations = xmlElements.
            Select(Function(settings)
                       ' Each lookup takes the first matching child's value, or Nothing when the
                       ' section or child is absent. Passwords are decrypted here so that the
                       ' in-memory copies are plain text.
                       Dim info = New SubmissionInformation() With {
                .ERecordingPluginAddress = settings.Elements("SubmissionInformation").Elements("ERecordingPluginAddress").Value,
                .Password = decryptPassword(settings.Elements("SubmissionInformation").Elements("VendorPassword").Value),
                .Username = settings.Elements("SubmissionInformation").Elements("VendorUsername").Value,
                .ERecordingPluginPort = settings.Elements("SubmissionInformation").Elements("ERecordingPluginPort").Value,
                .ERecordingServiceURL = settings.Elements("SubmissionInformation").Elements("ERecordingServiceURL").Value,
                .ERecordingBasicServiceURL = settings.Elements("SubmissionInformation").Elements("ERecordingBasicServiceURL").Value,
                .ERecordingAlternateServiceURL = settings.Elements("SubmissionInformation").Elements("ERecordingAlternateServiceURL").Value,
                .VendorCode = settings.Elements("SubmissionInformation").Elements("VendorCode").Value,
                .Version = settings.Elements("SubmissionInformation").@version.ToDouble()
                       }

                       Dim eRequest = New ERequestSubmissionInformation() With {
                    .ERequestPluginAddress = settings.Elements("ERequestSubmissionInformation").Elements("ERequestPluginAddress").Value,
                    .Password = decryptPassword(settings.Elements("ERequestSubmissionInformation").Elements("Password").Value),
                    .Username = settings.Elements("ERequestSubmissionInformation").Elements("Username").Value,
                    .ERequestPluginPort = settings.Elements("ERequestSubmissionInformation").Elements("ERequestPluginPort").Value,
                    .ERequestBasicServiceURL = settings.Elements("ERequestSubmissionInformation").Elements("ERequestBasicServiceURL").Value,
                    .Version = settings.Elements("ERequestSubmissionInformation").@version.ToDouble()
                       }

                       Dim taxWise = New TaxWiseSubmissionInformation() With {
                    .TaxWisePluginAddress = settings.Elements("TaxWiseSubmissionInformation").Elements("TaxWisePluginAddress").Value,
                    .Password = decryptPassword(settings.Elements("TaxWiseSubmissionInformation").Elements("Password").Value),
                    .Username = settings.Elements("TaxWiseSubmissionInformation").Elements("Username").Value,
                    .TaxWisePluginPort = settings.Elements("TaxWiseSubmissionInformation").Elements("TaxWisePluginPort").Value,
                    .TaxWiseBasicServiceURL = settings.Elements("TaxWiseSubmissionInformation").Elements("TaxWiseBasicServiceURL").Value,
                    .Version = settings.Elements("TaxWiseSubmissionInformation").@version.ToDouble()
                       }

                       ' The ClientInformation element has no version attribute, and none is read
                       ' for it.
                       Dim client = New ClientInformation() With {
                    .DocuProServerAddress = settings.Elements("ClientInformation").Elements("DocuProServerLocation").Value,
                    .DocuProServerPort = settings.Elements("ClientInformation").Elements("DocuProServerPort").Value,
                    .SoundForERecording = settings.Elements("ClientInformation").Elements("PlaySoundForERecording").Value,
                    .ToastForERecording = settings.Elements("ClientInformation").Elements("ShowToastForERecording").Value
                      }

                       ' The root's version attribute is compared with the defaults' version; each
                       ' section's own version attribute becomes that section's Version.
                       Return New With {
                    .Version = settings.@version.ToDouble(),
                    .Info = info,
                    .ERequest = eRequest,
                    .TaxWise = taxWise,
                    .Client = client
                   }
                   End Function)

        Dim information = informations.FirstOrDefault()
        ' An empty sequence gives Nothing here and leads to the Else branch.
        If (information IsNot Nothing) Then
            Return New LocalInformation() With {
                .ClientInformation = information.Client,
                .SubmissionInformation = information.Info,
                .ERequestSubmissionInformation = information.ERequest,
                .TaxWiseSubmissionInformation = information.TaxWise,
                .Version = information.Version
              }
        Else
            ' All sections stay Nothing and Version stays 0. initializeSession then picks the
            ' defaults whenever their version is above 0, and convertInfoToXml needs the sections
            ' set before a save.
            Return New LocalInformation()
        End If
    End Function

    Private Function convertInfoToXml(localInformation As LocalInformation) As String
        ' Each of the four sections must be non-null, because the embedded expressions read their
        ' members directly.
        Dim info As SubmissionInformation = localInformation.SubmissionInformation
        Dim eRequest As ERequestSubmissionInformation = localInformation.ERequestSubmissionInformation
        Dim taxWise As TaxWiseSubmissionInformation = localInformation.TaxWiseSubmissionInformation
        Dim client As ClientInformation = localInformation.ClientInformation
        Dim version As Double = localInformation.Version

        ' LINQ to XML escapes embedded values as text. A Nothing value yields an empty element,
        ' which loads back as an empty string. Passwords are written encrypted for the current user.
        Return _
            <LocalCommunicator version=<%= version.ToString %>>
                <SubmissionInformation version=<%= info.Version.ToString %>>
                    <ERecordingPluginAddress><%= info.ERecordingPluginAddress %></ERecordingPluginAddress>
                    <ERecordingPluginPort><%= info.ERecordingPluginPort %></ERecordingPluginPort>
                    <ERecordingServiceURL><%= info.ERecordingServiceURL %></ERecordingServiceURL>
                    <ERecordingBasicServiceURL><%= info.ERecordingBasicServiceURL %></ERecordingBasicServiceURL>
                    <ERecordingAlternateServiceURL><%= info.ERecordingAlternateServiceURL %></ERecordingAlternateServiceURL>
                    <VendorUsername><%= info.Username %></VendorUsername>
                    <VendorPassword><%= encryptPassword(info.Password) %></VendorPassword>
                    <VendorCode><%= info.VendorCode %></VendorCode>
                </SubmissionInformation>
                <ERequestSubmissionInformation version=<%= eRequest.Version.ToString %>>
                    <ERequestPluginAddress><%= eRequest.ERequestPluginAddress %></ERequestPluginAddress>
                    <ERequestPluginPort><%= eRequest.ERequestPluginPort %></ERequestPluginPort>
                    <ERequestBasicServiceURL><%= eRequest.ERequestBasicServiceURL %></ERequestBasicServiceURL>
                    <Username><%= eRequest.Username %></Username>
                    <Password><%= encryptPassword(eRequest.Password) %></Password>
                </ERequestSubmissionInformation>
                <TaxWiseSubmissionInformation version=<%= taxWise.Version.ToString %>>
                    <TaxWisePluginAddress><%= taxWise.TaxWisePluginAddress %></TaxWisePluginAddress>
                    <TaxWisePluginPort><%= taxWise.TaxWisePluginPort %></TaxWisePluginPort>
                    <TaxWiseBasicServiceURL><%= taxWise.TaxWiseBasicServiceURL %></TaxWiseBasicServiceURL>
                    <Username><%= taxWise.Username %></Username>
                    <Password><%= encryptPassword(taxWise.Password) %></Password>
                </TaxWiseSubmissionInformation>
                <ClientInformation>
                    <DocuProServerLocation><%= client.DocuProServerAddress %></DocuProServerLocation>
                    <DocuProServerPort><%= client.DocuProServerPort %></DocuProServerPort>
                    <PlaySoundForERecording><%= client.SoundForERecording %></PlaySoundForERecording>
                    <ShowToastForERecording><%= client.ToastForERecording %></ShowToastForERecording>
                </ClientInformation>
            </LocalCommunicator>.ToString()
    End Function

    ''' <summary>
    ''' Encrypts a password for the current Windows user, as Base64 text for the settings file.
    ''' </summary>
    Friend Shared Function encryptPassword(password As String) As String
        ' Nothing and empty strings pass through unchanged, so an empty password is written as an
        ' empty element.
        If String.IsNullOrEmpty(password) Then Return password
        ' The data is protected in CurrentUser scope with no extra entropy, so only the same
        ' Windows user account can unprotect the Base64 text.
        Return Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(password), Nothing, DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' A stored value that encryptPassword did not write, such as one typed into the file, is
    ''' the password as it stands.
    ''' </summary>
    Friend Shared Function decryptPassword(storedPassword As String) As String
        ' Mirrors encryptPassword, which leaves empty values as they are.
        If String.IsNullOrEmpty(storedPassword) Then Return storedPassword
        Try
            Return Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(storedPassword), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is CryptographicException
            ' This also covers a value encrypted by another Windows user, which comes back as its
            ' Base64 text rather than the password.
            Return storedPassword
        End Try
    End Function

    Private ReadOnly Property DefaultSettingsFilePath
        Get
            ' Recomputed on each access from the current user's Documents folder and joined to the
            ' file name with a backslash.
            Return $"{Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)}\{SettingsXml.SettingsFileName}"
        End Get
    End Property
End Class
End Namespace
