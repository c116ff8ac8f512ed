' Drives the converter's window: the user picks one or more Q-DAS .dfq or .dfd files, and the
' chosen path goes to ConvertFile in MdlFunctions. The window sets the module fields
' FileExtension, sFilter and MsgConvert, which the file dialog and ConvertFile then read. For that
' reason GetLangStrings must run before LoadFile, and LoadFile before a conversion. A single
' selection is only remembered until the convert button is pressed. A multiple selection is
' converted at once, and then the application ends. Several labels and the logo let the user drag
' the window.
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input

Public Class MainWindow

#Region "Properties"

    ''' <summary>
    ''' Name without folder, shown in Tb_FileName after a successful load.
    ''' </summary>
    Private SelectedFileName As String = String.Empty
    ''' <summary>
    ''' Full path handed to ConvertFile. If nothing was picked, FileExtension is still empty and
    ''' ConvertFile only shows MsgConvert.
    ''' </summary>
    Private SelectedPath As String = String.Empty
    ''' <summary>
    ''' Toggled between "DE" and "EN" by btn_Language. Any value other than DE or GE gives the
    ''' English texts.
    ''' </summary>
    Private UILanguage As String = "DE"

#End Region

#Region "Main Window"

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        ' The same handler on each header element lets the window be dragged from any of them.
        AddHandler BoxLogo.MouseLeftButtonDown, AddressOf ObjMouseLeftButtonDown
        AddHandler txtMain.MouseLeftButtonDown, AddressOf ObjMouseLeftButtonDown
        AddHandler AppHeader.MouseLeftButtonDown, AddressOf ObjMouseLeftButtonDown
        AddHandler lbl_FileName.MouseLeftButtonDown, AddressOf ObjMouseLeftButtonDown
        AddHandler lblVersion.MouseLeftButtonDown, AddressOf ObjMouseLeftButtonDown
        AddHandler lblHxg.MouseLeftButtonDown, AddressOf ObjMouseLeftButtonDown
        ' The shown version is the running assembly's version number.
        lblVersion.Content = "Version " & Assembly.GetExecutingAssembly().GetName().Version.ToString
        lblHxg.Content = ""
        ' Runs at load so that sFilter and MsgConvert are set before the first dialog or
        ' conversion uses them.
        Call GetLangStrings(UILanguage)
    End Sub

    Private Sub ObjMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Try
            ' DragMove throws when the left button is no longer pressed. The exception is
            ' swallowed, so a quick click simply does nothing.
            DragMove()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btn_Min_Click(sender As Object, e As RoutedEventArgs) Handles btn_Min.Click
        WindowState = Windows.WindowState.Minimized
    End Sub

#End Region

#Region "Local Subs"

    Private Sub GetLangStrings(curLanguage As String)
        ' The comparison ignores case. Besides the UI texts, this sets the module fields sFilter,
        ' the label in the dialog filter, and MsgConvert, the warning for unsupported extensions.
        Select Case curLanguage.ToUpper
            Case "DE", "GE"
                AppHeader.Content = "PC-DMIS - Valvivia PBMS Konverter"
                lbl_FileName.Content = "Q-DAS Datei:"
                btn_Close.ToolTip = "schliessen"
                btn_Min.ToolTip = "minimieren"
                btn_Language.ToolTip = "Englisch"
                Btn_LoadFile.ToolTip = "Datei(en) laden..."
                btn_Convert.ToolTip = "Datei(en) konvertieren..."
                sFilter = "Q-DAS DFQ Datei"
                MsgConvert = "Bitte Q-DAS DFQ oder DFD Datei auswählen!"
            Case Else
                AppHeader.Content = "PC-DMIS - Valvivia PBMS Converter"
                lbl_FileName.Content = "Q-DAS file:"
                btn_Close.ToolTip = "exit"
                btn_Min.ToolTip = "minimize"
                btn_Language.ToolTip = "German"
                Btn_LoadFile.ToolTip = "load file(s)..."
                btn_Convert.ToolTip = "convert file(s)..."
                sFilter = "Q-DAS DFQ file"
                MsgConvert = "Please select an Q-DAS DFQ or DFD file!"
        End Select
    End Sub

    Private Sub btn_Language_Checked(sender As Object, e As RoutedEventArgs) Handles btn_Language.Checked
        UILanguage = "EN"
        Call GetLangStrings(UILanguage)
    End Sub

    Private Sub btn_Language_Unchecked(sender As Object, e As RoutedEventArgs) Handles btn_Language.Unchecked
        UILanguage = "DE"
        Call GetLangStrings(UILanguage)
    End Sub

    Private Function LoadFile() As Boolean
        Try
            Dim NewFileDialog As New Microsoft.Win32.OpenFileDialog
            NewFileDialog.Multiselect = True
            NewFileDialog.DefaultExt = ".dfq"
            ' The first entry uses the language-dependent label for *.dfq. The second offers
            ' *.dfd.
            NewFileDialog.Filter = sFilter & " |*.dfq|DFD|*.dfd"
            NewFileDialog.CheckFileExists = True
            NewFileDialog.CheckPathExists = True
            If NewFileDialog.ShowDialog() Then
                ' With one file, the selection is only stored; conversion waits for btn_Convert.
                If NewFileDialog.FileNames.Count = 1 Then
                    SelectedFileName = System.IO.Path.GetFileName(NewFileDialog.FileName)
                    SelectedPath = NewFileDialog.FileName
                    FileExtension = System.IO.Path.GetExtension(SelectedFileName)
                ElseIf NewFileDialog.FileNames.Count > 1 Then
                    ' With several files, each is converted immediately with its own FileExtension
                    ' and an emptied sK2101, so nominals from the previous file are not reused.
                    For Each sFile In NewFileDialog.FileNames
                        Dim tmpFolder As String = System.IO.Path.GetDirectoryName(sFile) & "\"
                        If Not String.IsNullOrEmpty(sFile) Then
                            SelectedFileName = System.IO.Path.GetFileName(sFile)
                            SelectedPath = System.IO.Path.Combine(tmpFolder, SelectedFileName)
                            FileExtension = System.IO.Path.GetExtension(SelectedFileName)
                            sK2101.Clear()
                            ' The result is ignored. After the last file, End terminates the whole
                            ' application.
                            ConvertFile(SelectedPath)
                        End If
                    Next
                    End
                End If
            Else
                ' Dialog cancelled: the previous selection and Tb_FileName stay unchanged.
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PBMS: Function LoadFile", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
        Return True
    End Function

    Private Sub Btn_LoadFile_Click(sender As Object, e As RoutedEventArgs) Handles Btn_LoadFile.Click
        If LoadFile() Then
            Tb_FileName.Text = SelectedFileName
        End If
    End Sub

    Private Sub btn_Convert_Click(sender As Object, e As RoutedEventArgs) Handles btn_Convert.Click
        Try
            ' The window closes only after a successful conversion. On failure the selection
            ' stays, so the button can be pressed again. An exception ends the application.
            If ConvertFile(SelectedPath) Then
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "PBMS: Error Sub btn_Convert_Click", MessageBoxButton.OK, MessageBoxImage.Error)
            End
        End Try
    End Sub

    Private Sub btn_Close_Click(sender As Object, e As RoutedEventArgs) Handles btn_Close.Click
        Me.Close()
    End Sub

#End Region

End Class
