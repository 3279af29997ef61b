' Factory that builds the right FlatFile subclass, either DelimitedFile or FixedPositionFile. It
' works from one of three inputs: an existing source, an XML definition node, or an explicit path
' and type. The source and explicit-type overloads return Nothing for unsupported types. The XML
' overload throws when the definition is missing.
#Region "Imports"
Imports System.Xml
Imports System.Xml.XPath
#End Region ' Imports section

Namespace DataSources

    Public NotInheritable Class FlatFileCreator
        Private Sub New()
        End Sub

#Region "Create functions"

        ' Create FlatFile based on type of the file defined in other file.
        Public Shared Function Create(ByVal source As DataSource, ByVal schema As FlatFileSchema) As FlatFile
            ' FlatFileTypeIdentifier returns None for any other source type, which leads to
            ' Nothing here.
            Select Case FlatFileTypeIdentifier.IdentifyType(source)
                Case EnumFileType.Delimited
                    With DirectCast(source, DelimitedFile)
                        ' The new delimited file copies the source's path, alias, delimiter and
                        ' qualifier but takes the given schema.
                        Return New DelimitedFile(.Path, .AliasName, schema, .Delimiter, .Qualifier)
                    End With

                Case EnumFileType.Fixed
                    With DirectCast(source, FlatFile)
                        Return New FixedPositionFile(.Path, schema, .AliasName)
                    End With

                Case Else
                    Return Nothing
            End Select
        End Function

        ' Create FlatFile based on definition Xml Node.
        Public Shared Function Create(ByVal definition As IXPathNavigable, ByVal schema As FlatFileSchema) As FlatFile
            'Check for XPathNavigator because it is used to get attributes of a file from XML.
            If definition Is Nothing Then
                ' A Nothing definition is rejected up front, before any navigator is created.
                Throw New ArgumentException("Definition is not provided for FlatFile Create function.", "definition")
            Else
                Dim nav As XPathNavigator
                nav = definition.CreateNavigator()

                Dim fileTypeStr As String = Nothing
                Dim fileType As EnumFileType

                ' Check the Type attribute.
                If String.IsNullOrEmpty(nav.GetAttribute("Type", "")) = False Then
                    fileTypeStr = nav.GetAttribute("Type", "")
                    ' Only the exact text "Fixed" selects fixed-position. A missing attribute,
                    ' "fixed" or any other value all give a delimited file.
                    If fileTypeStr <> "Fixed" Then
                        fileType = EnumFileType.Delimited
                    Else
                        fileType = EnumFileType.Fixed
                    End If
                Else
                    fileType = EnumFileType.Delimited
                End If

                Select Case fileType
                    Case EnumFileType.Delimited
                        Return New DelimitedFile(definition, schema)
                    Case EnumFileType.Fixed
                        Return New FixedPositionFile(definition, schema)
                    Case Else
                        Throw New NotSupportedException()
                End Select
            End If
        End Function

        ' Create FlatFile based on constructor parameters.
        ' It is used in GUI.
        Public Shared Function Create(ByVal filePath As String, ByVal fileType As EnumFileType, _
        ByVal fileAlias As String, ByVal files As FlatFileSchema) As FlatFile
            ' Unlike the XML overload, an unsupported type here returns Nothing rather than
            ' throwing.
            Select Case fileType
                Case EnumFileType.Delimited
                    Return New DelimitedFile(filePath, fileAlias, files)

                Case EnumFileType.Fixed
                    Return New FixedPositionFile(filePath, files, fileAlias)

                Case Else
                    Return Nothing
            End Select
        End Function

#End Region ' Create function

    End Class

End Namespace
