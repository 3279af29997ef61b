' Declares the Win32 GDI function CreateRoundRectRgn for use within this assembly.
Imports System.Runtime.InteropServices

Module NativeMethods
    ''' <summary>
    ''' Returns a handle to a rounded-rectangle region, or zero on failure; SetLastError keeps the
    ''' Win32 error code readable.
    ''' </summary>
    <DllImport("Gdi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Friend Function CreateRoundRectRgn(ByVal nLeftRect As Integer, ByVal nTopRect As Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, ByVal nWidthEllipse As Integer, ByVal nHeightEllipse As Integer) As IntPtr
    End Function
End Module
