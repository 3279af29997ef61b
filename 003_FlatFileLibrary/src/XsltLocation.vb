''' <summary>
''' Sources for an XSLT: none, home, online or custom.
''' </summary>
Public Enum XsltLocation
    None
    Home
    Online
    Custom
End Enum
