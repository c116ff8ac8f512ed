''' <summary>
''' Holds a group of comment text lines together with a type string and a dimension number. The
''' values sit in protected fields behind overridable properties, which lets derived classes change
''' how they are stored or read. CollectionComments is a list of these objects that writes itself to
''' an XML file with XmlSerializer and reads one back the same way. XmlSerializer needs the
''' parameterless constructors, and it stores only the public read/write properties. Saving returns
''' False after any error, and loading returns a new empty collection instead of throwing. Callers
''' therefore cannot tell an unreadable file from one that held no comments.
''' </summary>
<Serializable()>Public Class ClassComment

#Region "Eigenschaften"
        Protected sZeilen As List(Of String)
        Protected sTyp As String
        Protected iDimensionNr As Integer

#End Region

#Region "Methoden"

        'Konstruktoren
        Public Sub New()

        End Sub
        Public Sub New(ByVal Zeilen As List(Of String), ByVal Typ As String)
            sZeilen = Zeilen
            sTyp = Typ
        End Sub

        Public Overridable Property Zeilen As List(Of String)
            Get
                Return sZeilen
            End Get
            Set(value As List(Of String))
                sZeilen = value
            End Set
        End Property

        Public Overridable Property Typ As String
            Get
                Return sTyp
            End Get
            Set(value As String)
                sTyp = value
            End Set
        End Property

        Public Overridable Property DimensionNumber As Integer
            Get
                Return iDimensionNr
            End Get
            Set(value As Integer)
                iDimensionNr = value
            End Set
        End Property

#End Region

    End Class
    <Serializable()>
    Public Class CollectionComments
        Inherits List(Of ClassComment)


        Private myActualKommentar As ClassComment

#Region " Methoden "

        'Konstruktoren
        Public Sub New()


        End Sub

        Public Sub New(ByVal collection As ICollection(Of ClassComment))
            MyBase.New(collection)

        End Sub

        ' xml serialisieren
        Public Function XMLSerializeComments(ByVal FullFileName As String) As Boolean
            ' Serialisierungsvorgang
            Dim mySerializer As New System.Xml.Serialization.XmlSerializer(GetType(CollectionComments))

            Dim myWriter As System.IO.StreamWriter = Nothing
            Try

                ' Textdatei zum Schreiben öffnen
                myWriter = New System.IO.StreamWriter(FullFileName)

                ' Objekt in XML-Datei serialisieren
                mySerializer.Serialize(myWriter, Me)

                myWriter.Flush()
                myWriter.Dispose()

                ' Datei schließen
                myWriter.Close()
            Catch ex As Exception
                ' Close the file on failure too; closing flushes and can throw again, e.g. on a full disk.
                Try
                    If myWriter IsNot Nothing Then myWriter.Dispose()
                Catch
                End Try
                Return False
            End Try

            Return True
        End Function


        Public Shared Function XmlDeserializeComments(ByVal FullFileName As String) As CollectionComments
            Dim obj As Object
            Dim myReader As System.IO.StreamReader = Nothing

            Try

                ' Serialisierungsvorgang
                Dim mySerializer As New System.Xml.Serialization.XmlSerializer(GetType(CollectionComments))
                myReader = New System.IO.StreamReader(FullFileName)

                ' XML-Datei deserialisieren
                obj = mySerializer.Deserialize(myReader)
                mySerializer = Nothing

                ' Datei schließen
                myReader.Dispose()
                myReader.Close()
                myReader = Nothing

                XmlDeserializeComments = CType(obj, CollectionComments)
            Catch ex As Exception
                If myReader IsNot Nothing Then myReader.Dispose()
                Return New CollectionComments

            End Try


        End Function

#End Region

    End Class
