' Reads feature control frame data out of PC-DMIS commands through the PCDLRN automation
' interface. Two helpers return display identifiers: one for a feature referenced by a command,
' one for the report label of a feature and segment. FCFParameterLesen counts the rows a frame
' reports: features, summary axes, datums, axes per feature and extended axes. It fills the shared
' FCF field and returns it, so values written by one call stay there until the next call
' overwrites them. Every failure is caught and turned into a neutral value, and is logged only
' when DebugMode is on.
Imports System.Math
Imports System.Text.RegularExpressions

Partial Public Class PCDMIS

    ''' <summary>
    ''' Returns the display ID of the feature at position RefIdIndex that PcdCmd references, or ""
    ''' when the command is Nothing, has no such reference or throws.
    ''' </summary>
    Private Function GetRefFeatID(ByRef PcdCmd As PCDLRN.Command, ByVal RefIdIndex As Integer) As String

        Dim sMethod As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try
            If PcdCmd Is Nothing Then Return ""

            ' Commands of type 2121 read the name from their REF_ID field. All other types ask
            ' their DimensionCommand for the referenced feature.
            Select Case PcdCmd.Type
                Case 2121
                    Dim sRefFeatName As String = PcdCmd.GetText(PCDLRN.ENUM_FIELD_TYPES.REF_ID, RefIdIndex)
                    If (sRefFeatName <> "") Then
                        ' When the command's DisplayID differs from its ID, the first bracketed
                        ' part of DisplayID is appended, so "CIR1" with DisplayID "DIM1[2]" gives
                        ' "CIR1[2]". With no bracket in DisplayID the match is empty and the name
                        ' stays as it is.
                        If (PcdCmd.DisplayID <> PcdCmd.ID) Then
                            sRefFeatName = sRefFeatName + System.Text.RegularExpressions.Regex.Match(PcdCmd.DisplayID, "\[.*?\]").ToString()
                        End If
                    End If

                    GetRefFeatID = sRefFeatName

                    Return GetRefFeatID

                Case Else

                    If Not PcdCmd.DimensionCommand Is Nothing Then
                        If Not PcdCmd.DimensionCommand.GetReferencedFeature(RefIdIndex) Is Nothing Then
                            GetRefFeatID = PcdCmd.DimensionCommand.GetReferencedFeature(RefIdIndex).DisplayID
                            Return GetRefFeatID
                        End If
                    End If
            End Select

        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error reading Feature ID", sMethod))
            GetRefFeatID = ""
        End Try

        ' Reached only when no Return ran: the non-2121 branch found nothing, or the catch ran.
        GetRefFeatID = ""

    End Function

    ''' <summary>
    ''' Returns the first usable line of the report label for feature indFeat and segment indSeg, or
    ''' "".
    ''' </summary>
    Private Function GetFeatID(ByRef PcdCmd As PCDLRN.Command, ByVal indFeat As Integer, ByVal indSeg As Integer) As String

        Dim sMethod As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try

            Dim i As Integer

            Dim sLines As String

            Dim linesList As New List(Of String)

            ' A Nothing command throws here, so the catch returns "".
            sLines = PcdCmd.GetTextEx(PCDLRN.ENUM_FIELD_TYPES.REPORT_LABEL_ID, indFeat, "SEG=" & indSeg)

            ' The text may hold several lines separated by LF; each line is checked in order.
            linesList = sLines.Split(New Char() {vbLf}).ToList

            For i = 0 To linesList.Count - 1

                ' Empty lines and lines whose first character is "?" are skipped. The first
                ' other line is returned.
                If linesList(i) <> "" AndAlso Not Asc(linesList(i)) = 63 Then Return linesList(i)

            Next

        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error reading Feature ID", sMethod))
        End Try

        GetFeatID = ""

    End Function

    ''' <summary>
    ''' Counting loops below read indexed fields until the value ends the list, then step back to
    ''' the last valid index. FCF may keep partly updated values if an exception interrupts.
    ''' </summary>
    Private Function FCFParameterLesen(PCD_Cmd As PCDLRN.Command) As FCFStructur

        Dim sMethod As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try

            With FCF
                '-------------------------------------------------------
                ' Anzahl der Feature, die als Summary dargestellt werden
                '-------------------------------------------------------
                Dim strTemp As String = ""

                .AnzahlDerAusgegebenenElemente = 1
                ' Symbol value 18 skips the name scan and always yields one feature after the
                ' later decrement.
                Select Case PCD_Cmd.GetToggleValue(PCDLRN.ENUM_FIELD_TYPES.GDT_SYMBOL, 1)
                    Case 18

                        .AnzahlDerAusgegebenenElemente += 1

                    Case Else

                        Do

                            strTemp = PCD_Cmd(PCDLRN.ENUM_FIELD_TYPES.LINE2_FEATNAME, .AnzahlDerAusgegebenenElemente)

                            ' A name counts only if it resolves to a command and contains no ":".
                            ' Names found at 1 and 2 but not at 3 leave the counter at 3, which
                            ' becomes 2.
                            If Not IsNothing(PCD.Cmds.Item(strTemp)) Then

                                If Split(strTemp, ":").Length = 1 Then

                                    .AnzahlDerAusgegebenenElemente += 1

                                Else

                                    strTemp = "False"

                                End If

                            Else

                                strTemp = "False"

                            End If

                        Loop While strTemp <> "False"

                End Select

                .AnzahlDerAusgegebenenElemente -= 1

                '--------------------------
                ' Anzahl der Achsen
                '--------------------------
                .AnzahlDerAusgegebenenAchsen.Zusammen = 1

                ' Axes at 1 to 3 with index 4 returning a boolean give 4, then 3.
                Do While Not IsBoolean(PCD_Cmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_AXIS, .AnzahlDerAusgegebenenAchsen.Zusammen))

                    .AnzahlDerAusgegebenenAchsen.Zusammen += 1

                Loop

                .AnzahlDerAusgegebenenAchsen.Zusammen -= 1

                '-------------------------------------------------------
                ' Anzahl der gegebenen Bezüge
                '-------------------------------------------------------
                strTemp = ""

                .AnzahlDerGesetztenBezuege = 1

                Do

                    ' The counter also moves past the read that ends the loop, hence the later -2.
                    ' Datums at 1 and 2 with index 3 empty leave 4, then 2.
                    strTemp = PCD_Cmd(PCDLRN.ENUM_FIELD_TYPES.DIM_RPT_DATUM, .AnzahlDerGesetztenBezuege)
                    .AnzahlDerGesetztenBezuege += 1

                Loop Until strTemp = "" Or IsBoolean(strTemp)

                .AnzahlDerGesetztenBezuege -= 2

                '--------------------------
                ' Anzahl der Hauptachsen
                '--------------------------

                .AnzahlDerAusgegebenenAchsen.Element.HauptAchsen = 1

                ' The last summary axis marks where each feature's axis block repeats.
                Dim MerkmalAchse As String = PCD_Cmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_AXIS, .AnzahlDerAusgegebenenAchsen.Zusammen)

                Dim i As Integer
                Dim Temp As String

                Select Case .AnzahlDerAusgegebenenElemente

                    Case 1

                        .AnzahlDerAusgegebenenAchsen.Element.HauptAchsen = .AnzahlDerAusgegebenenAchsen.Zusammen

                    Case Else

                        ' Scans backwards for the previous match of the last axis; the gap is the
                        ' per-feature block size. With 7 axes where index 4 matches, HauptAchsen
                        ' is 3. With no match it stays 1.
                        For i = .AnzahlDerAusgegebenenAchsen.Zusammen - 1 To 1 Step -1

                            Temp = PCD_Cmd(PCDLRN.ENUM_FIELD_TYPES.SUMMARY_AXIS, i)

                            If MerkmalAchse = Temp Then

                                .AnzahlDerAusgegebenenAchsen.Element.HauptAchsen = .AnzahlDerAusgegebenenAchsen.Zusammen - i
                                Exit For

                            End If

                        Next

                End Select

                Select Case .AnzahlDerAusgegebenenAchsen.Zusammen

                    Case 0

                        .AnzahlDerAusgegebenenAchsen.Merkmal = 0
                        .AnzahlDerAusgegebenenAchsen.Element.HauptAchsen = 0

                    Case Else

                        Select Case .AnzahlDerAusgegebenenElemente

                            Case 1

                                .AnzahlDerAusgegebenenAchsen.Merkmal = .AnzahlDerAusgegebenenAchsen.Zusammen

                            Case Else

                                ' The feature-level axes are the rest after the per-feature
                                ' blocks: 7 - 3 * 2 = 1 for two features.
                                .AnzahlDerAusgegebenenAchsen.Merkmal = .AnzahlDerAusgegebenenAchsen.Zusammen - (.AnzahlDerAusgegebenenAchsen.Element.HauptAchsen * .AnzahlDerAusgegebenenElemente)

                        End Select

                End Select

                '--------------------------
                ' Anzahl der erweiterten Achsen
                '--------------------------

                .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen = 1
                ' Same count-then-decrement pattern, applied to the LINE1_NOMINAL field.
                Do While Not IsBoolean(PCD_Cmd(PCDLRN.ENUM_FIELD_TYPES.LINE1_NOMINAL, .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen))
                    .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen += 1
                Loop
                .AnzahlDerAusgegebenenAchsen.Element.ErweiterteAchsen -= 1

                FCFParameterLesen = FCF

            End With

        Catch ex As Exception
            If MSGBoxComments_ApplicationInformations_LanguageStrings.DebugMode Then WriteLogFile(String.Format("{0}: Error reading FCF Parameter", sMethod))
            ' On error a fresh, empty structure is returned instead of FCF.
            FCFParameterLesen = New FCFStructur
        End Try

    End Function

End Class
