' Stand-in for the COM reference release that part 001 calls as Marshal.ReleaseComObject when it
' lets go of the host's objects. There is no COM here: the host stand-in's objects are plain .NET
' objects, which need no release (0 references are left), while a real COM object is passed on to
' System.Runtime.InteropServices.Marshal. A class in namespace Engine_PCDLRN is what part 001's
' Marshal.ReleaseComObject binds to, before the imported one.
Namespace Global.Engine_PCDLRN
    Public NotInheritable Class Marshal
        Public Shared Function ReleaseComObject(o As Object) As Integer
            If Runtime.InteropServices.Marshal.IsComObject(o) Then Return Runtime.InteropServices.Marshal.ReleaseComObject(o)
            Return 0
        End Function
    End Class
End Namespace
