''' <summary>The collected dimensions, comments, trace fields and part data saved as XML and read back.</summary>
Public Class CollectionsTests

    ''' <summary>
    ''' One temporary file takes each collection in turn, and each read follows its own write. The
    ''' GUID name keeps parallel runs apart.
    ''' </summary>
    <Fact>
    Public Sub CollectionsSavedAsXmlAreReadBack()
        Dim fileName As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Dim dims As New CollectionDimensions From {
            New ClassDimension With {.ID = "DIM1", .AxisLetter = "X", .Nominal = 10.5, .Measured = 10.52, .UTol = 0.1}}
        Dim comments As New CollectionComments From {New ClassComment(New List(Of String) From {"line 1", "line 2"}, "REPORT")}
        Dim traces As New CollectionTracefields From {New ClassTracefield("Operator", "Smith")}
        ' The same file is written again for each collection before it is read back. Each
        ' assertion therefore checks only the collection written just before it.
        Assert.True(dims.XMLSerializeMerkmale(fileName))
        Assert.Equal(10.52, CollectionDimensions.XmlDeserializeMerkmale(fileName)(0).Measured)
        Assert.True(comments.XMLSerializeComments(fileName))
        Assert.Equal({"line 1", "line 2"}, CollectionComments.XmlDeserializeComments(fileName)(0).Zeilen)
        Assert.True(traces.XMLSerializeTracefields(fileName))
        Assert.True(CollectionTracefields.XmlDeserializeTracefields(fileName).MatchcodeChecken("Operator"))
        Dim parts As New CollectionPartData From {
            New ClassPartData With {.PartName = "P1", .Dimensions = dims, .Comments = comments, .Tracefields = traces}}
        Assert.True(parts.XMLSerializePartData(fileName))
        Dim back As ClassPartData = CollectionPartData.XmlDeserializePartData(fileName)(0)
        ' The file is deleted before the final assertions, so a failure in those assertions does
        ' not leave the file behind.
        File.Delete(fileName)
        Assert.Equal({"P1", "DIM1", "REPORT", "Smith"}, {back.PartName, back.Dimensions(0).ID, back.Comments(0).Typ, back.Tracefields(0).Value})
        Assert.Equal(0.1, back.Dimensions(0).UTol)
    End Sub

    <Fact>
    Public Sub MissingFileGivesAnEmptyList()
        ' A file that does not exist is read as an empty collection; no exception is expected.
        Assert.Empty(CollectionDimensions.XmlDeserializeMerkmale(Path.Combine(Path.GetTempPath(), "missing.xml")))
    End Sub

End Class
