''' <summary>
''' The Document API tab's input, copied from its controls on the UI thread and handed to the
''' background worker.
''' </summary>
Public Class DocumentAPIBackgroundWorkerEventArgs
    Inherits EventArgs

    Public Property ActionItem As Integer
    Public Property Source As Integer
    Public Property DocumentId As Integer?
    Public Property DocumentNumber As String
    Public Property FileNumber As String
    Public Property InstrumentCode As String
    Public Property BeginDate As Date?
    Public Property EndDate As Date?
    Public Property IncludeImages As Boolean
End Class
