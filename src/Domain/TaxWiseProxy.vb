Imports CalroDor.Settings
Imports DocuPro_TaxWise_Portal.Domain

Namespace Domain
    ''' <summary>
    ''' Each call opens a new connection from ConnectionFactory, makes one call, then disconnects.
    ''' </summary>
    Public Class TaxWiseProxy
#Region "Fields"

        ''' <summary>
        ''' Default binding name, kept for every source except BasicService, where the constructor
        ''' replaces it.
        ''' </summary>
        Private ReadOnly _configName As String = "NetTcpBinding_ITaxWiseService"
        ''' <summary>
        ''' Assigned to _configName only when the source is BasicService.
        ''' </summary>
        Private ReadOnly _basicServiceConfigName As String = "BasicHttpBinding_ITaxWiseBasic"
        ''' <summary>
        ''' Stays empty for any source other than LocalPlugin and BasicService, and the empty value
        ''' is still passed to ConnectionFactory on every call.
        ''' </summary>
        Private ReadOnly _address As String = String.Empty
        ''' <summary>
        ''' Set only in the constructor. Each call passes it to ConnectionFactory along with the
        ''' config name and address, so the factory sees the same three values for the life of the
        ''' proxy.
        ''' </summary>
        Private _source As SourceType

#End Region

#Region "Methods"

        ''' <summary>
        ''' All search criteria are passed as strings, unchanged and in this order, to the
        ''' connector.
        ''' </summary>
        Public Function GetMatchingTitles(ByVal titleNumber As String, ByVal ownerName As String, ByVal issueDate As String, ByVal vin As String, ByVal salesTaxNumber As String, ByVal typeCode As String,
                                          ByVal makeCode As String, ByVal modelCode As String, ByVal bodyTypeCode As String, ByVal year As String) As String
            ' Returned only after a successful call. Any exception from the factory or the
            ' connector propagates instead of this empty default.
            Dim returnValue As String = String.Empty
            ' Created before Try, so a factory failure leaves nothing to disconnect. A fresh
            ' connector is used for each call.
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.GetMatchingTitles(titleNumber, ownerName, issueDate, vin, salesTaxNumber, typeCode, makeCode, modelCode, bodyTypeCode, year)
            Finally
                ' Runs whether or not the service call throws, so the connector is released on
                ' both paths.
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Forwards a single title number unchanged over its own short-lived connection.
        ''' </summary>
        Public Function GetTitle(ByVal titleNumber As String) As String
            Dim returnValue As String = String.Empty
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.GetTitle(titleNumber)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        Public Function GetTitles(ByVal titleNumbers As String) As String
            Dim returnValue As String = String.Empty
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                ' Splits on "|" with empty entries kept: "A||B" gives three numbers, one of them
                ' empty, and "" gives a single empty number. Nothing throws NullReferenceException.
                Dim numbers() As String = titleNumbers.Split("|"c)
                ' The whole array is sent in one connector call rather than one call per number.
                returnValue = connection.GetTitles(numbers)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' The title number and the new sales tax number go to the connector as one request on one
        ''' connection; the proxy does not check either value.
        ''' </summary>
        Public Function UpdateSalesTaxNumber(ByVal titleNumber As String, ByVal salesTaxNumber As String) As String
            Dim returnValue As String = String.Empty
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.UpdateSalesTaxNumber(titleNumber, salesTaxNumber)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Opens a connection the same way as the other calls, so a failure from the factory or the
        ''' call surfaces as an exception rather than as a returned value.
        ''' </summary>
        Public Function CanConnect() As String
            Dim returnValue As String = String.Empty
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.CanConnect()
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Only LocalPlugin and BasicService set an address. For any other source the address stays
        ''' empty and the net.tcp config name is kept.
        ''' </summary>
        Public Sub New(ByVal submissionInformation As TaxWiseSubmissionInformation, ByVal source As SourceType)
            ' An explicit NullReferenceException is thrown here rather than ArgumentNullException,
            ' matching the other proxy's constructor.
            If submissionInformation Is Nothing Then Throw New NullReferenceException("Submission Information is null or can not be found.")
            ' The plugin address must be non-empty for every source, including BasicService.
            If String.IsNullOrEmpty(submissionInformation.TaxWisePluginAddress) Then Throw New ArgumentNullException("DocuPro Server Address in the Submission Information object is null.")

            ' Stored before the branches so that it is set for every source, including those that
            ' leave the address empty.
            _source = source
            If source = SourceType.LocalPlugin Then
                If String.IsNullOrEmpty(submissionInformation.TaxWisePluginAddress) Then Throw New ArgumentNullException("Plugin address in the Submission Information object is null.")
                ' The port is required only on the LocalPlugin path.
                If String.IsNullOrEmpty(submissionInformation.TaxWisePluginPort) Then Throw New ArgumentNullException("Plugin Port Number in the Submission Information object is null.")

                _address = String.Format("net.tcp://{0}:{1}", submissionInformation.TaxWisePluginAddress, submissionInformation.TaxWisePluginPort)
            ElseIf source = SourceType.BasicService Then
                If String.IsNullOrEmpty(submissionInformation.TaxWiseBasicServiceURL) Then Throw New ArgumentNullException("TaxWise Basic Service URL in the Submission Information object is null.")

                ' The URL is used unchanged as the endpoint, and switching _configName makes the
                ' factory receive the basic HTTP binding name instead of the net.tcp one.
                _address = submissionInformation.TaxWiseBasicServiceURL
                _configName = _basicServiceConfigName
            End If
        End Sub

#End Region

    End Class
End Namespace
