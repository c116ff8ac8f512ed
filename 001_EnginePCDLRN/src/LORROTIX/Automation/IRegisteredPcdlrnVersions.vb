Namespace LORROTIX.Automation
    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Registered PC-DMIS versions.
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------------
    Public Interface IRegisteredPcdlrnVersions

        ReadOnly Property CurrentVersion As IRegInfo
        ReadOnly Property HasMoreThanOnePCDMIS As Boolean
        ''' <summary>
        ''' The properties above are read-only; Refresh is the only method this interface offers.
        ''' </summary>
        Sub Refresh()

    End Interface
End Namespace
