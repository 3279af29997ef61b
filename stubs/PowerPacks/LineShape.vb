' Stand-in for Microsoft.VisualBasic.PowerPacks, which is not on this machine: the window program
' declares a LineShape that it never creates, and imports the namespace.
Namespace Microsoft.VisualBasic.PowerPacks
    Public Class LineShape
    End Class
End Namespace
