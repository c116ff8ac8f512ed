' Declares the contract for the collection of registered PC-DMIS installations: a list of IRegInfo
' entries, one current entry and a flag for more than one install. Refresh returns nothing, so its
' effect can only be seen through those properties afterwards.
Namespace LORROTIX.Automation
    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Registered PC-DMIS versions.
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------------
    Public Interface IRegisteredPcdlrnVersions

        ReadOnly Property CurrentVersion As IRegInfo
        ReadOnly Property HasMoreThanOnePCDMIS As Boolean
        ReadOnly Property RegisterdVersions As List(Of IRegInfo)
        Sub Refresh()

    End Interface
End Namespace
