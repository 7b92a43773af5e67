Imports System.Xml
Imports SeldaRio.CommandLine
Imports SeldaRio.XML
Imports Xunit

Public Class SeldaRioTests

    Public Class Settings
        Public Property Name As String
        Public Property Timeout As TimeSpan
    End Class

    Private Shared Function Read(xml As String, serializer As GenericXMLDocumentSerializer(Of Settings)) As Settings
        Dim doc As New XmlDocument
        doc.LoadXml(xml)
        Return serializer.Deserialize(doc, "S")
    End Function

    <Fact>
    Public Sub OldBareNumberTimeSpanReadsAsDays()
        Dim xml = "<Complex name='S'><Properties><Simple name='Timeout' value='5000'/></Properties></Complex>"
        Assert.Equal(TimeSpan.FromDays(5000), Read(xml, New GenericXMLDocumentSerializer(Of Settings)).Timeout)
    End Sub

    <Fact>
    Public Sub IgnoredPropertyIsNeitherWrittenNorRead()
        Dim serializer As New GenericXMLDocumentSerializer(Of Settings)
        serializer.PropertiesToIgnore.Add(New XMLDocumentSerializer.PropertyToIgnore(GetType(Settings), "Name"))
        Dim xml = serializer.Serialize(New Settings With {.Name = "PLC1", .Timeout = TimeSpan.FromSeconds(3)}, "S")
        Assert.DoesNotContain("PLC1", xml)
        Dim loaded = Read(xml.Replace("<Properties>", "<Properties><Simple name='Name' value='PLC2'/>"), serializer)
        Assert.Null(loaded.Name)
        Assert.Equal(TimeSpan.FromSeconds(3), loaded.Timeout)
    End Sub

    <Theory>
    <InlineData("prog -Unknown")>
    <InlineData("prog Upload")>
    <InlineData("prog -Mpi=two")>
    <InlineData("prog -Mpi")>
    Public Sub BadArgumentThrows(commandLine As String)
        Dim parser As New CommandLineParser With {.Arguments = {New BooleanCmdArguement("Upload"), New IntegerCmdArguement("Mpi")}}
        Assert.Throws(Of ArgumentException)(Sub() parser.Parse(commandLine))
    End Sub

End Class
