' Stand-ins for GetObject and CreateObject as part 001 calls them to attach to the running measuring
' host (GetObject(, "PCDLRN.Application…")) or to start it (CreateObject("PCDLRN.Application.<major>.
' <minor>", "")). A Public Module in namespace Engine_PCDLRN is what part 001's unqualified calls
' bind to. While a process named PCDLRN runs, GetObject hands out the host's Application of this
' process (PCDLRN.Application.Current). CreateObject of a host ProgId registered on this PC (a key
' of that name under HKEY_CLASSES_ROOT) starts the host stand-in with no program open and returns
' its Application, whose Quit ends that process. Otherwise, and for any other object, both do what
' Microsoft.VisualBasic's do (which throw "Cannot create ActiveX component" when there is no such
' object).
Namespace Global.Engine_PCDLRN
    Public Module HostObject
        Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
            If String.IsNullOrEmpty(PathName) AndAlso [Class] IsNot Nothing AndAlso
               [Class].StartsWith("PCDLRN.Application", StringComparison.OrdinalIgnoreCase) AndAlso
               Diagnostics.Process.GetProcessesByName("PCDLRN").Length > 0 Then
                Return PCDLRN.Application.Current
            End If
            Return Interaction.GetObject(PathName, [Class])
        End Function

        Public Function CreateObject(ProgId As String, Optional ServerName As String = "") As Object
            If Text.RegularExpressions.Regex.IsMatch(ProgId, "^PCDLRN\.Application(\.\d+\.\d+)?$", Text.RegularExpressions.RegexOptions.IgnoreCase) AndAlso
               Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(ProgId) IsNot Nothing Then
                Return New PCDLRN.Application With {.HostProcess = PCDLRN.Host.Start()}
            End If
            Return Interaction.CreateObject(ProgId, ServerName)
        End Function
    End Module
End Namespace
