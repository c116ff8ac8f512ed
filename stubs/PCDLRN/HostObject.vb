' Stand-in for GetObject as part 001 calls it to attach to the running measuring host
' (GetObject(, "PCDLRN.Application…")). A Public Module in namespace Engine_PCDLRN is what part
' 001's unqualified GetObject binds to. While a process named PCDLRN runs, it hands out the host's
' Application of this process (PCDLRN.Application.Current); otherwise, and for any other object, it
' does what Microsoft.VisualBasic's GetObject does (which throws "Cannot create ActiveX component"
' when there is no such object).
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
    End Module
End Namespace
