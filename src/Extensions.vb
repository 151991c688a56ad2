Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Runtime.CompilerServices

Public Module Extensions
#Region "Methods"

    <Extension()>
    Public Function ToXmlElements(ByVal xmlString As String) As IEnumerable(Of XElement)
        ' Null or empty input is replaced by a placeholder document, so it yields one root element
        ' instead of a parse failure.
        If String.IsNullOrEmpty(xmlString) Then
            xmlString = "<DUMMY_XML>This xml is from the Extensions object because there was no initial XML</DUMMY_XML>"
        End If

        Try
            Dim buffer As New MemoryStream(xmlString.ToByteArray())
            Dim reader As XmlReader = XmlReader.Create(buffer)
            Dim xDoc As XDocument = XDocument.Load(reader)
            ' XDocument.Elements yields only the root element, not its descendants.
            Return xDoc.Elements
        Catch
            Throw
        End Try
    End Function

    <Extension()>
    Public Function ToByteArray(ByVal text As String) As Byte()
        Return Encoding.UTF8.GetBytes(text)
    End Function

    <Extension()>
    Public Function ToExclusions(ByVal exclusionXML As IEnumerable(Of XElement)) As List(Of String)
        Dim returnValues As New List(Of String)
        ' Takes the value of the first Exclude child of each element; an element without one adds
        ' Nothing to the list.
        Dim values As IEnumerable(Of String) = exclusionXML.Select(Function(exclusion) exclusion.<Exclude>.Value)
        For Each value As String In values
            returnValues.Add(value)
        Next
        Return returnValues
    End Function

    <Extension()>
    Public Function ToDouble(ByVal doubleString As String) As Double
        ' Null, empty or unparseable text gives 0, so "2.5" returns 2.5 but "abc" returns 0;
        ' parsing follows the current culture.
        If String.IsNullOrEmpty(doubleString) Then Return 0
        Dim retVal As Double = 0
        If Double.TryParse(doubleString, retVal) Then
            Return retVal
        End If
        Return 0
    End Function

#End Region


End Module
