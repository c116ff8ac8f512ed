' Lists the top-level windows that belong to one process, keyed by handle, with each window's text
' read through WM_GETTEXT. EnumWindows calls the lambda synchronously once per top-level window
' before it returns. Because of that, the dictionary is complete when GetWindowHandles returns it.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Hexagon
Public Class WinAPI
    Const WM_GETTEXT As Integer = &HD
    Const WM_GETTEXTLENGTH As Integer = &HE

    Private Delegate Function EnumWindowsProc(hWnd As IntPtr, lParam As IntPtr) As Boolean

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function EnumWindows(lpEnumFunc As EnumWindowsProc, lParam As IntPtr) As Boolean
    End Function


    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function SendMessage(hwnd As Integer, wMsg As Integer, wParam As Integer, lParam As StringBuilder) As Integer
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Private Shared Function GetWindowThreadProcessId(hWnd As IntPtr, ByRef lpdwProcessId As UInteger) As Integer
    End Function

    Sub New()
    End Sub

    Public Sub New(processId As Integer)


    End Sub


    ''' <summary>
    ''' Only windows with non-empty text are kept. The 512-character buffer holds at most 511
    ''' characters plus a terminator, so longer text is cut off.
    ''' </summary>
    Public Function GetWindowHandles(processId As Integer) As Dictionary(Of IntPtr, String)
        Dim hWnd As IntPtr = IntPtr.Zero
        Dim list As New Dictionary(Of IntPtr, String)

        EnumWindows(
            Function(hWnd_, lParam)
                hWnd = hWnd_
                Dim processIdOfCurrentWIndow As UInteger = Nothing

                ' The return value is the owning thread id, which is zero on failure. The process
                ' id is written to the ByRef argument.
                If GetWindowThreadProcessId(hWnd, processIdOfCurrentWIndow) > 0 Then
                    If processIdOfCurrentWIndow = processId Then

                        Dim nChar As Integer = 511
                        Dim ss As New StringBuilder(nChar + 1)
                        Dim Res = SendMessage(hWnd, WM_GETTEXT, nChar, ss)
                        If Res > 0 Then
                            list.Add(hWnd, ss.ToString)
                        End If
                    End If
                End If

                ' Enumerated handles are non-zero, so the callback returns True and enumeration
                ' continues over every window.
                If hWnd = IntPtr.Zero Then Return False


                Return True
            End Function,
            IntPtr.Zero)

        Return list
    End Function

End Class
End Namespace
