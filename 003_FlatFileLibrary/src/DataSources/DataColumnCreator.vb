' Chooses the column class for a data source. Flat files get a delimited or fixed-position column
' according to their file type, and database sources get a plain DataColumn. Excel or any other
' source or file type yields Nothing. One overload builds the column from a name and the other
' from an XML definition, with the same choice of class in both.
Imports System.Xml.XPath

Namespace DataSources
Public NotInheritable Class DataColumnCreator

    ''' <summary>
    ''' The private constructor leaves only the shared factory methods usable.
    ''' </summary>
    Private Sub New()
        ' do nothing

    End Sub

    Public Shared Function Create(ByVal source As DataSource, ByVal name As String) As DataColumn

        Select Case source.SourceType
            Case SourceType.FlatFile

                Dim file As FlatFile = CType(source, FlatFile)

                Select Case file.FileType

                    Case EnumFileType.Delimited
                        Return New DataSources.FileColumn(file, name)
                    Case EnumFileType.Fixed
                        Return New DataSources.FixedPositionFileColumn(file, name)
                    Case Else
                        Return Nothing
                End Select

            Case SourceType.Database

                Return New DataSources.DataColumn(DirectCast(source, DataSources.DataSource), name)

            ' Excel sources fall through to the Nothing returned after the Select.
            Case SourceType.Excel

        End Select

        Return Nothing

    End Function

    Public Shared Function Create(ByVal source As DataSource, ByVal definition As IXPathNavigable) As DataColumn

        Select Case source.SourceType

            Case SourceType.FlatFile

                Dim file As FlatFile = CType(source, FlatFile)

                Select Case file.FileType
                    Case EnumFileType.Delimited

                        Return New FileColumn(file, definition)
                    Case EnumFileType.Fixed

                        Return New FixedPositionFileColumn(file, definition)

                    Case Else
                        Return Nothing
                End Select

            Case SourceType.Database


                Return New DataColumn(definition, source)

            ' As in the name overload, Excel sources get no column and the call returns Nothing.
            Case SourceType.Excel

        End Select

        Return Nothing

    End Function

End Class
End Namespace
