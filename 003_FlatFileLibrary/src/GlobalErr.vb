' Holds the shared trace switch whose level gates this library's trace output.
Option Strict On
Imports System.Diagnostics
Imports Microsoft.VisualBasic.CompilerServices

Public Module GlobalErr

#Region " Trace Switch "

    Public DefaultSwitch As New TraceSwitch("DefaultSwitch", "Switch for error tracing")

#End Region

End Module
