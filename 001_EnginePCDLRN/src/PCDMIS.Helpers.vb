Imports PCDLRN

''' <summary>
''' Helper members of the PCDMIS class: the true-position state of a feature control frame, axis
''' letters and dimension types of dimension records, the counts of a geometric tolerance command
''' and the string check for dimension errors.
''' </summary>
Partial Public Class PCDMIS

    ''' <summary>
    ''' Whether a feature control frame is a true position; SetTruePosition hands that to every
    ''' record of the frame (used with List.ForEach).
    ''' </summary>
    Public Class FcfState
        Public Property TruePosition As Boolean

        Public Sub SetTruePosition(ByVal cDim As ClassDimension)
            cDim.IsTruePosition = TruePosition
        End Sub
    End Class

    ''' <summary>
    ''' The axis letter extended by one more letter: the record's axis position within its
    ''' dimension (A for the first axis, B for the second ...).
    ''' </summary>
    Private Function AxisLetterEx(ByVal cDim As ClassDimension) As String
        If cDim.DimensionAxisCounter < 1 Then Return cDim.AxisLetter
        Return cDim.AxisLetter & ChrW(AscW("A"c) + cDim.DimensionAxisCounter - 1)
    End Function

    ''' <summary>
    ''' The true-position dimension type of a positional axis letter, e.g. "X" gives
    ''' "TRUE_X_LOCATION" and "TP" "TRUE_DIAM_LOCATION".
    ''' </summary>
    Private Function TypeGeoPos(ByVal AxisLetter As String) As String
        Select Case AxisLetter
            Case "TP" : Return "TRUE_DIAM_LOCATION"
            Case "X", "Y", "Z", "DD", "DF", "PR", "PA", "LD", "WD", "LF", "WF", "D1", "D2", "D3" : Return $"TRUE_{AxisLetter}_LOCATION"
            Case Else : Return "TRUE_LOCATION"
        End Select
    End Function

    ''' <summary>
    ''' The dimension type of a geometric tolerance command, from its GD&amp;T symbol.
    ''' </summary>
    Private Function GeoDimType(ByVal Cmmd As Command) As String
        Return FctSelectFCFType(Cmmd.GetToggleValue(ENUM_FIELD_TYPES.GDT_SYMBOL, 1), "")
    End Function

    ''' <summary>
    ''' The n-th entry of the size modifier list of a geometric tolerance ("" for none).
    ''' </summary>
    Private Function GetDFExten(ByVal Cmmd As Command, ByVal n As Integer) As String
        Dim Ext As String = Cmmd.GetTextEx(ENUM_FIELD_TYPES.MODIFIER_LIST, n, "SIZE")
        Return If(Ext = "__", "", Ext)
    End Function

    ''' <summary>
    ''' Counts the features, segments, datum references and report axes of a geometric tolerance
    ''' command (the twin of FCFParameterLesen). Stores the result in Geo and returns it.
    ''' </summary>
    Private Function GeoParamLesen(ByVal Cmmd As Command) As GeoStructur
        Dim FunctionName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Try
            With Geo
                .AnzahlAusgegebenenElemente = GeoCount(Function(n) Cmmd.GetTextEx(ENUM_FIELD_TYPES.REF_ID, n, "SEG=1"))
                .AnzahlSegmenteImKommando = GeoCount(Function(n) Cmmd.GetTextEx(ENUM_FIELD_TYPES.REF_ID, 1, $"SEG={n}"))
                .AnzahlGesetztenBezuege = GeoCount(Function(n) Cmmd.GetTextEx(ENUM_FIELD_TYPES.DATUM_ID, n, "SEG=1"))
                ' Highest line index of the report axes (one line per axis), -1 when there are none.
                Dim Achsen As String = Cmmd.GetTextEx(ENUM_FIELD_TYPES.REPORT_LABEL_AXIS, 1, "SEG=1")
                .AnzahlAchsen = If(String.IsNullOrEmpty(Achsen) OrElse IsBoolean(Achsen), -1, Achsen.Split(vbLf).Length - 1)
                Return Geo
            End With
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error reading GEO Parameter", FunctionName))
            Return Nothing
        End Try
    End Function

    ''' <summary>Number of indices from 1 on whose text is set (neither empty nor a boolean).</summary>
    Private Function GeoCount(ByVal TextAt As Func(Of Integer, String)) As Integer
        Dim n As Integer = 1
        Do
            Dim t As String = TextAt(n)
            If String.IsNullOrEmpty(t) OrElse IsBoolean(t) Then Return n - 1
            n += 1
        Loop
    End Function

    ''' <summary>
    ''' Returns a field text as it is. Nothing, which cannot be read, is recorded in dimensionError
    ''' (the string twin of CheckDouble) and gives Nothing.
    ''' </summary>
    Private Function CheckString(curDimId As String, curProp As String, sVal As String) As String
        Try
            Return sVal.ToString()
        Catch ex As System.Exception
            If dimensionError Is Nothing Then dimensionError = New DimError()
            If dimensionError.ID Is Nothing Then dimensionError.ID = curDimId
            If dimensionError.Strings.Ex Is Nothing Then dimensionError.Strings.Ex = ex.Message
            dimensionError.Strings.Items.Add($"{curProp}{vbTab}({sVal})")
            Return Nothing
        End Try
    End Function

End Class

''' <summary>
''' File access check used before a results file is read.
''' </summary>
Public Class TCPIPConnection

    ''' <summary>True when the file can be opened for exclusive reading (no one writes it).</summary>
    Public Function WaitUntilFileNotInUse(ByVal FileName As String) As Boolean
        Try
            Using fs As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            End Using
            Return True
        Catch ex As IO.IOException
            Return False
        End Try
    End Function

End Class
