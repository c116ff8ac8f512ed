Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Any failure to read or build the icon ends in Nothing, so callers must check for Nothing before
''' use.
''' </summary>
Module MdlIcon  '>>> LoadEmbeddedIcon(...)

    ''' <summary>
    ''' Returns the embedded icon with the given logical name. If empty or invalid, a null reference is returned.
    ''' </summary>
    ''' <param name="logicalName">Resource logical name.</param>
    ''' <returns>Icon of resource.</returns>
    Friend Function LoadEmbeddedIcon(ByVal logicalName As String) As Icon
        Try
            Dim currentAssembly As Assembly = GetType(MdlIcon).Assembly
            ' The stream is disposed when the Using block ends, after the Icon constructor has
            ' read it.
            Using stream As Stream = currentAssembly.GetManifestResourceStream(logicalName)
                If stream Is Nothing Then
                    Return Nothing
                End If
                Return New Icon(stream)
            End Using
        Catch
            Return Nothing
        End Try
    End Function
End Module '<<< LoadEmbeddedIcon(...)
