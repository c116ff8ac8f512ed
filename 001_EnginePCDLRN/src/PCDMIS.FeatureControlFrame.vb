Imports System.Text.RegularExpressions
Imports PCDLRN
Imports System.Math
Imports PcdmisSettings

Partial Public Class PCDMIS

    ''' <summary>
    ''' Reads the reference feature ID for dimension commands, normalizing it for consistency.
    ''' Handles DODIMENSION_START_DECL commands (FEAT=REF) and TARGET dimensions (TARGET=REF).
    ''' </summary>
    ''' <param name="PcdCmd">The PCD dimension command</param>
    ''' <param name="RefIdIndex">Index of the reference ID to retrieve</param>
    ''' <returns>The normalized reference feature ID or empty string on error</returns>
    Private Function GetRefFeatID(ByRef PcdCmd As Command, RefIdIndex As Integer) As String
        Dim FunctionName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Try
            If PcdCmd Is Nothing Then Exit Try
            Select Case CInt(PcdCmd.Type)
                Case 2121   'DODIMENSION_START_DECL
                    Dim sReferenceD As String
                    sReferenceD = PcdCmd.GetText(ENUM_FIELD_TYPES.REF_ID, RefIdIndex)
                    If sReferenceD <> "" Then
                        ' Appends the first bracketed part of the display ID when it differs from
                        ' the ID. With no bracket the match is empty and nothing is added.
                        If PcdCmd.DisplayID <> PcdCmd.ID Then sReferenceD &= Regex.Match(PcdCmd.DisplayID, "\[.*?\]", RegexOptions.None).ToString
                    End If
                    Return sReferenceD
                ' Every other command type goes this way. A missing dimension command or
                ' referenced feature gives "".
                Case Else   'TARGET
                    If PcdCmd.DimensionCommand Is Nothing Then Exit Try
                    If PcdCmd.DimensionCommand.GetReferencedFeature(RefIdIndex) Is Nothing Then Exit Try
                    Return PcdCmd.DimensionCommand.GetReferencedFeature(RefIdIndex).DisplayID
            End Select
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error reading Feature ID", FunctionName))
            Return ""
        End Try
        ' Reached through Exit Try on a null command or a missing target reference.
        Return ""
    End Function

    ''' <summary>
    ''' Extracts the actual feature ID from multiline report label text by finding the first content line.
    ''' Skips lines that consist only of placeholder characters.
    ''' </summary>
    ''' <param name="PcdCmd">The PCD dimension command</param>
    ''' <param name="indFeat">Feature index in the command</param>
    ''' <param name="indSeg">Segment index in the MODE=DIM measurement sequence</param>
    ''' <returns>The extracted feature ID or empty string on error</returns>
    Private Function GetFeatID(ByRef PcdCmd As Command, ByVal indFeat As Integer, ByVal indSeg As Integer) As String
        Dim FunctionName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Try
            Dim sFeatIdComplete As String
            sFeatIdComplete = PcdCmd.GetTextEx(ENUM_FIELD_TYPES.REPORT_LABEL_ID, indFeat, "SEG=" & indSeg)
            Dim lines() As String = sFeatIdComplete.Split({vbLf}, StringSplitOptions.None)
            ' Takes the first line that is non-empty after trimming and is not made up only of
            ' placeholder characters. Trimming also drops a trailing CR left by splitting on LF
            ' alone.
            Dim ColumnText As String = lines.Select(Function(line) line.Trim()).FirstOrDefault(Function(line) line.Length > 0 AndAlso Not line.All(AddressOf IsPlaceholderChar))
            ' No such line makes FirstOrDefault return Nothing, which becomes "".
            Return If(ColumnText, "")
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error reading Feature ID", FunctionName))
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Checks if a character is a placeholder character
    ''' </summary>
    Private Function IsPlaceholderChar(c As Char) As Boolean
        ' Besides "?", one further code point counts as a placeholder.
        Return c = "?"c OrElse c = ChrW(12644)
    End Function

    ''' <summary>
    ''' Parses all FCF parameters from a DODIMENSION_START_DECL command (MODE=FCF).
    ''' Calculates the number of elements, axes, and datum references in the feature control frame.
    ''' Stores the parsed structure in the FCF member variable.
    ''' </summary>
    ''' <param name="PCD_Cmd">The PCD dimension command containing FCF data</param>
    ''' <returns>The parsed FCFStructur with all FCF values</returns>
    Private Function FCFParameterLesen(ByVal PCD_Cmd As Command) As FCFStructur
        Dim FunctionName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod.Name
        Try

            ' Writes into the FCF member and returns it, so results from a call stay in the
            ' member.
            With FCF
                Dim FT As String = ""
                Dim SumAxis As String
                Dim Para As String
                Dim i As Integer

                ' Number of features
                '-------------------
                ' Determine number of features to decide whether to use "Sum" or "Total" row
                .AnzahlDerAusgegebenenElemente = 1


                ' Check for orientation
                Dim Ausprägung As Integer
                Ausprägung = PCD_Cmd.GetToggleValue(ENUM_FIELD_TYPES.GDT_SYMBOL)

                Select Case Ausprägung ' Festgelegte Ausprägung
                    ' Symbol 18 skips the feature scan; the count becomes 2 here and 1 after the
                    ' decrement below.
                    Case 18 : .AnzahlDerAusgegebenenElemente = .AnzahlDerAusgegebenenElemente + 1 : GoTo weiter ' 2020-04-14 Winkligkeit
                End Select
                Do While FT <> "False"
                    FT = PCD_Cmd.GetText(ENUM_FIELD_TYPES.LINE2_FEATNAME, .AnzahlDerAusgegebenenElemente)

                    If Not IsNothing(PCD.Cmds.Item(FT)) Then
                        ' Prüfen ob Text auch wirklich eine Messgröße ist
                        If Split(FT, ":").Length <> 1 Then
                            .AnzahlDerAusgegebenenElemente = .AnzahlDerAusgegebenenElemente + 1
                        Else
                            FT = "False"
                        End If
                    Else
                        FT = "False"
                    End If

                Loop
weiter:
                ' The scan stops one index past the last valid feature name. Example: names at 1
                ' and 2, index 3 fails, 3 - 1 = 2. If index 1 already fails, the result is 0.
                .AnzahlDerAusgegebenenElemente = .AnzahlDerAusgegebenenElemente - 1

                ' Number of axes
                '---------------

                ' Set total number of axes to at least 1
                .AnzahlDerAusgegebenenAchsen.Zusammen = 1

                Do While Not IsBoolean(PCD_Cmd.GetText(ENUM_FIELD_TYPES.SUMMARY_AXIS, .AnzahlDerAusgegebenenAchsen.Zusammen))
                    .AnzahlDerAusgegebenenAchsen.Zusammen = .AnzahlDerAusgegebenenAchsen.Zusammen + 1
                Loop

                ' Same count-then-decrement pattern as the features. The loop ends at the first
                ' SUMMARY_AXIS text IsBoolean accepts.
                .AnzahlDerAusgegebenenAchsen.Zusammen = .AnzahlDerAusgegebenenAchsen.Zusammen - 1


                ' Number of datum references
                '---------------------------
                Para = ""
                .AnzahlDerGesetztenBezuege = 1
                Do
                    ' Lese Wert einer Messgröße ein

                    Para = PCD_Cmd.GetText(ENUM_FIELD_TYPES.DIM_RPT_DATUM, .AnzahlDerGesetztenBezuege)

                    ' Anzahl 1 höher setzen für nächste Zeile
                    .AnzahlDerGesetztenBezuege = .AnzahlDerGesetztenBezuege + 1
                Loop While Not (Para = "" Or IsBoolean(Para) = True)

                ' The loop advances the counter after each read, so it ends two past the last
                ' datum. Example: datums at 1 and 2, index 3 empty, counter 4, minus 2 gives 2.
                .AnzahlDerGesetztenBezuege = .AnzahlDerGesetztenBezuege - 2

                ' Number of axes and features
                '----------------------------

                ' Parse axes--------------
                .AnzahlDerAusgegebenenAchsen.Element.HauptAchsen = 1


                ' The last summary axis row is the reference label. With zero axes, index 0 is
                ' read.
                SumAxis = PCD_Cmd.GetText(ENUM_FIELD_TYPES.SUMMARY_AXIS, .AnzahlDerAusgegebenenAchsen.Zusammen)

                Select Case .AnzahlDerAusgegebenenElemente

                    Case 1 : .AnzahlDerAusgegebenenAchsen.Element.HauptAchsen = .AnzahlDerAusgegebenenAchsen.Zusammen

                    Case Else
                        ' Scans backwards for the previous row with the same axis label as the
                        ' last row; that distance is the axes per feature. Example: 7 rows, match
                        ' at row 4, 3 main axes. With no match the value stays 1.
                        For i = .AnzahlDerAusgegebenenAchsen.Zusammen - 1 To 1 Step -1
                            ' Get basic information of a single PCDMIS feature
                            Para = PCD_Cmd.GetText(ENUM_FIELD_TYPES.SUMMARY_AXIS, i)

                            If SumAxis = Para Then
                                .AnzahlDerAusgegebenenAchsen.Element.HauptAchsen = .AnzahlDerAusgegebenenAchsen.Zusammen - i
                                Exit For
                            End If
                        Next

                End Select

                ' Parse features and non-FCF features ---------------
                Select Case .AnzahlDerAusgegebenenAchsen.Zusammen 'Case "Sum" (Only Ausprägung <> 16 can have more than one axes) 

                    ' No summary axes means neither the characteristic nor the features report any
                    ' axes.
                    Case 0
                        .AnzahlDerAusgegebenenAchsen.Merkmal = 0 ' ONLY AUSPRÄGUNG 16 (A) Span and special and Symmetry
                        .AnzahlDerAusgegebenenAchsen.Element.HauptAchsen = 0
                    Case Else
                        ' No axes before numbers
                        Select Case .AnzahlDerAusgegebenenElemente
                            Case 1 : .AnzahlDerAusgegebenenAchsen.Merkmal = .AnzahlDerAusgegebenenAchsen.Zusammen
                            Case Else
                                ' Axes left after all per-feature blocks belong to the
                                ' characteristic itself. Example: 7 - 3 * 2 = 1.
                                .AnzahlDerAusgegebenenAchsen.Merkmal = .AnzahlDerAusgegebenenAchsen.Zusammen - (.AnzahlDerAusgegebenenAchsen.Element.HauptAchsen * (.AnzahlDerAusgegebenenElemente))
                        End Select
                End Select

                ' Parse extended axes
                '---------------------
                .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen = 1
                Do While Not IsBoolean(PCD_Cmd.GetText(ENUM_FIELD_TYPES.LINE1_NOMINAL, .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen))
                    .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen = .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen + 1
                Loop

                ' Counts LINE1_NOMINAL rows in the same way as the summary axes.
                .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen = .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen - 1
                Return FCF
            End With
        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error reading FCF Parameter", FunctionName))
            ' On any error the result is Nothing, and a log line is written only in debug mode.
            Return Nothing
        End Try
    End Function

End Class
