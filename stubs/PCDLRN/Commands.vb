' Stand-in for the measuring host's Commands, Command, DimensionCmd, FeatCmd, PointData, Comment,
' TraceField and flow-control command (PCDLRN automation library). Everything reads and writes the
' commands of the program in memory, as read from its file (ProgramFile.vb).
Imports System.Runtime.InteropServices

''' <summary>
''' Wraps the program's command records, as read from its file, in objects for lookup, field reading
''' and writing, and insertion. Commands keeps the very list it is given, so PutText, SetExpression
''' and Add change the program in memory that every Command over that list sees. Command,
''' DimensionCmd and FlowControlCmd read through a Command's current record, which Next replaces in
''' place, while FeatCmd, Comment and TraceField hold their record directly. Fields are matched by
''' type, index and extension, with type names parsed through ProgramFile.ParseEnum; Add places its
''' command after the point InsertionPointAfter set and then moves that point on.
''' </summary>
Public Class Commands
    Friend ReadOnly List As List(Of CommandData)
    Private _insertAfter As CommandData

    Friend Sub New(list As List(Of CommandData))
        Me.List = list
        ' A unique ID the file does not give is the command's place at reading.
        For i As Integer = 0 To list.Count - 1
            If list(i).UIDHigh = 0 AndAlso list(i).UIDLow = 0 Then list(i).UIDLow = i + 1
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    ''' <summary>By number (1-based) or by ID / display ID; Nothing when there is no such command.</summary>
    Public Function Item(index As Object) As Command
        Dim found As CommandData
        If TypeOf index Is String Then
            ' "FEATURE:quantity" (a measured quantity of a feature) names the feature.
            Dim name As String = Split(index, ":")(0)
            found = If(name = "", Nothing, List.FirstOrDefault(Function(c) c.ID = name OrElse If(c.DisplayID, c.ID) = name))
        Else
            Dim i As Integer = CInt(index)
            found = If(i >= 1 AndAlso i <= List.Count, List(i - 1), Nothing)
        End If
        Return If(found Is Nothing, Nothing, New Command(Me, found))
    End Function

    Public Function InsertionPointAfter(cmd As Command) As Boolean
        _insertAfter = cmd.Data
        Return True
    End Function

    ''' <summary>Inserts a new command after the insertion point (or at the end) and moves the point to it.</summary>
    Public Function Add(type As OBTYPE, autoTrigger As Boolean) As Command
        Dim data As New CommandData With {.TypeName = CInt(type).ToString, .IsFlowControl = (type = OBTYPE.ASSIGNMENT),
                                          .UIDLow = List.Select(Function(c) c.UIDLow).DefaultIfEmpty(0).Max + 1}
        Dim at As Integer = If(_insertAfter Is Nothing, List.Count, List.IndexOf(_insertAfter) + 1)
        If at <= 0 Then at = List.Count
        List.Insert(at, data)
        _insertAfter = data
        Return New Command(Me, data)
    End Function
End Class

Public Class Command
    Private ReadOnly _owner As Commands
    Friend Data As CommandData

    Friend Sub New(owner As Commands, data As CommandData)
        _owner = owner
        Me.Data = data
    End Sub

    Public ReadOnly Property Type As OBTYPE
        Get
            Return ProgramFile.ParseEnum(Of OBTYPE)(Data.TypeName)
        End Get
    End Property

    Public ReadOnly Property ID As String
        Get
            Return Data.ID
        End Get
    End Property

    ''' <summary>The ID as shown; the ID itself when the file gives none.</summary>
    Public ReadOnly Property DisplayID As String
        Get
            Return If(Data.DisplayID, Data.ID)
        End Get
    End Property

    Public Property Marked As Boolean
        Get
            Return Data.Marked
        End Get
        Set(value As Boolean)
            Data.Marked = value
        End Set
    End Property

    Public ReadOnly Property Skipped As Boolean
        Get
            Return Data.Skipped
        End Get
    End Property

    Public ReadOnly Property IsDimension As Boolean
        Get
            Return Data.IsDimension
        End Get
    End Property

    Public ReadOnly Property IsConstructedFeature As Boolean
        Get
            Return Data.IsConstructedFeature
        End Get
    End Property

    Public ReadOnly Property IsLoadProbe As Boolean
        Get
            Return Data.IsLoadProbe
        End Get
    End Property

    Public ReadOnly Property IsFlowControl As Boolean
        Get
            Return Data.IsFlowControl
        End Get
    End Property

    Public ReadOnly Property IsComment As Boolean
        Get
            Return Data.Comment IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsTraceField As Boolean
        Get
            Return Data.TraceField IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property DimensionCommand As DimensionCmd
        Get
            Return If(Data.IsDimension, New DimensionCmd(Me), Nothing)
        End Get
    End Property

    Public ReadOnly Property FeatureCommand As FeatCmd
        Get
            Return If(Data.Points.Count + Data.Vectors.Count > 0, New FeatCmd(Data), Nothing)
        End Get
    End Property

    Public ReadOnly Property CommentCommand As Comment
        Get
            Return If(Data.Comment Is Nothing, Nothing, New Comment(Data.Comment))
        End Get
    End Property

    Public ReadOnly Property TraceFieldCommand As TraceField
        Get
            Return If(Data.TraceField Is Nothing, Nothing, New TraceField(Data.TraceField))
        End Get
    End Property

    Public ReadOnly Property FlowControlCommand As FlowControlCmd
        Get
            Return If(Data.IsFlowControl, New FlowControlCmd(Me), Nothing)
        End Get
    End Property

    Private Function Field(type As ENUM_FIELD_TYPES, index As Integer, ex As String) As FieldData
        Return Data.Fields.FirstOrDefault(Function(f) f.Index = index AndAlso If(f.Ex, "") = If(ex, "") AndAlso ProgramFile.ParseEnum(Of ENUM_FIELD_TYPES)(f.TypeName) = type)
    End Function

    ''' <summary>A field's value: a number when its text is one, else the text; Nothing when missing.</summary>
    Default Public ReadOnly Property Item(type As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Object
        Get
            Return GetFieldValueEx(type, index, "")
        End Get
    End Property

    Public Function GetFieldValueEx(type As ENUM_FIELD_TYPES, index As Integer, ex As String) As Object
        Dim f As FieldData = Field(type, index, ex)
        If f Is Nothing Then Return Nothing
        Dim number As Double
        If Double.TryParse(f.Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then Return number
        Return f.Value
    End Function

    Public Function DoubleValue(type As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Double
        Dim text As String = GetText(type, index)
        Return If(text = "", 0.0, ProgramFile.ToDouble(text))
    End Function

    Public Function GetText(type As ENUM_FIELD_TYPES, Optional index As Integer = 0) As String
        Return GetTextEx(type, index, "")
    End Function

    ''' <summary>A field's text. A missing field reads as "", a row past a table's end (index 1 and up) as "False".</summary>
    Public Function GetTextEx(type As ENUM_FIELD_TYPES, index As Integer, ex As String) As String
        Dim f As FieldData = Field(type, index, ex)
        Return If(f IsNot Nothing, f.Value, If(index >= 1, "False", ""))
    End Function

    Public Function GetToggleValue(type As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Integer
        Return GetToggleValueEx(type, index, "")
    End Function

    Public Function GetToggleValueEx(type As ENUM_FIELD_TYPES, index As Integer, ex As String) As Integer
        Dim f As FieldData = Field(type, index, ex)
        Return If(f Is Nothing, 0, f.Toggle)
    End Function

    Public Function GetToggleString(type As ENUM_FIELD_TYPES, Optional index As Integer = 0) As String
        Dim f As FieldData = Field(type, index, "")
        Return If(f Is Nothing, "", f.Toggles)
    End Function

    Public Function HasField(type As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Boolean
        Return Field(type, index, "") IsNot Nothing
    End Function

    ''' <summary>How many entries (index 1 and up) the command holds of a field type.</summary>
    Public Function GetDataTypeCount(type As ENUM_FIELD_TYPES) As Integer
        Return Data.Fields.Where(Function(f) f.Index >= 1 AndAlso If(f.Ex, "") = "" AndAlso ProgramFile.ParseEnum(Of ENUM_FIELD_TYPES)(f.TypeName) = type).Count
    End Function

    ''' <summary>Writes a field's text into the program in memory, adding the field when it is missing.</summary>
    Public Function PutText(text As String, type As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Boolean
        Dim f As FieldData = Field(type, index, "")
        If f Is Nothing Then
            f = New FieldData With {.TypeName = CInt(type).ToString, .Index = index}
            Data.Fields.Add(f)
        End If
        f.Value = text
        Return True
    End Function

    Public Function SetExpression(expression As String, type As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Boolean
        Return PutText(expression, type, index)
    End Function

    ''' <summary>Redraws the command in the host's edit window; the stand-in has no window to redraw.</summary>
    Public Sub ReDraw()
    End Sub

    Public Sub GetUniqueID(ByRef high As Integer, ByRef low As Integer)
        high = Data.UIDHigh
        low = Data.UIDLow
    End Sub

    ''' <summary>Moves this same object on to the next command; False at the program's end.</summary>
    Public Function [Next]() As Boolean
        Dim i As Integer = _owner.List.IndexOf(Data)
        If i < 0 OrElse i + 1 >= _owner.List.Count Then Return False
        Data = _owner.List(i + 1)
        Return True
    End Function

    Friend Function FindCommand(id As String) As Command
        Return _owner.Item(id)
    End Function
End Class

''' <summary>A dimension command: a view of its command's fields at index 0.</summary>
Public Class DimensionCmd
    Private ReadOnly _cmd As Command

    Friend Sub New(cmd As Command)
        _cmd = cmd
    End Sub

    Private Function Number(type As ENUM_FIELD_TYPES) As Double
        Return _cmd.DoubleValue(type, 0)
    End Function

    Public ReadOnly Property IsLocationAxis As Boolean
        Get
            Return _cmd.Data.IsLocationAxis
        End Get
    End Property

    Public ReadOnly Property IsTruePosAxis As Boolean
        Get
            Return _cmd.Data.IsTruePosAxis
        End Get
    End Property

    Public ReadOnly Property AxisLetter As String
        Get
            Return _cmd.GetText(ENUM_FIELD_TYPES.AXIS, 0)
        End Get
    End Property

    Public ReadOnly Property NOMINAL As Double
        Get
            Return Number(ENUM_FIELD_TYPES.NOMINAL)
        End Get
    End Property

    Public ReadOnly Property Measured As Double
        Get
            Return Number(ENUM_FIELD_TYPES.DIM_MEASURED)
        End Get
    End Property

    Public ReadOnly Property Plus As Double
        Get
            Return Number(ENUM_FIELD_TYPES.F_PLUS_TOL)
        End Get
    End Property

    Public ReadOnly Property Minus As Double
        Get
            Return Number(ENUM_FIELD_TYPES.F_MINUS_TOL)
        End Get
    End Property

    Public ReadOnly Property Deviation As Double
        Get
            Return Number(ENUM_FIELD_TYPES.DIM_DEVIATION)
        End Get
    End Property

    Public ReadOnly Property OutTol As Double
        Get
            Return Number(ENUM_FIELD_TYPES.DIM_OUTTOL)
        End Get
    End Property

    Public ReadOnly Property Min As Double
        Get
            Return Number(ENUM_FIELD_TYPES.DIM_MIN)
        End Get
    End Property

    Public ReadOnly Property Max As Double
        Get
            Return Number(ENUM_FIELD_TYPES.DIM_MAX)
        End Get
    End Property

    Public ReadOnly Property Bonus As Double
        Get
            Return Number(ENUM_FIELD_TYPES.DIM_BONUS)
        End Get
    End Property

    Public ReadOnly Property Datum1 As String
        Get
            Return If(_cmd.HasField(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 1), _cmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 1), "")
        End Get
    End Property

    Public ReadOnly Property DATUM2 As String
        Get
            Return If(_cmd.HasField(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 2), _cmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 2), "")
        End Get
    End Property

    Public ReadOnly Property Datum3 As String
        Get
            Return If(_cmd.HasField(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 3), _cmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, 3), "")
        End Get
    End Property

    ''' <summary>The UNIT_TYPE toggle (1 inch, 2 mm).</summary>
    Public ReadOnly Property Units As UNITTYPE
        Get
            Return CType(_cmd.GetToggleValue(ENUM_FIELD_TYPES.UNIT_TYPE, 0), UNITTYPE)
        End Get
    End Property

    ''' <summary>The OUTPUT_TYPE toggle (1 stats, 2 report, 3 both, 4 none).</summary>
    Public ReadOnly Property OutputMode As ENUM_DIM_OUTPUTTYPE
        Get
            Return CType(_cmd.GetToggleValue(ENUM_FIELD_TYPES.OUTPUT_TYPE, 0), ENUM_DIM_OUTPUTTYPE)
        End Get
    End Property

    ''' <summary>The command whose ID the REF_ID field at this index names; Nothing when none.</summary>
    Public Function GetReferencedFeature(index As Integer) As Command
        Return If(_cmd.HasField(ENUM_FIELD_TYPES.REF_ID, index), _cmd.FindCommand(_cmd.GetText(ENUM_FIELD_TYPES.REF_ID, index)), Nothing)
    End Function
End Class

''' <summary>A feature command's points and vectors by type and data set.</summary>
Public Class FeatCmd
    Private ReadOnly _data As CommandData

    Friend Sub New(data As CommandData)
        _data = data
    End Sub

    Private Shared Function Find(list As List(Of PointValue), enumType As Type, type As Integer, dataSet As FDATA_DATASET) As PointValue
        Return list.FirstOrDefault(Function(p) CInt([Enum].Parse(enumType, p.TypeName, True)) = type AndAlso
                                               ProgramFile.ParseEnum(Of FDATA_DATASET)(p.DataSet) = dataSet)
    End Function

    ''' <summary>False, with the values left as they are, when the feature has no such point.</summary>
    Public Function GetPoint(type As FPOINT_TYPES, dataSet As FDATA_DATASET, ByRef x As Double, ByRef y As Double, ByRef z As Double) As Boolean
        Dim p As PointValue = Find(_data.Points, GetType(FPOINT_TYPES), type, dataSet)
        If p Is Nothing Then Return False
        x = p.X : y = p.Y : z = p.Z
        Return True
    End Function

    ''' <summary>Vectors are written like points, with X, Y, Z holding I, J, K.</summary>
    Public Function GetVector(type As FVECTOR_TYPES, dataSet As FDATA_DATASET, ByRef i As Double, ByRef j As Double, ByRef k As Double) As Boolean
        Dim v As PointValue = Find(_data.Vectors, GetType(FVECTOR_TYPES), type, dataSet)
        If v Is Nothing Then Return False
        i = v.X : j = v.Y : k = v.Z
        Return True
    End Function
End Class

<ProgId("PCDLRN.PointData"), ComVisible(True)>
Public Class PointData
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
    Public Property I As Double
    Public Property J As Double
    Public Property K As Double
End Class

Public Class Comment
    Private ReadOnly _data As CommentData

    Friend Sub New(data As CommentData)
        _data = data
    End Sub

    Public ReadOnly Property CommentType As ENUM_PCD_COMMENT_TYPES
        Get
            Return ProgramFile.ParseEnum(Of ENUM_PCD_COMMENT_TYPES)(_data.TypeName)
        End Get
    End Property

    ''' <summary>Line number (1-based); "" past the last line.</summary>
    Public Function GetLine(number As Integer) As String
        Return If(number >= 1 AndAlso number <= _data.Lines.Count, _data.Lines(number - 1), "")
    End Function
End Class

Public Class TraceField
    Private ReadOnly _data As TraceFieldData

    Friend Sub New(data As TraceFieldData)
        _data = data
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _data.Name
        End Get
    End Property

    Public ReadOnly Property Value As String
        Get
            Return _data.Value
        End Get
    End Property
End Class

''' <summary>A flow-control command (an assignment): its left side is the DEST_EXPR field.</summary>
Public Class FlowControlCmd
    Private ReadOnly _cmd As Command

    Friend Sub New(cmd As Command)
        _cmd = cmd
    End Sub

    Public Function GetLeftSideOfExpression() As String
        Return _cmd.GetText(ENUM_FIELD_TYPES.DEST_EXPR, 0)
    End Function
End Class
