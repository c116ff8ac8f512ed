''' <summary>
''' Holds the program-wide state shared across the engine: license and language objects, application
''' folders, the PC-DMIS handle, values gathered while importing dimensions and probe data, and this
''' assembly's name and version. Everything is a module field, so all code in the project works on
''' the same instances, and values persist until something overwrites them. License_, with its
''' nested FileInfos and HardwareInfos, is a structure, that is a value type, which governs how its
''' data has to be updated.
''' </summary>
Module mdlVariablen

#Region "Declarations"
    ''' ------------------------------------------------------------------------------------------
    ''' <summary>Example: Develop: Standard is 07.07.2020
    ''' Max. Length of a String for the file</summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 19.06.2020    2018006   New
    '''</history>
    ''' ------------------------------------------------------------------------------------------
    Public Const StringsLaenge As Integer = 50

#End Region

#Region "Variablen"
    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>LicenseData declaration.</summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 27.06.2020    2018002   New
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public LicenseData As License.LicenseInfos

    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>Message box comment Application informations.</summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 07.07.2020    2018006   New
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public MSGBoxComments_ApplicationInformations_LanguageStrings As License.MSGBoxComments_ApplicationInformations

    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>Application data declaration.</summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 29.06.2020    2018006   Changed from private to public
    ''' 29.06.2020    2018002   Added component FileSystem_.vb
    ''' 27.06.2020    2018002   ADDED FolderAlleUserSettings, APPAdresse
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public APP As APP_

    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>PC-DMIS data declaration.</summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 29.06.2020    2018002   Added component FileSystem_.vb
    ''' 27.06.2020    2018002   ADDED PCDVersion
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public PCD As PCDMIS.PCD_

    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>License data declaration.</summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 29.06.2020    2018002   Added component FileSystem_.vb
    ''' 27.06.2020    2018002   New
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public LicenseInformations As License_

    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' File informations
    ''' </summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 19.06.2020    2018002   New
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public Structure FileInfos

        Dim Softwareschluessel As Integer
        Dim DongleID As String
        Dim OrderNumber As String
        Dim LizenzVersion As Integer
        Dim LizenzArt As Integer
        Dim UnlimitedType As Integer
        Dim LizenzUmfang As Integer
        Dim Ablaufdatum As String
        Dim Kundenname As String
        Dim Werk As String
        Dim Street As String
        Dim ZipCode As String
        ''' <summary>
        ''' Like every String field here, this list is Nothing in a fresh FileInfos, so it has to be
        ''' created before Add is called on it.
        ''' </summary>
        Dim ZusatzOption As List(Of String)

    End Structure

    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' App informations
    ''' </summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 14.08.2020    2018006   New
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public Structure APP_

        ''' <summary>
        ''' These folders are Nothing until assigned. WindowTheme and SetAllSupportedInformations
        ''' pass the language object's FolderAlleUserSettings to the debug writer, not this one.
        ''' </summary>
        Dim FolderUserEinstellungen As String
        Dim FolderAlleUserSettings As String
        Dim APPAdresse As String

    End Structure

    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Hardware informations
    ''' </summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 19.06.2020    2018002   New
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public Structure HardwareInfos

        ''' <summary>
        ''' In a fresh HardwareInfos all three flags are False and both IDs are Nothing.
        ''' </summary>
        Dim PortlockID As String
        Dim PortlockIDLMS As String
        Dim DemoDongle As Boolean
        Dim PortlockConnected As Boolean
        Dim UseLMS As Boolean

    End Structure

    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' License informations
    ''' </summary>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 19.06.2020    2018002   New
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public Structure License_

        ''' <summary>
        ''' File and Hardware are nested structures stored inline. A field such as
        ''' LicenseInformations.File.DongleID can be set directly through the module field, but a
        ''' copy of File in a local variable must be assigned back for its changes to take effect.
        ''' </summary>
        Dim File As FileInfos
        Dim Hardware As HardwareInfos
        Dim gintProductCode As Integer
        Dim sSoftwareschluessel As String
        Dim sDongleID As String
        Dim sOrderNumber As String
        Dim sLizenzVersion As String
        Dim sLizenzArt As String
        Dim sLizenzUmfang As String
        Dim SchluesselDaten As String
        Dim sSchluesselDaten As String
        Dim Verschluesselt As String
        Dim Entschluesselt As String
        Dim sAblaufdatum As String
        Dim sKundenname As String
        Dim sStreet As String
        Dim sZipCode As String
        Dim sWerk As String
        Dim Laufzeit As Object
        ''' <summary>
        ''' Starts at Date.MinValue in a fresh License_.
        ''' </summary>
        Dim Datum As Date
        Dim LizenzStartInfo As String
        Dim sLizenzStartInfo As String
        Dim LizenzAnfrageStartInfo As String
        Dim sLizenzAnfrageStartInfo As String
        Dim LizenzVorhandern As Boolean
        ''' <summary>
        ''' sZusatzOption, FreeOptions and LogInfo start as Nothing in a fresh License_, unlike the
        ''' module-level lists further down, which are created when the module initialises.
        ''' </summary>
        Dim sZusatzOption As List(Of String)
        Dim EKLizenzGueltig As Boolean
        Dim KodiernummerFuerSchluessel As Integer
        Dim StringsLaenge As Integer
        Dim KodiernummerFuerAnfrageSchluessel As Integer
        Dim DemoDongleVerwendet As Boolean
        Dim FreeOptions As List(Of Boolean)
        Dim LogInfo As List(Of String)

    End Structure
