Namespace DataSources

    ''' <summary>
    ''' Column of the flat file.
    ''' </summary>
    Public Class FileColumn : Inherits DataColumn

        Private _file As FlatFile
        ''' <summary>
        ''' -1 is the single "no schema index" value. Negative inputs are folded into it by
        ''' IndexInSchema.
        ''' </summary>
        Private _index_in_schema As Integer = -1

        ''' <summary>
        ''' Create new FileColumn object based on xml definition
        ''' </summary>
        Public Sub New(ByVal file As FlatFile, ByVal definition As Xml.XPath.IXPathNavigable)
            MyBase.New(definition, file)
            Dim xn As Xml.XPath.XPathNavigator = definition.CreateNavigator
            If Not definition Is Nothing Then
                ' Index is parsed with the invariant culture.
                If Not String.IsNullOrEmpty(xn.GetAttribute("Index", "")) Then
                    Me.IndexInSchema = Convert.ToInt32(xn.GetAttribute("Index", ""), Globalization.CultureInfo.InvariantCulture)
                End If
                If Not String.IsNullOrEmpty(Me.Name) Then
                    ' A name containing a dot refers to a column of another file. That file is
                    ' looked up in the schema under the alias taken from the name, and Name is
                    ' reduced to its column part.
                    If Not Me.Name Like "*.*" Then
                        Me.File = file
                    Else
                        Me.File = file.Schema(DataSource.GetFileAlias(Me.Name))
                        Me.Name = DataColumn.GetColumnName(Me.Name)
                    End If
                Else
                    Me.File = file
                End If
                ' A column needs at least a Name or an Index.
                If Name Is Nothing AndAlso IndexInSchema = -1 Then
                    Throw New Xml.XmlException("Either Name or Index attribute should be provided in Column Node")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Create new FileColumn object with index for file with no header
        ''' </summary>
        Public Sub New(ByVal file As FlatFile, ByVal index As Integer)
            MyBase.New(file, index)
            Me.File = file
            Me.IndexInSchema = index
        End Sub 'New

        ''' <summary>
        ''' Gets the hash code of the full name
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            ' The hash follows FullName, so it changes whenever FullName does. Do not change it
            ' while the column is a key in a hashed collection.
            Return Me.FullName.GetHashCode
        End Function 'GetHashCode

        ''' <summary>
        ''' Create new FileColumn object with name for file with header
        ''' </summary>
        Public Sub New(ByVal file As FlatFile, ByVal name As String)
            ' The position is unknown here. SetIndexes resolves it from the header by name.
            MyBase.New(file, -1)
            Me.IndexInData = -1
            Me.File = file
            Me.Table = file
            Me.Name = name
        End Sub 'New

        ''' <summary>
        ''' Gets or sets the flat file object
        ''' </summary>
        Public Property File() As FlatFile
            Get
                Return Me._file
            End Get
            Set(ByVal value As FlatFile)
                ' Setting File also sets DataSource, keeping both on the same object.
                Me._file = value
                Me.DataSource = Me.File
            End Set
        End Property

        ''' <summary>
        ''' Index of the column in the format schema of the file
        ''' </summary>
        Public Property IndexInSchema() As Integer
            Get
                Return _index_in_schema
            End Get
            Set(ByVal value As Integer)
                ' Any negative value becomes -1, so callers test only for "< 0".
                If value < 0 Then
                    _index_in_schema = -1
                Else
                    _index_in_schema = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Sets index of the column in the row of the file
        ''' </summary>
        Public Function SetIndexes() As Boolean
            Dim c As GeneralChecker
            ' With no schema index, the position comes only from the header by name.
            If IndexInSchema < 0 Then
                IndexInData = DataSource.ColumnIndexInHeader(Name)
            ElseIf Me.File.HasHeader AndAlso Me.File.MatchHeader Then
                IndexInData = DataSource.ColumnIndexInHeader(Name)
                If IndexInData >= 0 Then
                    If IndexInSchema <> IndexInData Then
                        Throw New FormatTableException("Field " & FullName & " is in the wrong position - " & IndexInData & ", while it should be at - " & IndexInSchema & ".", DataSource)
                    End If
                End If
            Else
                ' Without header matching, the schema index is used as the data position.
                IndexInData = IndexInSchema
            End If
            ' A missing optional column is excluded rather than failing the load.
            If IndexInData < 0 Then
                If Me.OptionalColumn Then
                    Exclude = True
                Else
                    Throw New FormatTableException("Field """ & Name & """ was not found within header names in """ & DataSource.AliasName & """ file or index was not provided.")
                End If
            End If
            ' Checks are set up only after this column's IndexInData is settled.
            For Each c In Checks
                c.SetIndexes()
            Next
            Return True
        End Function 'SetIndexes

        ''' <summary>
        ''' Gets the full path of the file based on the path expression
        ''' </summary>
        Public Function GetFullPath(ByVal pathExpression As String) As String
            ' The path expression is evaluated against the schema with this column as context,
            ' then resolved by the file.
            Dim evf As New EvaluateActionExpression(Me)
            Return _file.GetFullPath(ReplaceExpression.Evaluate(pathExpression, DataSource.Schema, evf))
        End Function 'GetFullPath

        Public Overrides Function GetNode() As Xml.XmlNode
            Dim fn As Xml.XmlNode = MyBase.GetNode
            ' Index is written only when set, so a column without it reads back as -1.
            If IndexInSchema >= 0 Then
                CustomGeneralFunctions.XmlNodeAppendAttribute(fn, "Index", Me.IndexInSchema.ToString(Globalization.CultureInfo.CurrentCulture))
            End If
            Return fn
        End Function

        ''' <summary>
        ''' Gets the column type
        ''' </summary>
        Public Overrides ReadOnly Property ColumnType() As DataColumnType
            Get
                Return DataColumnType.File
            End Get
        End Property

        Public Overridable ReadOnly Property FileColumnType() As FileColumnType
            Get
                Return FileColumnType.Delimited
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' The name is preferred. The index text is used only for an unnamed file column with
            ' an index of 0 or above.
            If Not String.IsNullOrEmpty(Name) Then
                Return Name
            ElseIf Me.ColumnType = DataColumnType.File AndAlso IndexInSchema >= 0 Then
                Return "Column Index(" & IndexInSchema & ")"
            Else
                Return "Column does not have name or index."
            End If
        End Function

    End Class 'FileColumn
End Namespace
