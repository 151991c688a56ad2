' Plain container that ties the submission, client and document API settings to the settings file
' version.
Imports CalroDor.Settings

Public Class LocalInformation
    Public Property SubmissionInformation As SubmissionInformation
    Public Property ClientInformation As ClientInformation
    Public Property DocumentAPIInformation As DocumentAPIInformation
    Public Property Version As Double = 0.0

End Class
