''' <summary>
''' The application data and texts a program hands to the licence code, and the licence fields of
''' the older dialogs. All are structures: they are copied and assigned back, and the module fields
''' that hold them are never Nothing. Written from their callers.
''' </summary>
Namespace Global.License

    ''' <summary>The calling application's folders, files, code keys, layout, images and texts.</summary>
    Public Structure MSGBoxComments_ApplicationInformations
        Dim FolderAlleUserSettings As String
        ''' <summary>Folder of the application (ending with a path separator); holds the licence file.</summary>
        Dim ApplicationPath As String
        Dim LicenseOrLicenseRequestFile As String
        ''' <summary>How the licence is read and requested: 10/100 dongle or host licence, 20/200 product key.</summary>
        Dim CodeKeyForReadLicenseOrLicenseRequest As Integer
        Dim SoftwareCodeKey As Integer
        Dim ApplicationMajorVersion As Integer
        Dim AdditionalInformationString As String
        Dim DebugMode As Boolean
        Dim LayoutOptionLight As Boolean
        Dim PictureLogo As Image
        Dim PictureAdditional As Image
        Dim LogoImageLayout As ImageLayout
        Dim AdditionalImageLayout As ImageLayout
        Dim MainForm As Form
        Dim Window As Window_
        Dim LanguageStrings As LanguageString
        Dim CommentTitle As String
        Dim CommentApplicationMajorVersionIsHigherThanInLicense As String
        Dim CommentExpiryDateExceeded As String
        Dim CommentExpiryDateIsExceeded As String
        Dim CommentExpiryDateWillBeExceeded1 As String
        Dim CommentExpiryDateWillBeExceeded2 As String
        Dim CommentExpiryDateWillBeExceeded3 As String
        Dim CommentFalsePortlockID As String
        Dim CommentFalseSoftwareCodeKey As String
        Dim CommentItIsNotALicenseFile As String
    End Structure

    ''' <summary>The dialogs' texts in the caller's language; AdditionalOptions names the licence options by index.</summary>
    Public Structure LanguageString
        Dim AdditionalOptions As List(Of String)
        Dim Lizenz1, Lizenz2, Lizenz3 As String
        Dim LicenseRequest1, LicenseRequest2, LicenseRequest3, LicenseRequest4, LicenseRequest5, LicenseRequest6, LicenseRequest7 As String
        Dim LicenseRequest8, LicenseRequest9, LicenseRequest10, LicenseRequest11, LicenseRequest12, LicenseRequest13, LicenseRequest14 As String
        Dim LicenseRequest15, LicenseRequest16, LicenseRequest17, LicenseRequest18, LicenseRequest19, LicenseRequest20, LicenseRequest21 As String
        Dim InfoUeber0, InfoUeber1, InfoUeber2, InfoUeber3, InfoUeber4, InfoUeber5, InfoUeber6, InfoUeber7, InfoUeber8 As String
        Dim InfoUeber9, InfoUeber10, InfoUeber11, InfoUeber12, InfoUeber13, InfoUeber14, InfoUeber15, InfoUeber16, InfoUeber17 As String
        Dim InfoUeber18, InfoUeber19, InfoUeber20, InfoUeber21, InfoUeber22, InfoUeber23, InfoUeber24, InfoUeber25 As String
        ''' <summary>"Beta" marks a beta version in the information dialog.</summary>
        Dim InfoUeberIsBETAVersion As String
        Dim InfoUeberUsedCPU As String
    End Structure

    ''' <summary>Where the licence dialogs open.</summary>
    Public Structure Window_
        Dim Top As Integer
        Dim Left As Integer
    End Structure

    ''' <summary>The licence fields of the older dialogs, all as text (Type 1 demo, 2 unlimited, 3 limited).</summary>
    Public Structure LicenseInfos
        Dim CustomerName, Street, ZipCode, Plant, OrderNumber, DongleID As String
        Dim SoftwareKey, Version, Type, UnlimitedType, Volume, ExpiryDate As String
        Dim AdditionalOptions As List(Of String)
    End Structure

End Namespace
