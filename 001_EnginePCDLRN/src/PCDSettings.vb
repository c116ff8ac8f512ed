' Reads PC-DMIS settings for the last used PC-DMIS version. GetPcdmisSetting first asks the
' PcdmisSettings SettingsHandler, at the everyone level or the current-user level chosen from the
' category string. If that finds nothing, it falls back either to the running PCDLRN application
' over COM or to the Windows registry, depending on how many backslash-separated parts the
' category has. It returns True on a hit, with the fallback paths writing the found text to
' DeterminedValue. It returns False on a miss or after logging an exception.
Imports Automation = Engine_PCDLRN.LORROTIX.Automation
Imports PcdmisSettings
Imports PCDLRN

Public Class PCDSettings

#Region "PCD Settings"

#Region "Klassen"
    Private MyPCDMIS As New PCDMIS
#End Region

#Region "Variablen"

    ' Auslesen der PCD Version
    Private MYPCDMISLastUsedVersionString As String = MyPCDMIS.GetLastUsedPCDMISVersion(String.Empty, True)

    ''' <summary>
    ''' Field initializers run in declaration order, so the version string above must stay declared
    ''' before this handler, which is built from it, and MyPCDMIS must come before both.
    ''' </summary>
    Private MYSettingsHandler As New SettingsHandler(MYPCDMISLastUsedVersionString)
    Private MYPCDMISLastUsedVersion As String = MyPCDMIS.GetLastUsedPCDMISVersion(String.Empty, False)

#End Region

#Region "Function"

    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Get PCDMIS Settings.
    ''' </summary>
    ''' <param name="SettingCategory"></param>
    ''' <param name="SectionName"></param>
    ''' <param name="EntryName"></param>
    ''' <param name="DeterminedValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 14.07.2020    2018006   New
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public Function GetPcdmisSetting(ByVal FolderAlleUserSettings As String, ByVal SettingCategory As String, ByVal SectionName As String, ByVal EntryName As String, ByRef DeterminedValue As String) As Boolean

        Try
            Dim settingExists As Boolean = False

            ' The plain names LOCAL_MACHINE and CURRENT_USER match exactly. Any other category is
            ' upper-cased and searched for a registry root fragment, so "HKEY_USERS\Software\"
            ' maps to the current-user level. A category matching none of these leaves
            ' settingExists False.
            Select Case SettingCategory
                Case "LOCAL_MACHINE"
                    settingExists = MYSettingsHandler.GetValue(PcdmisSettingsLevel.Everyone, SectionName, EntryName, DeterminedValue)
                Case "CURRENT_USER"
                    settingExists = MYSettingsHandler.GetValue(PcdmisSettingsLevel.CurrentUser, SectionName, EntryName, DeterminedValue)
                Case Else
                    Select Case True
                        Case SettingCategory.ToUpper.Contains("_LOCAL_MACHINE\")
                            settingExists = MYSettingsHandler.GetValue(PcdmisSettingsLevel.Everyone, SectionName, EntryName, DeterminedValue)
                        Case SettingCategory.ToUpper.Contains("_USERS\")
                            settingExists = MYSettingsHandler.GetValue(PcdmisSettingsLevel.CurrentUser, SectionName, EntryName, DeterminedValue)
                        Case SettingCategory.ToUpper.Contains("_CURRENT_USER\")
                            settingExists = MYSettingsHandler.GetValue(PcdmisSettingsLevel.CurrentUser, SectionName, EntryName, DeterminedValue)
                    End Select
            End Select
            If settingExists = False Then
                ' The section is appended without a separator, so a registry category must end in
                ' a backslash, as in "HKEY_CURRENT_USER\Software\Vendor\" followed by "Section".
                Dim strPfad = SettingCategory & SectionName
                Dim strWert As String
                Dim IsPCDOpen As Boolean
                ' A category without any backslash splits into 1 part and is answered by PC-DMIS
                ' itself. "HKEY_CURRENT_USER\Software\" splits into 3 parts and is read from the
                ' registry instead.
                Dim CategoryPartCount = Split(SettingCategory, "\").Length
                Select Case CategoryPartCount
                    Case 1
                        IsPCDOpen = APPOpen(FolderAlleUserSettings, "PCDLRN")
                        If IsPCDOpen = True Then
                            ' This runs only after APPOpen has reported PCDLRN as open, and it
                            ' keeps the COM object in the shared PCD.App field, so other code sees
                            ' that same object afterwards.
                            PCD.App = GetObject("", "PCDLRN.Application")
                            strWert = PCD.App.GetRegistryString(SectionName, EntryName, "No key")
                        Else
                            strWert = "No key"
                        End If
                    Case Else
                        strWert = My.Computer.Registry.GetValue(strPfad, EntryName, "No key")
                End Select
                ' GetValue returns Nothing when the key itself is absent, which is a miss as well.
                If strWert = "No key" Or IsNothing(strWert) Then
                    Return False
                Else
                    DeterminedValue = strWert
                    Return True
                End If
            Else
                If settingExists = True Then
                    Return True
                End If
            End If
        Catch ex As Exception
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, FolderAlleUserSettings, True)
        End Try

        Return False

    End Function

#End Region

#End Region
End Class
