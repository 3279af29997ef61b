' Refers to a data column directly or by a name, index or XML definition, and resolves the
' reference lazily against the data source of a parent data rule. Constructors only record what
' they are given. The Column accessor calls Initiate on first use to look the name up, so a parent
' must be set before the column is needed. Once the column is resolved, Cell and EqualValues read
' row values and compare them with the comparer chosen at construction. Equality, hashing and the
' operators all compare the upper-cased Name, so two references match when their names differ only
' in case.
Imports FlatFileLibrary.DataSources
Imports System.Xml
Imports System.Xml.XPath
Imports System.StringComparer
Imports System.Globalization

Friend Class ColumnOrName

    Private Sub New()

        ' The default comparer uses the invariant culture and is case-sensitive. The XML
        ' constructor does not chain here and sets its own comparer instead.
        _comparer = StringComparer.Create(CultureInfo.InvariantCulture, False)

    End Sub

    Sub New(ByVal column As DataColumn)

        Me.New()

        _column = column

    End Sub

    Sub New(ByVal column As DataColumn, ByVal parent As IDataRule)

        Me.New(column)

        _parent = parent

    End Sub

    Sub New(ByVal name As String, ByVal parent As IDataRule)

        Me.New()

        _name = name

        _parent = parent

    End Sub

    Sub New(ByVal index As Integer, ByVal parent As IDataRule)

        Me.New()

        ' Zero is accepted and only negative indexes are rejected, because -1 marks "no index".
        If index < 0 Then Throw New ArgumentException("Index should be greater then zero")

        _index = index

        _parent = parent

    End Sub

    Sub New(ByVal definition As IXPathNavigable, ByVal parent As IDataRule)

        If definition Is Nothing Then

            Throw New ArgumentException("Definition is not provided for ColumnOrName initialiser.", "definition")

        End If

        Dim navigator As XPathNavigator = definition.CreateNavigator

        _name = navigator.GetAttribute("Name", "")

        Dim indexString As String = navigator.GetAttribute("Index", "")

        Dim indexValue As Integer

        ' An absent or non-numeric Index attribute leaves _index at -1.
        If Integer.TryParse(indexString, indexValue) Then _index = indexValue

        _parent = parent

        If String.IsNullOrEmpty(_name) AndAlso _index < 0 Then

            Throw New XmlException("Either Name or Index Attribute should be provided in Column node of the Compare rule")

        End If

        ' Only the exact text "True" turns on case-insensitive comparison.
        Dim ignoreCase As Boolean = navigator.GetAttribute("IgnoreCase", "") = "True"

        Dim anyValue As String = Nothing

        Dim nullValue As String = Nothing

        ' MoveToAttribute moves the navigator onto the attribute, so MoveToParent returns it to
        ' the element before the value is read. An absent attribute leaves the value as Nothing,
        ' which keeps "not given" apart from an empty attribute.
        If navigator.MoveToAttribute("AnyValue", "") Then

            navigator.MoveToParent()

            anyValue = navigator.GetAttribute("AnyValue", "")

        End If

        If navigator.MoveToAttribute("NullValue", "") Then

            navigator.MoveToParent()

            nullValue = navigator.GetAttribute("NullValue", "")

        End If

        _comparer = New MyComparer(anyValue, nullValue, ignoreCase)

    End Sub


    Friend ReadOnly Property Parent() As FlatFileLibrary.IDataRule
        Get
            Return Me._parent
        End Get
    End Property

#Region "Private variables"

    Dim _column As DataColumn

    Dim _name As String

    Dim _index As Integer = -1

    Dim _parent As IDataRule

#End Region

#Region "Properties"

    Private ReadOnly Property DataSource() As DataSources.DataSource
        Get
            If Not _parent Is Nothing Then

                Return _parent.Column.DataSource

            End If

            Return Nothing

        End Get
    End Property

#End Region

#Region "Mathods"

#Region "Initiators"

    Friend Sub Initiate()

        If Not _parent Is Nothing AndAlso _column Is Nothing Then

            ' A name such as "A.Col" is split into a file alias and a column name and looked up in
            ' the schema of that alias. A plain name is looked up in the parent's own data source.
            If _name Like "*.*" Then

                Dim alias_name As String = DataSources.DataSource.GetFileAlias(_name)

                Dim column_name As String = DataColumn.GetColumnName(_name)

                _column = DataSource.Schema(alias_name).Column(column_name)

            Else

                _column = DataSource.Column(_name)

            End If

            If _column Is Nothing Then Throw New FlatFileLibrary.DataSources.ColumnNameException("Column name is wrong: " & Name)

        ElseIf _column Is Nothing Then

            Throw New System.NotImplementedException("Parent data rule should be defined to initiate column.")

        End If

    End Sub

#End Region

#Region "Accessors"

    Friend ReadOnly Property Column() As DataSources.DataColumn
        Get
            If _column Is Nothing Then

                Me.Initiate()

            End If

            Return _column

        End Get
    End Property

    Default Friend ReadOnly Property Cell(ByVal row As Integer) As String
        Get
            ' Reads _column directly without resolving it, so Column or Initiate must have run
            ' first.
            Return _column(row)
        End Get
    End Property

    Friend ReadOnly Property Name() As String
        Get
            If _column Is Nothing Then

                Return _name

            End If

            ' When the column's source has a different alias from the parent's, the full name is
            ' returned so the reference stays unambiguous. Otherwise the short name is returned.
            If Not _parent Is Nothing AndAlso Not _parent.Column.DataSource.SameAliasWith(_column.DataSource) Then

                Return _column.FullName

            End If

            Return _column.Name

        End Get
    End Property

#End Region

#Region "Comparer"

    Private _comparer As StringComparer

    Function EqualValues(ByVal row1 As Integer, ByVal row2 As Integer) As Boolean

        ' Also reads _column directly. The comparer returns 0 when the two row values count as
        ' equal.
        Return _comparer.Compare(_column(row1), _column(row2)) = 0

    End Function

#End Region

#Region "Compare opperators"

    ''' <summary>
    ''' obj may be a DataColumn or a ColumnOrName; anything else is not equal. Names are compared ignoring case.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim otherColumn As DataColumn = TryCast(obj, DataColumn)
        If otherColumn IsNot Nothing Then Return Me = otherColumn
        Dim otherName As ColumnOrName = TryCast(obj, ColumnOrName)
        If otherName IsNot Nothing Then Return Me = otherName
        Return False
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' The upper-cased name matches the case-insensitive Equals and operators, so references
        ' that compare equal also hash alike.
        Return UCase(Me.Name).GetHashCode
    End Function

    ''' <summary>
    ''' val1 must not be Nothing. Name may resolve to a full name, so a qualified and an unqualified
    ''' reference to the same column can differ here.
    ''' </summary>
    Shared Operator =(ByVal val1 As ColumnOrName, ByVal val2 As DataColumn) As Boolean

        Return UCase(val1.Name) = UCase(val2.Name)

    End Operator

    Shared Operator <>(ByVal val1 As ColumnOrName, ByVal val2 As DataColumn) As Boolean

        Return UCase(val1.Name) <> UCase(val2.Name)

    End Operator

    Shared Operator =(ByVal val1 As ColumnOrName, ByVal val2 As ColumnOrName) As Boolean

        Return UCase(val1.Name) = UCase(val2.Name)

    End Operator

    Shared Operator <>(ByVal val1 As ColumnOrName, ByVal val2 As ColumnOrName) As Boolean

        Return UCase(val1.Name) <> UCase(val2.Name)

    End Operator

#End Region

#End Region

End Class
