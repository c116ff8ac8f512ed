Imports System.Drawing

''' <summary>Job 15: the collected dimensions, comments, trace fields and part data saved as XML and read back.</summary>
Public Class CollectionsTests

    <Fact>
    Public Sub DimensionsSavedAsXmlAreReadBack()
        Dim fileName As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Dim dims As New CollectionDimensions From {
            New ClassDimension With {.ID = "DIM1", .AxisLetter = "X", .Nominal = 10.5, .Measured = 10.52, .UTol = 0.1}}
        Assert.True(dims.XMLSerializeMerkmale(fileName))
        Dim back As CollectionDimensions = CollectionDimensions.XmlDeserializeMerkmale(fileName)
        File.Delete(fileName)
        Assert.Equal("DIM1", back(0).ID)
        Assert.Equal(10.52, back(0).Measured)
        Assert.Equal(0.1, back(0).UTol)
    End Sub

    <Fact>
    Public Sub MissingFileGivesAnEmptyList()
        Assert.Empty(CollectionDimensions.XmlDeserializeMerkmale(Path.Combine(Path.GetTempPath(), "missing.xml")))
    End Sub

End Class
