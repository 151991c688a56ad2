' Holds the loaded settings sections. Version is the root version that InformationFactory compares
' and writes, and it stays 0 when nothing was parsed.
Namespace Settings
Public Class LocalInformation
    Public Property SubmissionInformation As SubmissionInformation
    Public Property ERequestSubmissionInformation As ERequestSubmissionInformation
    Public Property TaxWiseSubmissionInformation As TaxWiseSubmissionInformation
    Public Property ClientInformation As ClientInformation
    Public Property DocumentAPIInformation As DocumentAPIInformation
    Public Property Version As Double = 0
End Class
End Namespace
