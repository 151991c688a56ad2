' Supplies the default settings as XML text. InformationFactory parses it on every load and writes
' it out when no settings file exists or when this root version is higher.
Namespace Settings
Public Class SettingsXml
    Public Const SettingsFileName As String = "CalroDorSettings.xml"

    Public Shared Function SettingsFile() As String
        ' Raising this root version makes the next load replace a stored file with a lower
        ' version, discarding its values.
        Return _
            <LocalCommunicator version="1.0">
                <SubmissionInformation>
                    <ERecordingPluginAddress>192.168.100.236</ERecordingPluginAddress>
                    <ERecordingPluginPort>8733</ERecordingPluginPort>
                    <VendorUsername>YOUR_VENDOR_USERNAME</VendorUsername>
                    <VendorPassword>YOUR_VENDOR_PASSWORD</VendorPassword>
                    <VendorCode>SIMP</VendorCode>
                </SubmissionInformation>
                <ClientInformation>
                    <DocuProServerLocation>192.168.100.236</DocuProServerLocation>
                    <DocuProServerPort>8733</DocuProServerPort>
                    <PlaySoundForERecording>yes</PlaySoundForERecording>
                    <ShowToastForERecording>yes</ShowToastForERecording>
                </ClientInformation>
            </LocalCommunicator>.ToString()
    End Function
End Class
End Namespace
