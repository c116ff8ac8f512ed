''' <summary>
''' Fills in English default texts wherever the caller's language object leaves a string empty:
''' license messages, the license request form and the info dialog. The function assigns the
''' supplied object to the shared module variable
''' MSGBoxComments_ApplicationInformations_LanguageStrings, declared in mdlVariablen, fills its
''' blanks and returns that variable. Later code can therefore read the texts either from the return
''' value or from the module variable. On any exception it writes the stack trace to the debug file
''' and returns the argument instead.
''' </summary>
Module MdlSetSupportedInfos
    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Set all supported informations (MSGBox - Comments)
    ''' </summary>
    ''' <param name="CommentsMSGBoxApplicationInformations"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    '''<history>
    ''' Date          LzNr      Comment
    ''' 07.07.2020    2018006   New
    '''</history>
    ''' ----------------------------------------------------------------------------------------------------------
    Public Function SetAllSupportedInformations(ByVal CommentsMSGBoxApplicationInformations As License.MSGBoxComments_ApplicationInformations) As License.MSGBoxComments_ApplicationInformations
        Try

            MSGBoxComments_ApplicationInformations_LanguageStrings = New License.MSGBoxComments_ApplicationInformations
            MSGBoxComments_ApplicationInformations_LanguageStrings.LanguageStrings = New License.LanguageString With {.AdditionalOptions = New List(Of String)}
            MSGBoxComments_ApplicationInformations_LanguageStrings.Window = New License.Window_
            ' From here on the module variable holds the caller's data, so texts the caller has
            ' already set, such as translations, are kept and only blanks get the English defaults
            ' below.
            MSGBoxComments_ApplicationInformations_LanguageStrings = CommentsMSGBoxApplicationInformations

            ' Each check uses String.IsNullOrEmpty, so Nothing and "" both count as missing, while
            ' a string of only spaces counts as set and is kept unchanged.
            With MSGBoxComments_ApplicationInformations_LanguageStrings
                If String.IsNullOrEmpty(.CommentApplicationMajorVersionIsHigherThanInLicense) Then .CommentApplicationMajorVersionIsHigherThanInLicense = "The license you are using is not matching to the product"
                If String.IsNullOrEmpty(.CommentExpiryDateExceeded) Then .CommentExpiryDateExceeded = "Expiry date exceeded"
                ' This fragment ends in a space and part 2 starts with one, leaving room for a
                ' number between them: joined with 5 they read "The license will expire in 5
                ' day(s)."
                If String.IsNullOrEmpty(.CommentExpiryDateWillBeExceeded1) Then .CommentExpiryDateWillBeExceeded1 = "The license will expire in "
                If String.IsNullOrEmpty(.CommentExpiryDateWillBeExceeded2) Then .CommentExpiryDateWillBeExceeded2 = " day(s)."
                If String.IsNullOrEmpty(.CommentExpiryDateWillBeExceeded3) Then .CommentExpiryDateWillBeExceeded3 = "Please contact your sales partner to receive a new license."
                If String.IsNullOrEmpty(.CommentExpiryDateIsExceeded) Then .CommentExpiryDateIsExceeded = "The license is expire since "
                If String.IsNullOrEmpty(.CommentFalsePortlockID) Then .CommentFalsePortlockID = "Portlock ID doesn't match to the license"
                If String.IsNullOrEmpty(.CommentFalseSoftwareCodeKey) Then .CommentFalseSoftwareCodeKey = "Wrong software code key"
                ' The default title is the simple name of the entry assembly, which is the host
                ' program rather than this library. If the host is unmanaged, GetEntryAssembly
                ' returns Nothing, this line throws, and the Catch path takes over.
                If String.IsNullOrEmpty(.CommentTitle) Then .CommentTitle = System.Reflection.Assembly.GetEntryAssembly.GetName.Name
                If String.IsNullOrEmpty(.CommentItIsNotALicenseFile) Then .CommentItIsNotALicenseFile = "It is not a correct file type"
                ' From here on every default goes through .LanguageStrings, so the argument must
                ' already carry a LanguageStrings object. If it is Nothing, this first access
                ' throws, the remaining defaults are skipped, and the Catch path logs the error
                ' and returns the argument.
                If String.IsNullOrEmpty(.LanguageStrings.Lizenz1) Then .LanguageStrings.Lizenz1 = "License information for:"
                If String.IsNullOrEmpty(.LanguageStrings.Lizenz2) Then .LanguageStrings.Lizenz2 = "OK"
                If String.IsNullOrEmpty(.LanguageStrings.Lizenz3) Then .LanguageStrings.Lizenz3 = "Create a new license request file"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest1) Then .LanguageStrings.LicenseRequest1 = "License request"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest2) Then .LanguageStrings.LicenseRequest2 = "Customer data"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest3) Then .LanguageStrings.LicenseRequest3 = "Company name"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest4) Then .LanguageStrings.LicenseRequest4 = "Place"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest5) Then .LanguageStrings.LicenseRequest5 = "Type of license"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest6) Then .LanguageStrings.LicenseRequest6 = "License with time limit (demo)"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest7) Then .LanguageStrings.LicenseRequest7 = "License without time limit"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest8) Then .LanguageStrings.LicenseRequest8 = "Order number"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest9) Then .LanguageStrings.LicenseRequest9 = "Please send your license request to the e-mail address license@vendor.example"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest10) Then .LanguageStrings.LicenseRequest10 = "Create file"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest11) Then .LanguageStrings.LicenseRequest11 = "Exit"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest12) Then .LanguageStrings.LicenseRequest12 = "Additional options"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest13) Then .LanguageStrings.LicenseRequest13 = "Single"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest14) Then .LanguageStrings.LicenseRequest14 = "Floating"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest15) Then .LanguageStrings.LicenseRequest15 = "License with time limit (subscription)"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest16) Then .LanguageStrings.LicenseRequest16 = "Street"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest17) Then .LanguageStrings.LicenseRequest17 = "Zip code"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest18) Then .LanguageStrings.LicenseRequest18 = "PC-DMIS license"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest19) Then .LanguageStrings.LicenseRequest19 = "Required information"
                ' This default embeds a {0} slot and an Environment.NewLine break, so it reads as
                ' a composite format pattern with one argument; the next entry follows the same
                ' shape.
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest20) Then .LanguageStrings.LicenseRequest20 = "<{0}> Information missing:" & Environment.NewLine & "Not all the required informations are available!"
                If String.IsNullOrEmpty(.LanguageStrings.LicenseRequest21) Then .LanguageStrings.LicenseRequest21 = "License request successfully created" & Environment.NewLine & "<{0}>"
                ' InfoUeber18 and InfoUeber25 in this block default to the same subscription
                ' wording as LicenseRequest15.
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber0) Then .LanguageStrings.InfoUeber0 = "Info about …"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber1) Then .LanguageStrings.InfoUeber1 = "OK"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber2) Then .LanguageStrings.InfoUeber2 = "General informations"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber3) Then .LanguageStrings.InfoUeber3 = "License informations"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber4) Then .LanguageStrings.InfoUeber4 = "License for"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber5) Then .LanguageStrings.InfoUeber5 = "City"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber6) Then .LanguageStrings.InfoUeber6 = "License type"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber7) Then .LanguageStrings.InfoUeber7 = "Expiry date"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber8) Then .LanguageStrings.InfoUeber8 = "Dongle ID"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber9) Then .LanguageStrings.InfoUeber9 = "Order number"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber10) Then .LanguageStrings.InfoUeber10 = "License version"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber11) Then .LanguageStrings.InfoUeber11 = "License extent"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber12) Then .LanguageStrings.InfoUeber12 = "Single user license"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber13) Then .LanguageStrings.InfoUeber13 = "Work license"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber14) Then .LanguageStrings.InfoUeber14 = "Group license"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber15) Then .LanguageStrings.InfoUeber15 = "Demo license"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber16) Then .LanguageStrings.InfoUeber16 = "Permanent license"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber17) Then .LanguageStrings.InfoUeber17 = "Without time limit"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber18) Then .LanguageStrings.InfoUeber18 = "License with time limit (subscription)"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber19) Then .LanguageStrings.InfoUeber19 = "Example Company"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber20) Then .LanguageStrings.InfoUeber20 = "Example Street 1 00000 Sampletown."
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber21) Then .LanguageStrings.InfoUeber21 = "This product was developed in combination with PCDMIS version 2018."
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber22) Then .LanguageStrings.InfoUeber22 = "All higher PC-DMIS versions may need an update of this product."
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber23) Then .LanguageStrings.InfoUeber23 = "Herefore there is no claim against the supplier or manufacturer without a valid software."
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber24) Then .LanguageStrings.InfoUeber24 = "Creation date"
                If String.IsNullOrEmpty(.LanguageStrings.InfoUeber25) Then .LanguageStrings.InfoUeber25 = "License with time limit (subscription)"
            End With

            ' Normal exit: the returned value is the caller's object as reassigned above, now with
            ' every empty text filled.
            Return MSGBoxComments_ApplicationInformations_LanguageStrings
        Catch ex As Exception
            ' The log folder is read from the module variable, so after the reassignment above it
            ' is the caller's own FolderAlleUserSettings.
            DebugdateiSchreibenUndSchliessen(ex.StackTrace, MSGBoxComments_ApplicationInformations_LanguageStrings.FolderAlleUserSettings, True)
        End Try
        ' Reached only when the Try block threw, because the normal path returns inside it; the
        ' caller then gets its own argument back.
        Return CommentsMSGBoxApplicationInformations
    End Function

End Module
