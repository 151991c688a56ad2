''' <summary>
''' Supplies the built-in default settings as an XML string, plus the file name under which
''' InformationFactory stores them in the Documents folder. The root version attribute, 1.0 here, is
''' what InformationFactory compares with a saved file to decide whether to replace it with these
''' defaults.
''' </summary>
Public Class SettingsXml
    Public Const SettingsFileName As String = "CalroDorSettings.xml"

    Public Shared Function SettingsFile() As String
        Dim settingsDocument = New XElement("LocalCommunicator",
              New XAttribute("version", "1.0"),
              New XElement("SubmissionInformation",
                           New XElement("BrateNoServerLocation", "192.168.100.236"),
                           New XElement("BrateNoServerPort", "8733"),
                           New XElement("VendorUsername", "Simplifile"),
                           New XElement("VendorPassword", "VENDOR_PASSWORD_PLACEHOLDER"),
                           New XElement("VendorCode", "SIMP")),
               New XElement("ClientInformation",
                  New XElement("BrateNoServerLocation", "192.168.100.236"),
                  New XElement("BrateNoServerPort", "8733"),
                  New XElement("PlaySoundForERecording", "yes"),
                  New XElement("ShowToastForERecording", "yes")))

        Return settingsDocument.ToString

    End Function

End Class
