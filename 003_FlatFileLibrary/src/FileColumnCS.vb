' Binds a schema column definition to a position in a flat file's records. A column is built from
' an XML node, an index or a name, and the File property keeps the owning FlatFile and the
' inherited DataSource pointing at the same file. Initiate registers the column with its file for
' loading, and SetIndexes then resolves its data position and those of its checks. Two small event
' argument classes carry a boolean validation result.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Globalization

Public Class ColumnValidatedEventArgs
  Inherits EventArgs
  Private _result As Boolean

  Sub New(ByVal result As Boolean)
    _result = result
  End Sub

  Public Property Result() As Boolean
    Get
      Return _result
    End Get
    Set(ByVal value As Boolean)
      _result = value
    End Set
  End Property
End Class

Public Class FileValidatedEventArgs
  Inherits EventArgs
  Private _result As Boolean

  Sub New(ByVal result As Boolean)
    _result = result
  End Sub

  Public Property Result() As Boolean
    Get
      Return _result
    End Get
    Set(ByVal value As Boolean)
      _result = value
    End Set
  End Property
End Class

Public Class FileColumn
  Inherits DataColumn
  Private _file As FlatFile

#If Not Mono Then
  Public Sub New(ByVal definition As IXPathNavigable, ByVal file As FlatFile)
    MyBase.New(definition, file)
    Dim fldNode As XPathNavigator = definition.CreateNavigator()

    If definition Is Nothing Then
      Return
    End If

    ' The Index attribute is parsed with the invariant culture, so the schema position does not
    ' depend on the machine's locale.
    If Not String.IsNullOrEmpty(fldNode.GetAttribute("Index", "")) Then
      IndexInSchema = Convert.ToInt32(fldNode.GetAttribute("Index", ""), CultureInfo.InvariantCulture)
    End If

    If Not String.IsNullOrEmpty(Me.Name) Then
      ' A dotted name is treated as alias-qualified: the alias picks another file from the schema
      ' and the rest becomes the column name.
      If Not Me.Name Like "*.*" Then
        Me.File = file
      Else
        Me.File = DirectCast(file.Schema.Item(DataTable.GetFileAlias(Me.Name)), FlatFile)
        Me.Name = DataColumn.GetColumnName(Me.Name)
      End If
    Else
      Me.File = file
    End If

    If Me.Name Is Nothing AndAlso Me.IndexInSchema = -1 Then
      Throw New XmlException("Either Name or Index attribute should be provided in Column Node")
    End If
  End Sub

  Public Overrides Sub Initiate()
    Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceInfo, _
      String.Concat("Initiating File Column - ", Me.FullName), "Info")
    ' An existing load entry with this name is replaced rather than added again, keeping one entry
    ' per name.
    If Not Me.File.ColumnForLoadExists(Me.Name) Then
      _file.AddColumnToLoad(Me)
    Else
      _file.ColumnToLoad(Me.Name) = Me
    End If

  End Sub
#End If

  Public Sub New(ByVal file As FlatFile, ByVal index As Integer)
    MyBase.New(file, index)

    Me.File = file
    Me.IndexInSchema = index
  End Sub

  Public Overrides Function GetHashCode() As Integer
    Return Me.FullName.GetHashCode()
  End Function

#If Not Mono Then
  Public Sub New(ByVal file As FlatFile, ByVal name As String)
    MyBase.New(file, -1)

    Me.File = file
    Me.Checks = New AndChecksCollection(Me)
    Me.Table = file
    Me.Name = name
  End Sub
#End If

  Public Property File() As FlatFile
    Get
      Return _file
    End Get
    Set(ByVal value As FlatFile)
      _file = value
      DataSource = Me.File
    End Set
  End Property

  Public Function SetIndexes() As Boolean
    If Me.IndexInSchema >= 0 Then
      ' Without a header, or with header matching off, the schema position is used as the data
      ' position as is.
      If Not Me.File.HasHeader OrElse Not Me.File.MatchHeader Then
        Me.IndexInData = Me.IndexInSchema
      Else
        ' With a matched header the name lookup must agree with the schema index; for example,
        ' schema index 2 with the name found at header position 3 throws a wrong-position error.
        Me.IndexInData = Me.DataSource.ColumnIndex(Me.Name)

        If Me.IndexInData >= 0 Then
          If Me.IndexInSchema = Me.IndexInData Then
            ' OK
          Else
            Throw New FormatTableException(String.Concat( _
            "Field ", Me.FullName, " is in the wrong position - ", CStr(Me.IndexInData), ", while it should be at - ", _
            CStr(Me.IndexInSchema), "."), Me.DataSource)
          End If
        Else
          Throw New FormatTableException(String.Concat( _
        "Field ", Me.Name, " was not found within header names in ", Me.DataSource.AliasName, "."))
        End If

      End If
    Else
      ' With no schema index the name alone decides the position, and a negative result from the
      ' lookup is rejected just below.
      Me.IndexInData = Me.DataSource.ColumnIndex(Me.Name)
    End If

    If Me.IndexInData < 0 Then
      Throw New FormatTableException(String.Concat( _
        "Field """, Me.Name, """ was not found within header names in """, Me.DataSource.AliasName, """ file or index was not provided."))
    End If

    Dim check As GeneralChecker
    ' The first check that fails to set its indexes is logged and makes the method return False.
    For Each check In Me.Checks
      If Not check.SetIndexes() Then
        GlobalErr.logger.LogError(String.Concat("Index is not set for column in checks for column ", Me.FullName, "."), "Column.SetIndexes")
        Return False
      End If
    Next
    Return True
  End Function

  Public Function GetFullPath(ByVal pathExpression As String) As String
    ' The path expression is evaluated against the schema in this column's context before the file
    ' expands the result to a full path.
    Dim evaluator As New EvaluateActionExpression(Me)
    Return _file.GetFullPath(ReplaceExpression.Evaluate(pathExpression, Me.DataSource.Schema, evaluator))
  End Function
End Class
