' Describes one registered local automation server (registration name, class id and 32-bit and
' 64-bit executable paths) and turns its dotted registration name into version numbers and a
' display name. IRegisteredPcdlrnVersions exposes the current entry and a Refresh. RegInfo
' implements both IRegInfo and the same-named interface in LORROTIX.Automation, so one object can
' serve either caller. The version numbers are parsed lazily from Name the first time they are
' read and then cached, and the display name is built from them.
Namespace Hexagon.Automation

Public Interface IRegisteredPcdlrnVersions
    ReadOnly Property CurrentVersion As IRegInfo
    ReadOnly Property HasMoreThanOnePCDMIS As Boolean
    Sub Refresh()
End Interface

Public Interface IRegInfo
    Property Name As String
    Property ClassId As String
    Property LocalServerPath_x32 As String
    Property LocalServerPath_x64 As String
    Property IsCurrent As Boolean
    ReadOnly Property Has32BitServer As Boolean
    ReadOnly Property Has64BitServer As Boolean
    ReadOnly Property MajorVersionNumber As Integer
    ReadOnly Property MinorVersionNumber As Integer
    ReadOnly Property PCDMISVersionName As String
End Interface

Public Class RegInfo
    Implements IRegInfo, LORROTIX.Automation.IRegInfo


    ''' <summary>
    ''' -1 means not yet parsed or not parseable. A failed parse also leaves -1, so
    ''' ReadVersionNumbers runs again on every later read until Name yields a number.
    ''' </summary>
    Private _majorNumber As Integer = -1
    Private _minorNumber As Integer = -1
    Property Name As String Implements IRegInfo.Name, LORROTIX.Automation.IRegInfo.Name
    Property ClassId As String Implements IRegInfo.ClassId, LORROTIX.Automation.IRegInfo.ClassId
    Property LocalServerPath_x32 As String Implements IRegInfo.LocalServerPath_x32, LORROTIX.Automation.IRegInfo.LocalServerPath_x32
    Property LocalServerPath_x64 As String Implements IRegInfo.LocalServerPath_x64, LORROTIX.Automation.IRegInfo.LocalServerPath_x64
    Property IsCurrent As Boolean Implements IRegInfo.IsCurrent, LORROTIX.Automation.IRegInfo.IsCurrent
    ReadOnly Property Has32BitServer As Boolean Implements IRegInfo.Has32BitServer, LORROTIX.Automation.IRegInfo.Has32BitServer
        Get
            ' Any enumerates the string's characters, so this is True only when the path has at
            ' least one character.
            Return LocalServerPath_x32.Any
        End Get
    End Property
    ReadOnly Property Has64BitServer As Boolean Implements IRegInfo.Has64BitServer, LORROTIX.Automation.IRegInfo.Has64BitServer
        Get
            Return LocalServerPath_x64.Any
        End Get
    End Property
    ReadOnly Property MajorVersionNumber As Integer Implements IRegInfo.MajorVersionNumber, LORROTIX.Automation.IRegInfo.MajorVersionNumber
        Get
            ' Parsing fills both fields at once, so reading either property first also caches the
            ' other when Name has enough segments.
            If _majorNumber < 0 Then ReadVersionNumbers()
            Return _majorNumber
        End Get
    End Property
    ReadOnly Property MinorVersionNumber As Integer Implements IRegInfo.MinorVersionNumber, LORROTIX.Automation.IRegInfo.MinorVersionNumber
        Get
            If _minorNumber < 0 Then ReadVersionNumbers()
            Return _minorNumber
        End Get
    End Property
    ReadOnly Property PCDMISVersionName As String Implements IRegInfo.PCDMISVersionName, LORROTIX.Automation.IRegInfo.PCDMISVersionName
        Get
            ' Falls back to the raw Name when either number is missing. For example, a name with
            ' only three dot segments gives a minor of -1.
            If MajorVersionNumber = -1 OrElse MinorVersionNumber = -1 Then Return Name
            Dim rv As String, sep As String = ".", sp As String = ""
            ' Worked examples: major 4, minor 7 gives "4.7"; major 5, minor 3 gives "2010 MR1TP2";
            ' major 8, minor 1 gives "2013 MR1"; major 13, minor 0 gives "2018 R0"; major 17,
            ' minor 2 gives "2022.2".
            Select Case MajorVersionNumber
                Case 3, 4
                    rv = _majorNumber.ToString
                    sp = _minorNumber.ToString
                Case 5
                    rv = "2010"
                    ' A minor not listed here keeps sep "." and sp "", so major 5 with minor 4
                    ' yields "2010.".
                    Select Case _minorNumber
                        Case 1 : sep = " TP" : sp = "1"
                        Case 2 : sep = "" : sp = ""
                        Case 3 : sep = " MR1TP" : sp = "2"
                        Case 5 : sep = " MR" : sp = "1"
                        Case 6 : sep = " MR2TP" : sp = "1"
                        Case 7 : sep = " MR" : sp = "2"
                        Case 9 : sep = " MR" : sp = "3"
                    End Select
                Case 6 To 8
                    rv = (_majorNumber + 2005).ToString
                    Select Case _minorNumber
                        ' An empty separator and an empty suffix make the result just the year,
                        ' for example "2011" for major 6.
                        Case 0 : sep = "" : sp = ""
                        Case 1, 2 : sep = " MR" : sp = _minorNumber.ToString
                    End Select
                Case 9 To 11
                    rv = (_majorNumber + 2005).ToString
                    Select Case _minorNumber
                        Case 0 : sep = "" : sp = ""
                        Case 1, 2 : sep = "." : sp = _minorNumber.ToString
                    End Select
                Case 12 To 15
                    rv = (_majorNumber + 2005).ToString
                    sep = " R" : sp = _minorNumber.ToString
                Case Else
                    rv = (_majorNumber + 2005).ToString
                    sep = "." : sp = _minorNumber.ToString
            End Select
            ' Joining two values is rv & sep & sp, so sep is placed only between them.
            Return String.Join(sep, rv, sp)
        End Get
    End Property

    Private Sub ReadVersionNumbers()
        ' Frame 0 is ReadVersionNumbers itself, so this is its own name, used as the error dialog
        ' caption.
        Dim CurrentMethod = (New System.Diagnostics.StackTrace()).GetFrame(0).GetMethod().Name

        Try
            If Name.Any Then
                ' The third segment is the major number and the fourth is the minor; for example,
                ' "A.B.12.3" gives 12 and 3. TryParse writes 0 on failure, which is why each miss
                ' is reset to -1.
                Dim names = Name.Split("."c)
                If (names.Length > 3) Then
                    If Not Integer.TryParse(names(2), _majorNumber) Then _majorNumber = -1
                    If Not Integer.TryParse(names(3), _minorNumber) Then _minorNumber = -1
                Else
                    ' With exactly three segments only the major number is read, and the minor
                    ' stays -1.
                    If (names.Length > 2) Then
                        If Not Integer.TryParse(names(2), _majorNumber) Then _majorNumber = -1
                    End If
                End If
            End If
        Catch ex As Exception
            ' The error is shown rather than rethrown, so the calling getter still returns
            ' whatever value the field holds.
            System.Windows.Forms.MessageBox.Show(ex.Message, $"<{CurrentMethod}>", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

End Class

End Namespace
