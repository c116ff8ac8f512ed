Imports System.Reflection
Imports System.Windows.Forms
Imports Engine_PCDLRN.AppLicensing

''' <summary>The licence code: the check, its dialogs and the licence warning.</summary>
Public Class LicenceTests

    ''' <summary>
    ''' Points both folders at the temp folder and names a licence file that the tests expect not to
    ''' exist there unless they write it first, so constructing Licensing with the default finds no
    ''' licence.
    ''' </summary>
    Private Shared Function AppInfo(Optional licFile As String = "Missing.lic") As License.MSGBoxComments_ApplicationInformations
        Return New License.MSGBoxComments_ApplicationInformations With {
            .ApplicationPath = Path.GetTempPath(), .FolderAlleUserSettings = Path.GetTempPath(), .LicenseOrLicenseRequestFile = licFile,
            .CodeKeyForReadLicenseOrLicenseRequest = 100, .SoftwareCodeKey = 4711, .ApplicationMajorVersion = 1, .CommentTitle = "TestApp",
            .LanguageStrings = New License.LanguageString With {.AdditionalOptions = New List(Of String) From {"Option A"}, .InfoUeberUsedCPU = "x64", .InfoUeberIsBETAVersion = "Release"}}
    End Function

    ''' <summary>Runs act while a timer notes the texts of each form that opens (message boxes too) and
    ''' hands it to onForm; a form onForm does not keep (False) is closed, a kept one a few ticks later.</summary>
    Private Shared Function Drive(act As Action, Optional onForm As Func(Of Form, Boolean) = Nothing) As String
        ' seen gets one line per form, written at its first sighting, before onForm has typed or
        ' clicked anything; age counts ticks per form.
        Dim seen As New Text.StringBuilder, age As New Dictionary(Of Form, Integer)
        Using t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   ' A snapshot, so forms closing or opening during this loop do
                                   ' not change what is enumerated; its last entry is taken as the
                                   ' newest form.
                                   Dim open = Application.OpenForms.Cast(Of Form)().ToList()
                                   For Each f In open
                                       If Not age.ContainsKey(f) Then seen.AppendLine($"[{f.Name}] {Texts(f)}") : age(f) = 0
                                       age(f) += 1
                                       ' Only the newest form takes input (once: age 100 on); a kept one closes 15 ticks later.
                                       If f Is open.Last() AndAlso age(f) < 100 Then
                                           ' Setting age to 100 marks the form as handed over, so
                                           ' the branch above never fires again for it; at 200 ms
                                           ' a tick, the close at 115 comes about 3 s later.
                                           age(f) = 100
                                           ' Queued with BeginInvoke so onForm runs after this
                                           ' tick returns; onForm may click buttons that open
                                           ' modal dialogs, whose own message loops keep this
                                           ' timer ticking so nested forms are seen and handled
                                           ' too.
                                           f.BeginInvoke(New MethodInvoker(Sub() If onForm Is Nothing OrElse Not onForm(f) Then f.Close()))
                                       ElseIf age(f) = 115 Then
                                           f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                                       End If
                                   Next
                               End Sub
            t.Start()
            ' The timer starts first because act may block in ShowDialog; the dialog's message
            ' loop then delivers the ticks.
            act()
            Dim until = Now.AddSeconds(1)
            ' Pumps messages for at least 1 s after act, then up to 10 s in all while any form is
            ' open, long enough for a kept form's delayed close.
            Do While Now < until OrElse (Application.OpenForms.Count > 0 AndAlso Now < until.AddSeconds(9))
                Application.DoEvents() : Threading.Thread.Sleep(20)
            Loop
        End Using
        Return seen.ToString()
    End Function

    ''' <summary>The texts of c and its controls (and grid cells); Mono's message box keeps its text in msgbox_text.</summary>
    Private Shared Function Texts(c As Control) As String
        ' When the field does not exist, the ?. gives Nothing and CStr turns it into an empty
        ' string, so only Text is used.
        Dim s = c.Text & " " & CStr(c.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(c))
        If TypeOf c Is DataGridView Then s &= String.Join("|", CType(c, DataGridView).Rows.Cast(Of DataGridViewRow).SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)).Select(Function(x) x.FormattedValue))
        ' Recurses depth first, joining each control's text to its children's with "|", so a label
        ' and the value beside it appear as "label|value|", which the assertions match.
        Return s & "|" & String.Join("|", c.Controls.Cast(Of Control).Select(AddressOf Texts))
    End Function

    Private Shared Function Ctl(f As Form, name As String, Optional text As String = Nothing) As Control
        ' Searches all nested controls; with no match, (0) throws and fails the test.
        Dim c = f.Controls.Find(name, True)(0)
        ' With text it fills the control; without text it must be a button, which is clicked.
        If text IsNot Nothing Then c.Text = text Else CType(c, IButtonControl).PerformClick()
        Return c
    End Function

    ''' <summary>
    ''' The tests read request files from this folder under the common documents folder and delete
    ''' them.
    ''' </summary>
    Private Shared ReadOnly RequestFolder As String = $"{Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)}\Vendor\"

    <Fact>
    Public Sub MissingLicenceIsInvalidAndOpensTheRequest()
        Dim lic As Licensing.Attributes = Nothing
        ' Run through Drive because building Licensing without a licence opens the request dialog,
        ' which would otherwise wait for input.
        Dim seen = Drive(Sub() lic = New Licensing(AppInfo(), True, False).License)
        Assert.False(lic.Valid)
        Assert.Equal("License is missing", lic.ErrorText)
        Assert.Contains("[FrmAppLicRequest] License request: TestApp", seen)
    End Sub

    <Fact>
    Public Sub UnreadableLicenceIsInvalidWithoutWarningAndOpensTheRequest()
        Dim file = Path.Combine(Path.GetTempPath(), "Unreadable.lic")
        ' Gives a file that exists but does not read as a licence, so the check must fail without
        ' an error text or warning.
        IO.File.WriteAllText(file, "Softwarelizenz NET Version" & vbCr & "4711")
        Dim lic As Licensing.Attributes = Nothing
        Dim seen = Drive(Sub() lic = New Licensing(AppInfo("Unreadable.lic"), True, True).License)
        IO.File.Delete(file)
        Assert.False(lic.Valid)
        Assert.Null(lic.ErrorText)
        Assert.DoesNotContain("[FrmLicWarning]", seen)
        Assert.Contains("[FrmAppLicRequest] License request: TestApp", seen)
    End Sub

    <Fact>
    Public Sub RehostMovesNoLicenceItCannotRead()
        Dim file = Path.Combine(Path.GetTempPath(), "Rehost.lic")
        IO.File.WriteAllText(file, "LORROTIX-1")
        Dim lic As New Licensing.Attributes
        lic.LicenseFile.Name = file
        ' The file holds no readable licence, so Rehost must report False and leave the file in
        ' place.
        Dim rehosted = New Rehost(lic).Rehosted
        Dim kept = IO.File.Exists(file)
        IO.File.Delete(file)
        Assert.False(rehosted)
        Assert.True(kept)
    End Sub

    <Fact>
    Public Sub LicenceInfoShowsItsFieldsAndOpensTheRequest()
        Dim lic As New Licensing.Attributes With {.ID = "ID-1", .Version = 1, .Type = Licensing.Attributes.LicType.Purchased, .Volume = Licensing.Attributes.LicVolume.Single, .Expire = "unbegrenzt"}
        lic.Custom.Name = "ACME"
        ' Keeps the licence form and clicks BtRequest; Ctl throws if the button is missing, so the
        ' IsNot check only turns a found button into True.
        Dim seen = Drive(Sub() Call New Licensing().ShowLicenseInfo(lic, AppInfo()), Function(f) TypeOf f Is FrmAppLicense AndAlso Ctl(f, "BtRequest") IsNot Nothing)
        Assert.Contains("License for|ACME|", seen)
        Assert.Contains("Single user license", seen)
        Assert.Contains("License type|Permanent license|", seen)
        Assert.Contains("Without time limit", seen)
        Assert.Contains("[FrmAppLicRequest]", seen)
    End Sub

    <Fact>
    Public Sub LicenceRequestNamesAMissingFieldAndWritesTheRequestWithItsLog()
        Dim reqFile = Path.Combine(RequestFolder, "TestLicRequest.dat")
        Dim seen = Drive(Sub() Call New Licensing().ShowLicenseRequest(New Licensing.Attributes With {.Product = "TestApp"}, AppInfo("TestLic.lic")),
                         Function(f)
                             If Not TypeOf f Is FrmAppLicRequest Then Return False
                             ' The first click with empty fields shows a message box and blocks in
                             ' it; the timer sees that box as newest, records its text and closes
                             ' it, and only then are the fields filled and clicked again.
                             Ctl(f, "BtCreate")
                             Ctl(f, "TbCustomer", "ACME") : Ctl(f, "TbStreet", "Main St 1") : Ctl(f, "TbZipCode", "12345") : Ctl(f, "TbPlant", "Town")
                             Ctl(f, "BtCreate")
                             Return True
                         End Function)
        ' The file name follows the licence file's base name plus "Request.dat", as the older
        ' dialog's test also expects.
        Dim request = IO.File.ReadAllText(reqFile)
        IO.File.Delete(reqFile)
        Assert.Contains("<Company name> Information missing", seen)
        Assert.StartsWith("Software Lizenzanfrage NET Version", request)
        Assert.Contains(vbCr & "ACME ", request)
        Assert.Contains(vbCr & "|>Main St 1 ", request)
        Assert.Contains("//Log type        : Request", request)
        Assert.Contains("//PC-DMIS EID     : ", request)
    End Sub

    <Fact>
    Public Sub OlderLicenceDialogOpensTheRequestWhichNeedsAHardwareId()
        ' Run first so the dialog below shows this call's application title; the assertion
        ' confirms that no such licence is found.
        Assert.False(New Licensing(AppInfo("OldLic.lic"), False, False).License.Valid)
        Dim seen = Drive(Sub() Call New FrmLizenz().ShowDialog(),
                         Function(f)
                             ' Keeps the information dialog and clicks cmdNewLicense, which opens
                             ' the request form handled next.
                             If TypeOf f Is FrmLizenz Then Ctl(f, "cmdNewLicense") : Return True
                             If Not TypeOf f Is FrmLicenseRequest Then Return False
                             Ctl(f, "butLizenzRequestErzeugen")
                             Ctl(f, "txtKunde", "ACME") : Ctl(f, "txtWerk", "Town")
                             Ctl(f, "butLizenzRequestErzeugen")
                             Return True
                         End Function)
        Assert.Contains("[FrmLizenz] License information for: TestApp", seen)
        Assert.Contains("[FrmLicenseRequest] License request", seen)
        Assert.Contains("<Company name>", seen)
        ' Here no dongle, host licence or product key is found, so no request is written.
        Assert.False(IO.File.Exists(Path.Combine(RequestFolder, "OldLicRequest.dat")))
    End Sub

    <Fact>
    Public Sub ApplicationInfoShowsNameVersionCpuDateAndTexts()
        Assert.False(New Licensing(AppInfo(), False, False).License.Valid)
        Dim seen = Drive(Sub() Call New FrmApplicationInfo().ShowDialog())
        ' Writes the collected texts to the test output, where they can be seen if the pattern
        ' below fails.
        Console.WriteLine(seen)
        ' Expects the CPU text from the language strings in parentheses, then a date written as
        ' month name, two-digit day and four-digit year.
        Assert.Matches(" \(x64\)   Creation date - \w+ \d\d \d{4}", seen)
        Assert.Contains("Example Company", seen)
    End Sub

End Class
