' Represents a table column that holds a name, format, required flag, comment and a collection of
' validation checks. A column is built from a table by index or by name, or from an XML definition
' element. In that element, a Comment child becomes the comment and each other child becomes a
' rule through GeneralChecker.Create. GetNode writes the same shape back as a Column element.
' RunChecks raises Validating, runs each check in order with a shared wait handle, then raises
' Validated with whether they all finished without throwing. Equality compares the owning table by
' reference and full names ignoring case, and Order uses it to find the column's position.
Imports System.Xml.XPath

Partial Public Class DataColumn
    Inherits TableColumn
    Implements Xml.IHasXmlNode


#Region " --- Fields & Constructors --- "

    ''' <summary>
    ''' The XmlElement attribute only affects XML serialization; GetNode writes the comment itself
    ''' as a separate Comment child element.
    ''' </summary>
    <Xml.Serialization.XmlElement("Comment")> Private _comment As String
    Private _data_source As DataTable
    ''' <summary>
    ''' Minus one means no schema index; the IndexInSchema setter turns any negative value into -1,
    ''' and GetNode then omits the Index attribute.
    ''' </summary>
    Private _index_in_schema As Integer = -1
    Private _index_in_data As Integer
    Private _format As String

    Public Sub New(ByVal dataSource As DataTable, ByVal index As Integer)
        'Columns from table when class DataColumn used.
        MyBase.New(dataSource, index)
        _data_source = dataSource
        ' An empty AND collection is created only when none exists yet, so RunChecks, GetNode and
        ' InitiateInRules can always enumerate Checks.
        If Checks Is Nothing Then Checks = New AndChecksCollection(Me)
    End Sub

    Public Sub New(ByVal dataSource As DataTable, ByVal name As String)
        'Columns from file when class DataColumn used.
        MyBase.New(dataSource, name)
        _data_source = dataSource
        If Checks Is Nothing Then Checks = New AndChecksCollection(Me)
    End Sub

    Friend Sub New(ByVal definition As IXPathNavigable, ByVal file As DataTable)
        ' The base gets -1 as its index because the definition carries no position; the name comes
        ' from the Name attribute below.
        MyBase.New(file, -1)
        If definition Is Nothing Then _
           Throw New ArgumentException("Definition is not provided for DataColumn initialiser.", "definition")
        _data_source = file
        If Checks Is Nothing Then Checks = New AndChecksCollection(Me)

        Dim nav As XPathNavigator = definition.CreateNavigator()
        If definition Is Nothing Then Return
        ' A missing or empty Name attribute keeps whatever name the base constructor left.
        If Not String.IsNullOrEmpty(nav.GetAttribute("Name", "")) Then Name = nav.GetAttribute("Name", "")
        ' XPathNavigator.GetAttribute returns an empty string when the attribute is absent, and
        ' GetNode skips an empty Format, so the column round-trips.
        Format = nav.GetAttribute("Format", "")
        Dim sRequired As String = nav.GetAttribute("Required", "")
        ' An absent Required attribute leaves the flag as it was; a value Boolean.TryParse
        ' rejects, such as "yes", raises XmlException, while "TRUE" or "false" are accepted.
        If Not String.IsNullOrEmpty(sRequired) AndAlso Not Boolean.TryParse(sRequired, Required) Then _
            Throw New System.Xml.XmlException("Required attribute in Column element must have value of either False are True.")
        ' Children are read in document order, which is the order GetNode writes the checks, so
        ' rule order survives a save and reload.
        If nav.MoveToFirstChild Then
            Do
                Select Case nav.Name
                    Case "Comment"
                        Comment = nav.Value
                    Case Else
                        Try
                            ' Only an XmlException is rewrapped with the column's full name; other
                            ' exceptions from rule creation propagate unchanged.
                            AddRule(GeneralChecker.Create(nav, Checks, Me))
                        Catch ex As System.Xml.XmlException
                            Throw New System.Xml.XmlException( _
                                "Failed to process data rule node within column " & _
                                FullName & " definition.", ex)
                        End Try
                End Select
            Loop While nav.MoveToNext
        End If
    End Sub

    Public Overridable Sub Initiate()
    End Sub

#End Region

