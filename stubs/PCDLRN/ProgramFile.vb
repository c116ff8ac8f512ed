' Stand-in for the measuring host's part program and probe files: the plain XML file the host
' stand-in reads with XmlSerializer (PartPrograms.Open, and PartPrograms.Add's probe file). Example:
'   <PartProgram MinusTolerancesShowNegative="true">
'     <Host VersionString="2019 R1" MajorVersion="14" MinorVersion="1" BuildNumber="356" DefaultProbeFile="probe.xml" />
'     <Command Type="DIMENSION_START_LOCATION" ID="LOC1" IsDimension="true">
'       <Field Type="UNIT_TYPE" Toggle="2" /> <Field Type="REF_ID" Index="1" Value="CIR1" /> </Command>
'     <Command Type="1002" ID="LOC1" IsDimension="true" IsLocationAxis="true">
'       <Field Type="AXIS" Value="X" /> <Field Type="NOMINAL" Value="10" /> ... </Command>
'     <Command Type="MOVE" ID="CIR1"> <Point Type="FPOINT_TARGETPLANE" DataSet="FDATA_DATASET_CALC" X="1" Y="2" Z="3" />
'       <Vector Type="FVECTOR_TARGETPLANE" DataSet="FDATA_DATASET_ACTUAL" X="0" Y="0" Z="1" /> </Command>
'     <Command Type="MOVE" ID="C1"><Comment Type="PCD_COMMENT_REPORT"><Line>text</Line></Comment></Command>
'     <Command Type="MOVE" ID="T1"><TraceField Name="Operator" Value="Smith" /></Command>
'     <Probe Name="PROBE1"><Tip ID="T1A0B0" Diam="2" MeasDiam="1.996" PrbRdv="0.002" X="0" Y="0" Z="-50" /></Probe>
'   </PartProgram>
' Enum values (Type, DataSet, comment type) are given by name or number; numbers use "." as the
' decimal separator, flags are "true"/"false". A Field is keyed by Type, Index (default 0) and Ex
' (the selector of the ...Ex reads, e.g. "SEG=1"); a Vector's X, Y, Z hold I, J, K. The data of a
' dimension command (DimensionCmd) are its fields at index 0 (NOMINAL, F_PLUS_TOL, F_MINUS_TOL,
' DIM_MEASURED, ..., AXIS, DIM_RPT_DATUM 1-3, UNIT_TYPE and OUTPUT_TYPE toggles, REF_ID n).
' A missing field reads as "" (a row past a table's end, index 1 and up, as "False"). A command
' with IsLoadProbe="true" loads the probes of the file its FILE_NAME field names (beside the program).
Imports System.Xml.Serialization

<XmlRoot("PartProgram")>
Public Class ProgramFile
    <XmlAttribute> Public MinusTolerancesShowNegative As Boolean = True
    <XmlElement("Host")> Public Host As HostData
    <XmlElement("Command")> Public Commands As New List(Of CommandData)
    <XmlElement("Probe")> Public Probes As New List(Of ProbeData)

    Public Shared Function Read(fileName As String) As ProgramFile
        Using stream As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
            Return CType(New XmlSerializer(GetType(ProgramFile)).Deserialize(stream), ProgramFile)
        End Using
    End Function

    Friend Shared Function ParseEnum(Of T)(text As String) As T
        Return CType([Enum].Parse(GetType(T), text.Trim, True), T)
    End Function

    Friend Shared Function ToDouble(text As String) As Double
        Return Double.Parse(text, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>What the file tells about the host that wrote it: its version and default probe file.</summary>
Public Class HostData
    <XmlAttribute> Public VersionString As String = ""
    <XmlAttribute> Public MajorVersion As Integer
    <XmlAttribute> Public MinorVersion As Integer
    <XmlAttribute> Public BuildNumber As Integer
    <XmlAttribute> Public DefaultProbeFile As String = ""
End Class

Public Class CommandData
    <XmlAttribute("Type")> Public TypeName As String = "0"
    <XmlAttribute> Public ID As String = ""
    <XmlAttribute> Public DisplayID As String
    <XmlAttribute> Public Marked As Boolean
    <XmlAttribute> Public Skipped As Boolean
    <XmlAttribute> Public IsDimension As Boolean
    <XmlAttribute> Public IsConstructedFeature As Boolean
    <XmlAttribute> Public IsLoadProbe As Boolean
    <XmlAttribute> Public IsFlowControl As Boolean
    <XmlAttribute> Public IsLocationAxis As Boolean
    <XmlAttribute> Public IsTruePosAxis As Boolean
    <XmlAttribute> Public UIDHigh As Integer
    <XmlAttribute> Public UIDLow As Integer
    <XmlElement("Field")> Public Fields As New List(Of FieldData)
    <XmlElement("Point")> Public Points As New List(Of PointValue)
    <XmlElement("Vector")> Public Vectors As New List(Of PointValue)
    <XmlElement("Comment")> Public Comment As CommentData
    <XmlElement("TraceField")> Public TraceField As TraceFieldData
End Class

''' <summary>One field of a command: its text, toggle value and toggle strings ("A|B|C").</summary>
Public Class FieldData
    <XmlAttribute("Type")> Public TypeName As String
    <XmlAttribute> Public Index As Integer
    ''' <summary>The extra selector of the ...Ex reads, e.g. "SIZE" or "SEG=1"; empty otherwise.</summary>
    <XmlAttribute> Public Ex As String = ""
    <XmlAttribute> Public Value As String = ""
    <XmlAttribute> Public Toggle As Integer
    <XmlAttribute> Public Toggles As String = ""
End Class

Public Class PointValue
    <XmlAttribute("Type")> Public TypeName As String
    <XmlAttribute> Public DataSet As String
    <XmlAttribute> Public X As Double
    <XmlAttribute> Public Y As Double
    <XmlAttribute> Public Z As Double
End Class

Public Class CommentData
    <XmlAttribute("Type")> Public TypeName As String = "PCD_COMMENT_REPORT"
    <XmlElement("Line")> Public Lines As New List(Of String)
End Class

Public Class TraceFieldData
    <XmlAttribute> Public Name As String = ""
    <XmlAttribute> Public Value As String = ""
End Class

Public Class ProbeData
    <XmlAttribute> Public Name As String = ""
    <XmlElement("Tip")> Public Tips As New List(Of TipData)
End Class

Public Class TipData
    <XmlAttribute> Public ID As String = ""
    <XmlAttribute> Public Nickname As String = ""
    <XmlAttribute> Public [Date] As String = ""
    <XmlAttribute> Public Time As String = ""
    <XmlAttribute> Public Diam As Double
    <XmlAttribute> Public MeasDiam As Double
    <XmlAttribute> Public PrbRdv As Double
    <XmlAttribute> Public X As Double
    <XmlAttribute> Public Y As Double
    <XmlAttribute> Public Z As Double
End Class
