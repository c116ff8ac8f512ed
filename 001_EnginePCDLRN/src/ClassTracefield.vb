' Stores name and value pairs called trace fields, each of which can be tied to a dimension
' number. It also provides a list type that can test whether a name is present and can save the
' list to XML or load it back. Failed saves return False, and failed loads return an empty list.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports System.Collections.Generic

<Serializable()> Public Class ClassTracefield

    Protected sName As String
    Protected sValue As String 'wert
    Protected iDimensionNr As Integer

    ''' <summary>
    ''' XmlSerializer needs this empty constructor to create trace fields while reading XML.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' DimensionNumber stays 0 unless it is set afterwards.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Wert As String)
        sName = Name : sValue = Wert
    End Sub

    Public Overridable Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property


    Public Overridable Property Value() As String
        Get
            Return sValue
        End Get
        Set(ByVal Value As String)
            sValue = Value
        End Set
    End Property

    Public Overridable Property DimensionNumber() As Integer
        Get
            Return iDimensionNr
        End Get
        Set(ByVal Value As Integer)
            iDimensionNr = Value
        End Set
    End Property

End Class

<Serializable()> Public Class CollectionTracefields
    Inherits Generic.List(Of ClassTracefield)
    ''' <summary>
    ''' This delegate has the same signature as MatchcodeChecken, so that check can be handed to
    ''' other code as a callback.
    ''' </summary>
    Public Delegate Function MatchcodeCheckenDelegate(ByVal Matchcode_Name As String) As Boolean

    Private myActualÜberwachungsfeld As ClassTracefield

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal collection As Generic.ICollection(Of ClassTracefield))
        MyBase.New(collection)
    End Sub

    ''' <summary>
    ''' Scans the list in order and returns True at the first element whose Name equals
    ''' Matchcode_Name, or False for an empty list. Duplicate names are allowed, and only their
    ''' presence is reported. Under VB string equality, Nothing equals "", so an unnamed field
    ''' matches an empty search name.
    ''' </summary>
    Public Function MatchcodeChecken(ByVal Matchcode_Name As String) As Boolean
        For Each Ü As ClassTracefield In Me
            If Ü.Name = Matchcode_Name Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes the list as XML to FullFileName, replacing the file. Returns True on success and
    ''' False on an error inside the Try.
    ''' </summary>
    Public Function XMLSerializeTracefields(ByVal FullFileName As String) As Boolean
        Dim writer As New XmlSerializer(GetType(CollectionTracefields))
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
            XMLSerializeTracefields = False
            Exit Function
        End Try
        XMLSerializeTracefields = True
    End Function

    ''' <summary>
    ''' Returns the loaded list, or an empty list when the file is missing or its XML does not match
    ''' this type.
    ''' </summary>
    Public Shared Function XmlDeserializeTracefields(ByVal FullFileName As String) As CollectionTracefields
        Dim obj As Object
        Dim Serializer As XmlSerializer
        Dim fs As StreamReader
        Dim RC As New CollectionTracefields
        Try
            Serializer = New XmlSerializer(GetType(CollectionTracefields))
            fs = New StreamReader(FullFileName)
            obj = Serializer.Deserialize(fs)
            Serializer = Nothing
            fs.Dispose()
            fs.Close()
            fs = Nothing
            RC = obj
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Dispose()
            'Ist gewollt !!!
        End Try
        Return RC
    End Function

End Class
