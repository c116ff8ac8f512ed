' Rewrites Q-DAS files so that each measured value becomes its deviation from the nominal given in
' the K2101 lines, and saves the result in a VALVIVIA_PBMS subfolder. ConvertFile picks the route
' by FileExtension. ReadQdasFile transforms the lines into the shared sLines array, and
' WriteNewQdasFile saves that array. The nominals collected in sK2101 persist between calls, which
' lets a .dfd description be read before its .dfx value file. Callers must clear the list before
' starting a different file.
Imports System.IO
Imports System.Windows

Module MdlFunctions

#Region "Properties"

    ''' <summary>
    ''' Set by the window before ConvertFile. It is switched to ".DFX" during a .dfd conversion.
    ''' </summary>
    Public FileExtension As String = String.Empty
    ''' <summary>
    ''' Lines of the last file read. WriteNewQdasFile writes exactly these lines.
    ''' </summary>
    Private sLines() As String
    Private sOriginal() As String
    ''' <summary>
    ''' Nominal values in the order their K2101 lines appear: position n-1 belongs to characteristic
    ''' n.
    ''' </summary>
    Public ReadOnly sK2101 As New List(Of String)
    Public sFilter As String
    Public MsgConvert As String

#End Region

#Region "Functions & Subs"

    ''' <summary>
    ''' For .dfd, the description file is read first so its K2101 nominals fill sK2101. The .dfx
    ''' with the same name is then read against them. Only the .dfx stage decides the result. Any
    ''' exception ends the application.
    ''' </summary>
    Public Function ConvertFile(FileToConvert As String) As Boolean
        Try
            Select Case FileExtension.ToUpper
                Case ".DFQ"
                    If ReadQdasFile(FileToConvert) Then
                        If WriteNewQdasFile(FileToConvert) Then
                            Return True
                        End If
                    End If
                Case ".DFD"
                    If ReadQdasFile(FileToConvert) Then
                        WriteNewQdasFile(FileToConvert)
                    End If
                    If ReadQdasFile(System.IO.Path.ChangeExtension(FileToConvert, "dfx")) Then
                        ' Switching to ".DFX" makes WriteNewQdasFile skip its unchanged-output
                        ' check.
                        FileExtension = ".DFX"
                        If WriteNewQdasFile(System.IO.Path.ChangeExtension(FileToConvert, "dfx")) Then
                            Return True
                        End If
                    End If
                Case Else
                    MessageBox.Show(MsgConvert, "PBMS", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Select
            Return False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PBMS: Error ConvertFile", MessageBoxButton.OK, MessageBoxImage.Error)
            End
        End Try
        Return False
    End Function

    Public Function ReadQdasFile(QdasFile As String) As Boolean
        Dim iDim As Integer
        Dim sXdim As String

        Try
            If Not String.IsNullOrEmpty(QdasFile) Then
                ' Uses the system default code page, the same one used when writing.
                sLines = File.ReadAllLines(QdasFile, System.Text.Encoding.Default)

                For i As Integer = 0 To sLines.Count - 1
                    If Not String.IsNullOrEmpty(sLines(i)) Then
                        Dim bKeyField As Boolean = sLines(i).StartsWith("K")

                        Select Case bKeyField
                            Case True
                                Select Case True
                                    Case sLines(i).StartsWith("K0001")
                                        ' The number after the slash selects the nominal. Example:
                                        ' "K0001/2 10.05" with sK2101 = {"5.0","10.0"} gives 10.05
                                        ' - 10.0 = "0.05000".
                                        iDim = CInt(sLines(i).Split(" "c)(0).Split("/"c)(1))
                                        sOriginal = sLines(i).Split(" "c)
                                        sXdim = (CDbl(sOriginal(1)) - CDbl(sK2101.Item(iDim - 1))).ToString("0.00000")
                                        ' Only the key and the first value are kept; any further
                                        ' space-separated tokens are dropped.
                                        sLines(i) = sLines(i).Split(" "c)(0) & " " & sLines(i).Split(" "c)(1).Replace(sOriginal(1), sXdim)

                                    Case sLines(i).StartsWith("K2101")
                                        ' The nominal is stored first, then the line's own nominal
                                        ' is set to zero, since the values become deviations.
                                        sK2101.Add(sLines(i).Split(" "c)(1))
                                        sOriginal = sLines(i).Split(" "c)
                                        sLines(i) = sLines(i).Split(" "c)(0) & " " & sLines(i).Split(" "c)(1).Replace(sOriginal(1), "0.00000")

                                    Case sLines(i).StartsWith("K2110")
                                        sOriginal = sLines(i).Split(" "c)
                                        ' Takes the second token from the line two below. That
                                        ' line still holds its raw text, because the loop has only
                                        ' rewritten lines up to i.
                                        sLines(i) = sLines(i).Split(" "c)(0) & " " & sLines(i).Split(" "c)(1).Replace(sOriginal(1), sLines(i + 2).Split(" "c)(1))

                                    Case sLines(i).StartsWith("K2111")
                                        sOriginal = sLines(i).Split(" "c)
                                        ' Same two-lines-ahead copy as K2110, for the K2111 key.
                                        sLines(i) = sLines(i).Split(" "c)(0) & " " & sLines(i).Split(" "c)(1).Replace(sOriginal(1), sLines(i + 2).Split(" "c)(1))

                                End Select
                            Case False
                                ' Value lines: fields are separated by ChrW(15). The field index
                                ' i2 picks the nominal, so empty fields are skipped but still
                                ' count toward the index.
                                Dim sLine() As String = sLines(i).Split(ChrW(15))
                                sLines(i) = String.Empty
                                For i2 As Integer = 0 To sLine.Length - 1
                                    If sLine(i2) <> String.Empty Then
                                        sLine(i2) = sLine(i2).Replace(",", ".")
                                        ' Only the part before the first ChrW(20) is treated as
                                        ' the value. The rest of the field is kept.
                                        Dim lString As String = sLine(i2).Split(ChrW(20))(0)
                                        Dim lVal As String = (CDbl(lString) - CDbl(sK2101.Item(i2))).ToString("0.00000")
                                        ' Replace changes every occurrence of the value text in
                                        ' the field, not only the first one.
                                        sLine(i2) = sLine(i2).Replace(lString, lVal) + ChrW(15)

                                        sLines(i) &= sLine(i2)
                                    End If
                                Next
                        End Select
                    End If
                Next
                Return True
            End If
        Catch ex As Exception
            ' Reached, for example, when a K0001 line or value field needs a nominal that no
            ' earlier K2101 line supplied. sK2101 is emptied so the next file starts without stale
            ' nominals.
            MessageBox.Show(ex.Message, "PBMS: Error ReadQdasFile", MessageBoxButton.OK, MessageBoxImage.Error)
            ReDim sOriginal(0)
            sK2101.Clear()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes to a VALVIVIA_PBMS subfolder beside the source under the same name, overwriting any
    ''' earlier result.
    ''' </summary>
    Public Function WriteNewQdasFile(sFile As String) As Boolean
        Try
            Dim sNewPath As String = System.IO.Path.GetDirectoryName(sFile) & "\" & "VALVIVIA_PBMS\"
            Dim sFilename As String = System.IO.Path.GetFileName(sFile)

            If Not Directory.Exists(sNewPath) Then
                Directory.CreateDirectory(sNewPath)
            End If

            Dim sSavePath As String = System.IO.Path.Combine(sNewPath, sFilename)

            ' Only for .dfd: if an identical output already exists, nothing is rewritten. Lines
            ' are compared after joining them with ">".
            If FileExtension.ToUpper = ".DFD" Then
                If File.Exists(sSavePath) Then
                    Dim TestLines() As String = File.ReadAllLines(sSavePath, System.Text.Encoding.Default)
                    If String.Join(">", TestLines) = String.Join(">", sLines) Then
                        Return True
                    End If
                End If
            End If

            ' False means any existing file is overwritten.
            Using outputFile As New StreamWriter(sSavePath, False, System.Text.Encoding.Default)
                ' Lines are joined with CRLF, and WriteLine adds one more line break at the end.
                outputFile.WriteLine(String.Join(vbCrLf, sLines))
            End Using

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PBMS: Error WriteNewQdasFile", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return False
    End Function

#End Region

End Module
