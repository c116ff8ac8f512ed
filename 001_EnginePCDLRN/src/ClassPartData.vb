' Groups the data for one measured part: its name and path strings plus its trace field, dimension
' and comment collections. It also provides a list of such parts that saves to, and loads from, a
' single XML file in which each part's collections are nested, so one file carries the whole tree.
' A save reports failure as False, and a load returns an empty list on any failure.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports System.Collections.Generic

<Serializable()> Public Class ClassPartData

    ''' <summary>
    ''' No constructor creates these collections, so they are Nothing until assigned. Callers must
    ''' set them before adding items, and a loaded part keeps Nothing wherever its XML lacks the
    ''' element.
    ''' </summary>
    Protected myTracefields As CollectionTracefields
    Protected myDimensions As CollectionDimensions
    Protected MyComments As CollectionComments
    ''' <summary>
    ''' These three strings are stored independently, and FullPartName is not derived from PartName
    ''' and PartPath here.
    ''' </summary>
    Protected myPartName, myPartPath, myFullPartName As String


    Public Overridable Property PartName() As String
        Get
            Return myPartName
        End Get
        Set(ByVal Value As String)
            myPartName = Value
        End Set
    End Property

    Public Overridable Property PartPath() As String
        Get
            Return myPartPath
        End Get
        Set(ByVal Value As String)
            myPartPath = Value
        End Set
    End Property

    Public Overridable Property FullPartName() As String
        Get
            Return myFullPartName
        End Get
        Set(ByVal Value As String)
            myFullPartName = Value
        End Set
    End Property


    Public Overridable Property Tracefields() As CollectionTracefields
        Get
            Return myTracefields
        End Get
        Set(ByVal Value As CollectionTracefields)
            myTracefields = Value
        End Set
    End Property


    Public Overridable Property Dimensions() As CollectionDimensions
        Get
            Return myDimensions
        End Get
        Set(ByVal Value As CollectionDimensions)
            myDimensions = Value
        End Set
    End Property

    Public Overridable Property Comments() As CollectionComments
        Get
            Return MyComments
        End Get
        Set(ByVal Value As CollectionComments)
            MyComments = Value
        End Set
    End Property

End Class


''' <summary>
''' Because this class derives from List(Of ClassPartData), XmlSerializer writes only the parts,
''' each with its nested dimensions, trace fields and comments.
''' </summary>
<Serializable()> Public Class CollectionPartData
    Inherits Generic.List(Of ClassPartData)

    Private myActualPartData As ClassPartData

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal collection As Generic.ICollection(Of ClassPartData))
        MyBase.New(collection)
    End Sub

    ''' <summary>
    ''' Writes every part and its nested collections to FullFileName, replacing the file. Returns
    ''' False on an error inside the Try instead of throwing.
    ''' </summary>
    Public Function XMLSerializePartData(ByVal FullFileName As String) As Boolean
        Dim writer As New XmlSerializer(GetType(CollectionPartData))
        Dim stream As StreamWriter
        Try
            stream = New StreamWriter(FullFileName)
            writer.Serialize(stream, Me)
            stream.Flush()
            stream.Dispose()
            stream.Close()
        Catch ex As Exception
            ' Close the file on failure too; closing flushes and can throw again, e.g. on a full disk.
            Try
                If stream IsNot Nothing Then stream.Dispose()
            Catch
            End Try
            XMLSerializePartData = False
            Exit Function
        End Try
        XMLSerializePartData = True
    End Function

    Public Shared Function XmlDeserializePartData(ByVal FullFileName As String) As CollectionPartData
        Dim obj As Object
        Dim Serializer As XmlSerializer
        Dim fs As StreamReader
        Dim RC As New CollectionPartData
        Try
            Serializer = New XmlSerializer(GetType(CollectionPartData))
            fs = New StreamReader(FullFileName)
            obj = Serializer.Deserialize(fs)
            Serializer = Nothing
            fs.Dispose()
            fs.Close()
            fs = Nothing
            RC = obj
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Dispose()
            ' A failed load returns a new empty list rather than Nothing, so callers can iterate
            ' the result without a null check.
            XmlDeserializePartData = New CollectionPartData
            Exit Function
        End Try
        XmlDeserializePartData = RC
    End Function

End Class
