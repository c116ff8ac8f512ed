' Draws a custom border over a TextBox whose BorderStyle is FixedSingle, which the constructor
' sets. WndProc lets the native control handle each message first, then on WM_PAINT calls
' DrawBorder, which paints through a window device context so the rectangle lands on top of the
' native frame. The colour setters call Refresh to repaint at once, while a new BorderSize shows
' only at the next paint.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

Namespace CustControl
Public Class CustomTextBox
    Inherits TextBox

#Region "Properties"
    Private myBorderCol As Color = Color.FromArgb(0, 151, 186)
    Public Property BorderColor As Color
        Get
            Return myBorderCol
        End Get
        Set(value As Color)
            myBorderCol = value
            Me.Refresh()
        End Set
    End Property

    Private myBorderDisabledCol As Color = Color.FromArgb(27, 60, 68)
    Public Property BorderDisabledColor As Color
        Get
            Return myBorderDisabledCol
        End Get
        Set(value As Color)
            myBorderDisabledCol = value
            Me.Refresh()
        End Set
    End Property

    Private myBorderSize As Integer = 1
    Public Property BorderSize As Integer
        Get
            Return myBorderSize
        End Get
        Set(value As Integer)
            myBorderSize = value
        End Set
    End Property
#End Region

    Public Sub New()
        Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The base runs first, so native text and frame are already painted when the border is
        ' drawn over them.
        MyBase.WndProc(m)

        ' Drawing errors are caught and written to debug output instead of being thrown out of the
        ' message handler.
        Try
            If Me.BorderStyle = BorderStyle.FixedSingle Then
                If m.Msg = WM_PAINT Then
                    DrawBorder()
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine("Error in WndProc " + ex.Message)
            Debug.WriteLine("StackTrace " + ex.StackTrace)
        End Try
    End Sub

    Protected Overridable Sub DrawBorder()
        ' A device context from GetDC must be given back with ReleaseDC; the Graphics wrapping it
        ' is disposed before that.
        Dim hdc As IntPtr = GetDC(Me.Handle)
        Dim g As Graphics = Graphics.FromHdc(hdc)
        ' Width - 1 and Height - 1 because DrawRectangle covers one pixel more than the given
        ' size, keeping the right and bottom edges inside the window.
        Dim myRect As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Dim myPen As Pen

        If Me.Enabled Then
            myPen = New Pen(myBorderCol, myBorderSize)
        Else
            myPen = New Pen(myBorderDisabledCol, myBorderSize)
        End If

        g.DrawRectangle(myPen, myRect)

        myPen.Dispose()
        g.Dispose()

        ReleaseDC(Me.Handle, hdc)
    End Sub

#Region "DllImports"
    ''' <summary>
    ''' 15 is the standard Win32 WM_PAINT message number.
    ''' </summary>
    Private Const WM_PAINT As Integer = 15

    Private Declare Function ReleaseDC Lib "user32" (ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer

    Private Declare Function GetDC Lib "user32" (ByVal hwnd As IntPtr) As IntPtr
#End Region
End Class
End Namespace
