Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' This class creates address validation rule against Google Geo service.
''' </summary>
''' <remarks>
''' <b>Not a part of FlatFile project and not for general use</b>
''' </remarks>
Public Class GoogleMapsGeoChecker
    Inherits GeneralChecker
    ''' <summary>
    ''' Default constuctor
    ''' </summary>
    ''' <param name="column">The column in which rule applies to</param>
    ''' <param name="parent">The parent class in which GeneralChecker should present.</param>
    ''' <remarks>This constructor is used to create the address validation rule. The rule is created by constuctor and then AddAddressColumn method is usually called to add address columns from the same table.</remarks>
    Public Sub New(ByVal column As DataColumn, ByVal parent As IDataRule)
        MyBase.New(column, parent)
        _address_fields = New List(Of TableColumn)
    End Sub

    Public Sub New(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataColumn)
        MyBase.New(column, parent)
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for GoogleMapsGeoChecker initialiser.", "definition")

        Dim nav As XPathNavigator = definition.CreateNavigator

        _address_field_names = New List(Of String)
        Dim l As XPathNodeIterator = nav.Select("Column")

        For Each clmn As XPathNavigator In l
            _address_field_names.Add(clmn.GetAttribute("Name", ""))
        Next

    End Sub
    Public Overrides Function Clone() As Object
        ' MemberwiseClone gives a shallow copy, so the clone shares both address lists with the
        ' original. Only the Where gets its own copy, bound to the clone.
        Dim gmaps As GeneralChecker = DirectCast(Me.MemberwiseClone, GeneralChecker)
        gmaps.Where = WhereClone(gmaps)

        Return gmaps
    End Function

    Private _address_field_names As List(Of String)

    Private _address_fields As List(Of TableColumn)

    Public Sub AddAddressColumn(ByVal column As TableColumn)
        _address_fields.Add(column)
    End Sub

    Public Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Return "Address validation against Google Geo"
        End Get
    End Property
    ''' <summary>
    ''' Function adds all fields of this rule and returns the complete address as text
    ''' </summary>
    ''' <param name="row">The row of the data source</param>
    ''' <returns>Returns the concatenated address</returns>
    Private Function ConcatAddress(ByVal row As Integer) As String
        Dim address As String = ""

        Dim first As Boolean = True
        For Each fld As TableColumn In _address_fields
            If first Then
                first = False
            Else
                address &= ","
            End If
            ' Cells are joined with a comma and no space. For example, "Main St", "Springfield"
            ' and "IL" give "Main St,Springfield,IL", and an empty field list gives "".
            address &= fld(row)
        Next

        Return address
    End Function
    ''' <summary>
    ''' Evaluates the row using this rule.
    ''' </summary>
    ''' <param name="row">Row to be evaluted</param>
    ''' <returns>Returns true on success, false otherwize</returns>
    Public Overrides Function Evaluate(ByVal row As Integer) As Boolean
        Dim add_str As String = ConcatAddress(row)
        Dim ggeo As New FlatFileLibrary.GoogleGeo(add_str)
        If ggeo.StatusCode = KmlStatusCode.GoogleGeoSuccess Then
            ' A row passes only when the lookup succeeds and its accuracy is at least 8. Any other
            ' status fails the row.
            If CInt(ggeo.Accuracy) >= 8 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Friend Overrides Function GetNode() As System.Xml.XmlNode
        ' Because this always throws, the base Clone, which rebuilds from XML, cannot be used for
        ' this rule. Clone is overridden for that reason.
        Throw New NotImplementedException("Google geo is not a part of the project due to licensing issue.")
    End Function

    Public Overrides Sub RunChecks(ByVal wait As System.Threading.AutoResetEvent)
        ' The base method runs Initiate, which resolves the address columns before Evaluate reads
        ' them.
        MyBase.RunChecks(wait)
        Evaluate()
    End Sub

    ''' <summary>
    ''' Column names read from XML are resolved only here, against the parent's data source, so
    ''' Parent and its column must be set before checks run.
    ''' </summary>
    Friend Overrides Sub Initiate()
        If _address_field_names Is Nothing Then Return
        _address_fields = New List(Of TableColumn)
        For Each col As String In _address_field_names
            _address_fields.Add(DirectCast(Parent.Column.DataSource.Column(col), TableColumn))
        Next

    End Sub

    Public Overrides ReadOnly Property RuleName() As String
        Get
            Return "GoogleGeo"
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As DataRuleType
        Get
            Return DataRuleType.GoogleGeo
        End Get
    End Property
End Class
