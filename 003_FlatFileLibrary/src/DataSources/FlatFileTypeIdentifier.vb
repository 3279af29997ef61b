' Maps a data source's runtime type to EnumFileType, checking FixedPositionFile first and
' returning None for anything else.
Option Strict On
Imports FlatFileLibrary.DataSources

Namespace DataSources

Public NotInheritable Class FlatFileTypeIdentifier

    Private Sub New()
    End Sub

    Public Shared Function IdentifyType(ByVal source As DataSource) As EnumFileType
        If TypeOf (source) Is FixedPositionFile Then
            Return EnumFileType.Fixed
        ElseIf TypeOf (source) Is DelimitedFile Then
            Return EnumFileType.Delimited
        End If
        Return EnumFileType.None
    End Function
End Class

End Namespace