#Region " --- Public Functions --- "

    ''' <summary>
    ''' Counts from zero through DataSource.AllColumns until the = operator matches; an unnamed
    ''' column never matches itself, so it gets -1.
    ''' </summary>
    Public ReadOnly Property Order() As Integer
        Get
            Dim nr As Integer = 0
            For Each col As DataColumn In DataSource.AllColumns
                If col = Me Then Return nr
                nr += 1
            Next
            Return -1
        End Get
    End Property

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        If TypeOf obj Is TableColumn Then
            Return Me = CType(obj, DataColumn)
        End If
        Return MyBase.Equals(obj)
    End Function


    Public Property IndexInData() As Integer
        Get
            Return _index_in_data
        End Get
        Set(ByVal index_in_data As Integer)
            ' Any negative value is stored as -1, e.g. setting -5 reads back as -1.
            If index_in_data < 0 Then
                _index_in_data = -1
            Else
                _index_in_data = index_in_data
            End If
        End Set
    End Property

    Public Property IndexInSchema() As Integer
        Get
            Return _index_in_schema
        End Get
        Set(ByVal index_in_schema As Integer)
            If index_in_schema < 0 Then
                _index_in_schema = -1
            Else
                _index_in_schema = index_in_schema
            End If
        End Set
    End Property

    Public Sub RunChecks(ByVal wait As Threading.AutoResetEvent)
        OnValidating(New EventArgs)
        Dim check As GeneralChecker
        ' Stays False if any check throws; the Finally block still raises Validated with False,
        ' and the exception then propagates to the caller.
        Dim success As Boolean = False
        Try
            For Each check In Checks
                check.RunChecks(wait)
            Next
            success = True
        Finally
            OnValidated(New ColumnValidatedEventArgs(success))
        End Try
    End Sub

    Public Shared Operator <>(ByVal col1 As DataColumn, ByVal col2 As DataColumn) As Boolean
        Return Not col1 = col2
    End Operator

    ''' <summary>
    ''' Equal only when both columns share the same DataTable instance, both names are non-empty,
    ''' and full names match ignoring case, e.g. "Orders.[Id]" and "orders.[ID]".
    ''' </summary>
    Public Shared Operator =(ByVal col1 As DataColumn, ByVal col2 As DataColumn) As Boolean
        Dim result As Boolean = (col1.DataSource Is col2.DataSource) AndAlso _
          (Not String.IsNullOrEmpty(col1.Name) AndAlso Not String.IsNullOrEmpty(col2.Name)) AndAlso _
          (UCase(col1.FullName) = UCase(col2.FullName))

        Return result
    End Operator

    Public Overrides Function GetHashCode() As Integer
        Return MyBase.GetHashCode()
    End Function

    Public Overridable Function GetNode() As System.Xml.XmlNode Implements Xml.IHasXmlNode.GetNode
        Dim node As System.Xml.XmlNode
        node = Document.CreateNode(System.Xml.XmlNodeType.Element, "mstns", "Column", "")
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Name", Name)
        If Not String.IsNullOrEmpty(Format) Then _
           CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Format", Format)
        ' Index is written only for a non-negative schema index, formatted with the current
        ' culture.
        If IndexInSchema >= 0 Then _
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Index", IndexInSchema.ToString(System.Globalization.CultureInfo.CurrentCulture))
        If Not String.IsNullOrEmpty(_comment) Then
            Dim commentNode = Document.CreateNode(Xml.XmlNodeType.Element, "", "Comment", "")
            ' Written as text, so markup is escaped, and loading reads the Comment back as
            ' text.
            commentNode.InnerText = _comment
            node.AppendChild(commentNode)
        End If
        ' Required is written only when True, so an unflagged column produces no Required
        ' attribute.
        If Required Then CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Required", "True")
        Dim check As GeneralChecker
        ' Each check serialises itself, appended in collection order.
        For Each check In Checks
            node.AppendChild(check.GetNode())
        Next
        Return node
    End Function

#Region " --- Properties --- "

    Public Property Comment() As String
        Get
            Return _comment
        End Get
        Set(ByVal comment As String)
            _comment = comment
        End Set
    End Property


    Friend ReadOnly Property Document() As Xml.XmlDocument
        Get
            If DataSource IsNot Nothing Then Return DataSource.Document
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Returns the text after the first dot with square brackets removed: "Orders.[Id]" has length
    ''' 11 and its dot at 7, so Right keeps "[Id]", giving "Id"; "a.b.c" gives "b.c".
    ''' </summary>
    Public Shared Function GetColumnName(ByVal fullColumnName As String) As String
        ' Nothing, or a name without a dot, is returned unchanged.
        If fullColumnName IsNot Nothing AndAlso fullColumnName Like "*.*" Then
            Dim result As String = Right(fullColumnName, Len(fullColumnName) - _
              InStr(fullColumnName, ".", CompareMethod.Binary))
            result = Replace(result, "[", "")
            result = Replace(result, "]", "")
            Return result
        End If
        Return fullColumnName
    End Function

    Public Property DataSource() As DataTable
        Get
            Return _data_source
        End Get
        Set(ByVal dataSource As DataTable)
            _data_source = dataSource
        End Set
    End Property

    Public Property Format() As String
        Get
            Return _format
        End Get
        Set(ByVal format As String)
            _format = format
        End Set
    End Property

    Public Property Checks() As AndChecksCollection
        Get
            Return _checks
        End Get
        Set(ByVal checksGroup As AndChecksCollection)
            _checks = checksGroup
        End Set
    End Property

    Public Sub InitiateInRules()
        Dim check As GeneralChecker
        For Each check In _checks
            ' Each check sets up the columns it refers to through its own InitiateMyColumns.
            check.InitiateMyColumns()
        Next check
    End Sub

    Public Overridable ReadOnly Property ColumnType() As FileColumnType
        Get
            Return FileColumnType.Delimited
        End Get
    End Property

#End Region

#End Region

    Public Overrides Function ToString() As String
        If Not String.IsNullOrEmpty(Name) Then Return Name
        ' The index fallback applies only to delimited columns with a schema index, e.g. "Column
        ' Index(3)".
        If ColumnType = FileColumnType.Delimited AndAlso IndexInSchema >= 0 Then Return "Column Index(" & IndexInSchema & ")"
        Return "Column does not have name or index."
    End Function
End Class
