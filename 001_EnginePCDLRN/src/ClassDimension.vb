' Holds one measured dimension as a set of plain values: raw Double results and tolerances, their
' preformatted text forms, feature and datum names, and flags for the command kind. It also
' provides a list type that saves a whole set of these dimensions to an XML file and loads it
' back. ClassDimension does no calculation except a number-to-text helper, so callers fill both
' the Double values and the Formated strings. Nothing here keeps those two forms consistent. A
' save returns False on failure instead of throwing, and a load returns an empty list on failure,
' so callers must check the flag or the count.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports System.Collections.Generic

''' <summary>
''' Every property is an Overridable wrapper over a private field, with no validation, so
''' XmlSerializer writes each one as an element. XmlSerializer also needs the implicit parameterless
''' constructor this class has, so adding a constructor with parameters would require declaring an
''' empty one as well.
''' </summary>
<Serializable()> Public Class ClassDimension

    ''' <summary>
    ''' The Formated* strings are text copies of the matching Double fields further down. The
    ''' setters do not update each other, so assigning Nominal leaves FormatedNominal stale until
    ''' the caller reformats it, for example with FctFormatDecimalPrecision.
    ''' </summary>
    Dim myID, myFormatedNominal, myFormatedMeasured, myFormatedDeviation As String
    Dim myFormatedLTol, myFormatedUTol, myFormatedOOT, myFormatedBonus, myFormatedMin, myFormatedMax As String
    Dim myStandard, myModifikator, myRange As String
    Dim myToleranceCode, myFeat1, myFeat2, myFeat3, myDatum1, myDatum2, myDatum3, myOutputType, myUnit As String
    Dim myMarked As Boolean
    Dim myCounter As Integer
    Dim myDimensionType As String
    Dim myDimensionNumber, myDimensionAxisCounter As Integer
    Dim myAxisLetter, myAxisLetterExtended As String 'um einen zusätzlichen Buchstaben erweitert

    Dim mySkipped As Boolean
    ''' <summary>
    ''' These are independent Booleans, and the class does not stop more than one command kind from
    ''' being True at the same time.
    ''' </summary>
    Dim myIsFCFCommand, myIsSIZECommand, myIsGEOTOLCommand, myIsLegacyCommand As Boolean
    Dim myIsTruePosition As Boolean

    ''' <summary>
    ''' Unassigned Doubles stay 0, and XmlSerializer leaves a field at 0 when its element is
    ''' missing. A loaded dimension with no Bonus element therefore reads as 0, not as absent.
    ''' </summary>
    Dim myNominal, myMeasured, myLTol, myUTol, myDeviation, myOutOfTol, myBonus, myMin, myMax As Double
    ''' <summary>
    ''' These are kept as two separate Integers, and nothing in this class combines them.
    ''' </summary>
    Dim myUIDHigh, myUIDLow As Integer
    Dim mySymbol As String

    Public Overridable Property ID() As String
        Get
            Return myID
        End Get
        Set(ByVal Value As String)
            myID = Value
        End Set
    End Property

    Public Overridable Property Counter() As Integer
        Get
            Return myCounter
        End Get
        Set(ByVal Value As Integer)
            myCounter = Value
        End Set
    End Property

    Public Overridable Property AxisLetter() As String
        Get
            Return myAxisLetter
        End Get
        Set(ByVal Value As String)
            myAxisLetter = Value
        End Set
    End Property

    Public Overridable Property AxisLetterExtended() As String
        Get
            Return myAxisLetterExtended
        End Get
        Set(ByVal Value As String)
            myAxisLetterExtended = Value
        End Set
    End Property

    Public Overridable Property FormatedNominal() As String
        Get
            Return myFormatedNominal
        End Get
        Set(ByVal Value As String)
            myFormatedNominal = Value
        End Set
    End Property

    Public Overridable Property FormatedMeasured() As String
        Get
            Return myFormatedMeasured
        End Get
        Set(ByVal Value As String)
            myFormatedMeasured = Value
        End Set
    End Property

    Public Overridable Property FormatedDeviation() As String
        Get
            Return myFormatedDeviation
        End Get
        Set(ByVal Value As String)
            myFormatedDeviation = Value
        End Set
    End Property

    Public Overridable Property FormatedLTol() As String
        Get
            Return myFormatedLTol
        End Get
        Set(ByVal Value As String)
            myFormatedLTol = Value
        End Set
    End Property

    Public Overridable Property FormatedUTol() As String
        Get
            Return myFormatedUTol
        End Get
        Set(ByVal Value As String)
            myFormatedUTol = Value
        End Set
    End Property

    Public Overridable Property FormatedOOT() As String
        Get
            Return myFormatedOOT
        End Get
        Set(ByVal Value As String)
            myFormatedOOT = Value
        End Set
    End Property

    Public Overridable Property FormatedBonus() As String
        Get
            Return myFormatedBonus
        End Get
        Set(ByVal Value As String)
            myFormatedBonus = Value
        End Set
    End Property

    Public Overridable Property FormatedMin() As String
        Get
            Return myFormatedMin
        End Get
        Set(ByVal Value As String)
            myFormatedMin = Value
        End Set
    End Property

    Public Overridable Property FormatedMax() As String
        Get
            Return myFormatedMax
        End Get
        Set(ByVal Value As String)
            myFormatedMax = Value
        End Set
    End Property


    Public Overridable Property Standard() As String
        Get
            Return myStandard
        End Get
        Set(ByVal Value As String)
            myStandard = Value
        End Set
    End Property

    Public Overridable Property Modifikator() As String
        Get
            Return myModifikator
        End Get
        Set(ByVal Value As String)
            myModifikator = Value
        End Set
    End Property

    Public Overridable Property Range() As String
        Get
            Return myRange
        End Get
        Set(ByVal Value As String)
            myRange = Value
        End Set
    End Property

    Public Overridable Property ToleranceCode() As String
        Get
            Return myToleranceCode
        End Get
        Set(ByVal Value As String)
            myToleranceCode = Value
        End Set
    End Property

    Public Overridable Property Feat1() As String
        Get
            Return myFeat1
        End Get
        Set(ByVal Value As String)
            myFeat1 = Value
        End Set
    End Property

    Public Overridable Property Feat2() As String
        Get
            Return myFeat2
        End Get
        Set(ByVal Value As String)
            myFeat2 = Value
        End Set
    End Property

    Public Overridable Property Feat3() As String
        Get
            Return myFeat3
        End Get
        Set(ByVal Value As String)
            myFeat3 = Value
        End Set
    End Property

    Public Overridable Property Datum1() As String
        Get
            Return myDatum1
        End Get
        Set(ByVal Value As String)
            myDatum1 = Value
        End Set
    End Property

    Public Overridable Property Datum2() As String
        Get
            Return myDatum2
        End Get
        Set(ByVal Value As String)
            myDatum2 = Value
        End Set
    End Property

    Public Overridable Property Datum3() As String
        Get
            Return myDatum3
        End Get
        Set(ByVal Value As String)
            myDatum3 = Value
        End Set
    End Property

    Public Overridable Property OutputType() As String
        Get
            Return myOutputType
        End Get
        Set(ByVal Value As String)
            myOutputType = Value
        End Set
    End Property

    Public Overridable Property Unit() As String
        Get
            Return myUnit
        End Get
        Set(ByVal Value As String)
            myUnit = Value
        End Set
    End Property

    Public Overridable Property Marked() As Boolean
        Get
            Return myMarked
        End Get
        Set(ByVal Value As Boolean)
            myMarked = Value
        End Set
    End Property


    Public Overridable Property DimensionType() As String
        Get
            Return myDimensionType
        End Get
        Set(ByVal Value As String)
            myDimensionType = Value
        End Set
    End Property

    Public Overridable Property DimensionNumber() As Integer
        Get
            Return myDimensionNumber
        End Get
        Set(ByVal Value As Integer)
            myDimensionNumber = Value
        End Set
    End Property

    Public Overridable Property DimensionAxisCounter() As Integer
        Get
            Return myDimensionAxisCounter
        End Get
        Set(ByVal Value As Integer)
            myDimensionAxisCounter = Value
        End Set
    End Property

    Public Overridable Property Skipped() As Boolean
        Get
            Return mySkipped
        End Get
        Set(ByVal Value As Boolean)
            mySkipped = Value
        End Set
    End Property

    Public Overridable Property IsFCFCommand() As Boolean
        Get
            Return myIsFCFCommand
        End Get
        Set(ByVal Value As Boolean)
            myIsFCFCommand = Value
        End Set
    End Property

    Public Overridable Property IsSIZECommand() As Boolean
        Get
            Return myIsSIZECommand
        End Get
        Set(ByVal Value As Boolean)
            myIsSIZECommand = Value
        End Set
    End Property

    Public Overridable Property IsGEOTOLCommand() As Boolean
        Get
            Return myIsGEOTOLCommand
        End Get
        Set(ByVal Value As Boolean)
            myIsGEOTOLCommand = Value
        End Set
    End Property

    Public Overridable Property IsLegacyCommand() As Boolean
        Get
            Return myIsLegacyCommand
        End Get
        Set(ByVal Value As Boolean)
            myIsLegacyCommand = Value
        End Set
    End Property

    Public Overridable Property IsTruePosition() As Boolean
        Get
            Return myIsTruePosition
        End Get
        Set(ByVal Value As Boolean)
            myIsTruePosition = Value
        End Set
    End Property

    Public Overridable Property Nominal() As Double
        Get
            Return myNominal
        End Get
        Set(ByVal Value As Double)
            myNominal = Value
        End Set
    End Property

    Public Overridable Property Measured() As Double
        Get
            Return myMeasured
        End Get
        Set(ByVal Value As Double)
            myMeasured = Value
        End Set
    End Property


    Public Overridable Property LTol() As Double
        Get
            Return myLTol
        End Get
        Set(ByVal Value As Double)
            myLTol = Value
        End Set
    End Property


    Public Overridable Property UTol() As Double
        Get
            Return myUTol
        End Get
        Set(ByVal Value As Double)
            myUTol = Value
        End Set
    End Property


    Public Overridable Property Deviation() As Double
        Get
            Return myDeviation
        End Get
        Set(ByVal Value As Double)
            myDeviation = Value
        End Set
    End Property


    Public Overridable Property OutOfTol() As Double
        Get
            Return myOutOfTol
        End Get
        Set(ByVal Value As Double)
            myOutOfTol = Value
        End Set
    End Property

    Public Overridable Property Bonus() As Double
        Get
            Return myBonus
        End Get
        Set(ByVal Value As Double)
            myBonus = Value
        End Set
    End Property

    Public Overridable Property Min() As Double
        Get
            Return myMin
        End Get
        Set(ByVal Value As Double)
            myMin = Value
        End Set
    End Property

    Public Overridable Property Max() As Double
        Get
            Return myMax
        End Get
        Set(ByVal Value As Double)
            myMax = Value
        End Set
    End Property

    Public Overridable Property UIDHigh() As Integer
        Get
            Return myUIDHigh
        End Get
        Set(ByVal Value As Integer)
            myUIDHigh = Value
        End Set
    End Property

    Public Overridable Property UIDLow() As Integer
        Get
            Return myUIDLow
        End Get
        Set(ByVal Value As Integer)
            myUIDLow = Value
        End Set
    End Property

    Public Overridable Property Symbol() As String
        Get
            Return mySymbol
        End Get
        Set(ByVal Value As String)
            mySymbol = Value
        End Set
    End Property


    ''' <summary>
    ''' Turns a Double into display text with a fixed number of decimal places. This is the only
    ''' logic in the class, and its result can be assigned to any of the Formated* properties.
    ''' </summary>
    Public Function FctFormatDecimalPrecision(doubleValue As Double, AnzDecimalPlaces As Integer) As String
        Try
            ' TriState.UseDefault takes the leading zero, negative parentheses and digit grouping
            ' from the current regional settings. For example, 1234.5 with 2 places gives
            ' "1,234.50" under en-US but "1.234,50" under de-DE, so the same data can format
            ' differently on different machines.
            FctFormatDecimalPrecision = FormatNumber(doubleValue, AnzDecimalPlaces, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
        Catch ex As Exception
            ' Any exception from FormatNumber becomes an empty string instead of propagating, so
            ' "" means the formatting failed, not that the value is zero.
            FctFormatDecimalPrecision = ""
        End Try
    End Function

End Class

''' <summary>
''' Because this class derives from List(Of ClassDimension), XmlSerializer writes only the list
''' items and none of the class's own fields.
''' </summary>
<Serializable()> Public Class CollectionDimensions
    Inherits Generic.List(Of ClassDimension)

    ''' <summary>
    ''' This field is private, so XmlSerializer never writes it, and it is Nothing in a list
    ''' produced by XmlDeserializeMerkmale.
    ''' </summary>
    Private myActualMerkmal As ClassDimension

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor to create the list when reading XML.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Copies the references from collection into the new list, so both lists share the same
    ''' ClassDimension objects rather than clones.
    ''' </summary>
    Public Sub New(ByVal collection As Generic.ICollection(Of ClassDimension))
        MyBase.New(collection)
    End Sub

    ''' <summary>
    ''' Writes the list as XML to FullFileName, replacing any existing file. Returns True on success
    ''' and False on any error inside the Try; a False result can leave a partial or empty file
    ''' behind.
    ''' </summary>
    Public Function XMLSerializeMerkmale(ByVal FullFileName As String) As Boolean
        ' The serializer is built outside the Try, so an exception raised while creating it
        ' reaches the caller instead of producing False.
        Dim writer As New XmlSerializer(GetType(CollectionDimensions))
        Dim stream As StreamWriter
        Try
            stream = New StreamWriter(FullFileName)
            writer.Serialize(stream, Me)
            ' The explicit Flush pushes the buffered XML to disk while the Catch below can still
            ' turn a write error into False.
            stream.Flush()
            stream.Dispose()
            stream.Close()
        Catch ex As Exception
            ' Close the file on failure too; closing flushes and can throw again, e.g. on a full disk.
            Try
                ' stream is Nothing when the StreamWriter constructor itself threw, for example on
                ' a bad path or denied access, which is why it is checked first.
                If stream IsNot Nothing Then stream.Dispose()
            Catch
            End Try
            XMLSerializeMerkmale = False
            Exit Function
        End Try
        XMLSerializeMerkmale = True
    End Function

    ''' <summary>
    ''' Shared, so it can be called without an instance. Returns the loaded list, or the empty list
    ''' created up front when the file is missing, unreadable or not valid XML for this type. From
    ''' the result alone a caller cannot tell a file with no items apart from a failed load.
    ''' </summary>
    Public Shared Function XmlDeserializeMerkmale(ByVal FullFileName As String) As CollectionDimensions
        Dim obj As Object
        Dim Serializer As XmlSerializer
        Dim fs As StreamReader
        Dim RC As New CollectionDimensions
        Try
            Serializer = New XmlSerializer(GetType(CollectionDimensions))
            fs = New StreamReader(FullFileName)
            ' Deserialize returns Object. The late-bound assignment to RC below converts it, and
            ' if that conversion fails it throws into the same Catch.
            obj = Serializer.Deserialize(fs)
            Serializer = Nothing
            fs.Dispose()
            fs.Close()
            fs = Nothing
            ' RC is replaced only after the reader is closed, so any earlier exception leaves the
            ' empty default as the result.
            RC = obj
        Catch ex As Exception
            ' fs is Nothing when the StreamReader constructor threw, for example because the file
            ' does not exist.
            If fs IsNot Nothing Then fs.Dispose()
            'Ist gewollt !!!
        End Try
        Return RC
    End Function

End Class
