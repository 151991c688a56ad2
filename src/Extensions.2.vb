Imports System.IO
Imports System.Xml
Imports System.Runtime.CompilerServices
Imports System.Text

Public Module Extensions

    <Extension()> _
    Public Function ToXmlElements(ByVal xmlString As String) As IEnumerable(Of XElement)
        ' Empty input becomes a placeholder root with no version or children, so settings parse to
        ' version 0 with empty values.
        If String.IsNullOrEmpty(xmlString) Then
            xmlString = "<DUMMY_XML>This xml is from the Extensions object because there was no initial XML</DUMMY_XML>"
        End If

        Try
            Dim memoryStream As New MemoryStream(xmlString.ToByteArray())
            Dim xmlReader As XmlReader = XmlReader.Create(memoryStream)
            Dim doc As XDocument = XDocument.Load(xmlReader)
            ' Returns only the root element; malformed XML throws to the caller.
            Return doc.Elements
        Catch
            Throw
        End Try
    End Function

    <Extension()> _
    Public Function ToByteArray(ByVal text As String) As Byte()
        Return Encoding.UTF8.GetBytes(text)
    End Function

    <Extension()> _
    Public Function ToExclusions(ByVal exclusionXML As IEnumerable(Of XElement)) As List(Of String)
        Dim exclusionList As New List(Of String)

        ' Elements without an Exclude child add Nothing to the list.
        For Each exclude As String In exclusionXML.Select(Function(exclusion) exclusion.<Exclude>.Value)
            exclusionList.Add(exclude)
        Next

        Return exclusionList
    End Function

    <Extension()> _
    Public Function ToDouble(ByVal doubleString As String) As Double
        If String.IsNullOrEmpty(doubleString) Then
            Return 0
        End If

        Dim convertedDouble As Double = 0
        ' Parsing follows the current culture; unparseable text such as "abc" gives 0.
        If Double.TryParse(doubleString, convertedDouble) Then
            Return convertedDouble
        End If

        Return 0

    End Function
End Module
