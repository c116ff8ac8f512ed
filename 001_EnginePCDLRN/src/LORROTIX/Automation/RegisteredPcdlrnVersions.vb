Namespace LORROTIX.Automation
    ''' <summary>
    ''' The host versions registered on this PC: the ProgIds PCDLRN.Application.x.y of
    ''' HKEY_CLASSES_ROOT that have a CLSID, with their local servers. The current one is the
    ''' version the plain ProgId PCDLRN.Application points to.
    ''' </summary>
    Public Class RegisteredPcdlrnVersions
        Implements IRegisteredPcdlrnVersions

        Public ReadOnly Property RegisterdVersions As New List(Of IRegInfo) Implements IRegisteredPcdlrnVersions.RegisterdVersions

        Public Shared Function CreateRegisteredPcdlrnVersions() As IRegisteredPcdlrnVersions
            Dim versions As New RegisteredPcdlrnVersions
            versions.Refresh()
            Return versions
        End Function

        Public ReadOnly Property CurrentVersion As IRegInfo Implements IRegisteredPcdlrnVersions.CurrentVersion
            Get
                Return RegisterdVersions.FirstOrDefault(Function(x) x.IsCurrent)
            End Get
        End Property

        Public ReadOnly Property HasMoreThanOnePCDMIS As Boolean Implements IRegisteredPcdlrnVersions.HasMoreThanOnePCDMIS
            Get
                Return RegisterdVersions.Count > 1
            End Get
        End Property

        ''' <summary>Reads the registered versions from the registry again.</summary>
        Public Sub Refresh() Implements IRegisteredPcdlrnVersions.Refresh
            RegisterdVersions.Clear()
            Dim current As String = RegValue("PCDLRN.Application\CLSID")
            For Each name In My.Computer.Registry.ClassesRoot.GetSubKeyNames().Where(Function(n) n.StartsWith("PCDLRN.Application.", StringComparison.OrdinalIgnoreCase))
                Dim clsid As String = RegValue($"{name}\CLSID")
                If clsid = "" Then Continue For
                RegisterdVersions.Add(New Hexagon.Automation.RegInfo With {.Name = name, .ClassId = clsid,
                                      .IsCurrent = String.Equals(clsid, current, StringComparison.OrdinalIgnoreCase),
                                      .LocalServerPath_x64 = RegValue($"CLSID\{clsid}\LocalServer32"),
                                      .LocalServerPath_x32 = RegValue($"WOW6432Node\CLSID\{clsid}\LocalServer32")})
            Next
        End Sub

        ''' <summary>The default value of key KeyName under HKEY_CLASSES_ROOT; "" when there is none.</summary>
        Private Shared Function RegValue(ByVal KeyName As String) As String
            Return If(CStr(My.Computer.Registry.GetValue($"HKEY_CLASSES_ROOT\{KeyName}", "", Nothing)), "")
        End Function

    End Class
End Namespace