#End Region

#Region "Classes and Objects"

#End Region

#Region "Structures"

#End Region

#Region "Imports Variablen"
    ''' <summary>
    ''' These Friend fields keep their last values between uses, and nothing in this module resets
    ''' them when a new import starts.
    ''' </summary>
    Friend bImportFromXML As Boolean
    Friend iAxisCounter As Integer

#Region "Actual Informations"
    Friend sMyActualDimensionID As String
    Friend sMyActualFeat1 As String
    Friend sMyActualFeat2 As String
    Friend sMyActualFeat3 As String
    Friend sMyActualDatum1 As String
    Friend sMyActualDatum2 As String
    Friend sMyActualDatum3 As String
    Friend sMyActualUnits As String
    Friend sMyActualOutput As String
#End Region

#Region "Gespeicherte FCF_Parameter Variablen"
    ''' <summary>
    ''' The four collections are created when the module initialises and are shared by the whole
    ''' assembly, so their entries remain until some code clears them.
    ''' </summary>
    Friend MyDimensions As New CollectionDimensions
    Friend MyComments As New CollectionComments
    Friend myTracefields As New CollectionTracefields
    Friend myPartData As New CollectionPartData

#End Region

    Friend FCFParameters As New PCDMIS.FCFStructur

#End Region

    Public IsInRun As Boolean = False
    ''' <summary>
    ''' ProbesCalDataFromResultFile and ProbeDataFromProbes start as empty lists that the probe
    ''' data timer fills.
    ''' </summary>
    Public ProbesCalDataFromResultFile As New List(Of PCDMIS.CalProbeData)
    Public ProbeDataFromProbes As New List(Of PCDMIS.Probe)

#Region "NEWOPERATORS"

    ''' <summary>
    ''' GetExecutingAssembly names this library, whereas the default message title in
    ''' SetAllSupportedInformations uses the entry assembly, which is the host program.
    ''' </summary>
    Public sAssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name.ToString
    Public sAssemblyVersion As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString

    ''' <summary>
    ''' This is the shared Public Documents folder common to all users; Environment.GetFolderPath
    ''' returns an empty string if that folder is unavailable.
    ''' </summary>
    Public PublicDocPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments).ToString
    ''' <summary>
    ''' It has no initializer, so it stays Nothing until code assigns a file name.
    ''' </summary>
    Public LogFileName As String
    Public DLLInfo As String = $"{sAssemblyName} {sAssemblyVersion}"

#End Region

End Module
