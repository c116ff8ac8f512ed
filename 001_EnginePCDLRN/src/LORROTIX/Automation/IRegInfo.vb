' Declares the contract for one registered PC-DMIS installation: its name, class id, 32-bit and
' 64-bit local server paths and a current flag that callers may set, plus read-only
' server-presence flags and version values that each implementation supplies.
Namespace LORROTIX.Automation
    ''' ----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Registration information of an installed PC-DMIS version.
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------------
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
End Namespace
