Namespace Domain
    ''' <summary>
    ''' The eRecording calls; the eRecording tab's list items carry these numbers as their Tag.
    ''' </summary>
    Public Enum SubmissionType
        RecordNew
        GetDocumentTypes
        GetDocumentTypesWithFees
        RetrieveRecorded
        RetrieveRejected
        GetStatus
    End Enum

    ''' <summary>
    ''' The eRequest calls, named by the eRequests tab's list items.
    ''' </summary>
    Public Enum ERequestSubmissionType
        GetForms
        GetFormFields
        GetFieldValueOptions
        SubmitERequest
    End Enum

    ''' <summary>
    ''' The TaxWise calls; the TaxWise tab's list items carry these numbers as their Tag.
    ''' </summary>
    Public Enum TaxWiseSubmissionType
        GetMatchingTitle
        GetTitle
        UpdateSalesTaxNumber
        TestConnectionInfo
        GetTitles
    End Enum
End Namespace
