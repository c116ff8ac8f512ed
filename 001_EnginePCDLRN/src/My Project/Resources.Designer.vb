'------------------------------------------------------------------------------
' Strongly typed access to the images in Resources.resx (blank placeholder images).
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Engine_PCDLRN.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Hexagon_MI_RGB_hires() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hexagon_MI_RGB_hires"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hexagon_MI_RGB_hires_VB6() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hexagon_MI_RGB_hires_VB6"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InfoMsg() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("InfoMsg"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
