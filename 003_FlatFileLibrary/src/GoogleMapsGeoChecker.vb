' Passes a row when its address, built by joining several columns with commas, is found by the
' GoogleGeo lookup with an accuracy of 8 or higher. The address columns come from one of two
' sources. They are either added with AddAddressColumn after the column-based constructor, or read
' as names from Column children of a definition, which Initiate resolves against the parent's data
' source. GetNode throws, so this rule cannot be written to XML or cloned through GetNode.
Imports System.Xml.XPath
''' <summary>
''' Validator that checks if the address is found by Google Geo and returns True if it is.
''' </summary>
Public Class GoogleMapsGeoChecker
    Inherits GeneralChecker
    Private _address_field_names As System.Collections.Generic.List(Of String)
    Private _address_fields As System.Collections.Generic.List(Of DataSources.TableColumn)

    Public Sub New(ByVal column As DataSources.DataColumn, ByVal parent As IDataRule)
        MyBase.New(column, parent)
        ' Columns added through AddAddressColumn are kept, as Initiate rebuilds the list only from
        ' names read from a definition.
        _address_fields = New System.Collections.Generic.List(Of DataSources.TableColumn)
    End Sub

    Public Sub New(ByVal definition As System.Xml.XPath.IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn)
        MyBase.New(column, parent)
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for GoogleMapsGeoChecker initialiser.", "definition")
        Dim n As XPathNavigator = definition.CreateNavigator
        ' Only the names are kept here; _address_fields stays unset until Initiate resolves them.
        _address_field_names = New System.Collections.Generic.List(Of String)
        Dim columns As XPathNodeIterator = n.Select("Column")
        Dim current As XPathNavigator
        For Each current In columns
            _address_field_names.Add(current.GetAttribute("Name", ""))
        Next
    End Sub

    ''' <summary>
    ''' Adds column with address for Google
    ''' </summary>
    ''' <param name="column">column</param>
    ''' <remarks></remarks>
    Public Sub AddAddressColumn(ByVal column As DataSources.TableColumn)
        _address_fields.Add(column)
    End Sub

    Overrides ReadOnly Property DataRuleMessage() As String
        Get
            Return "Address validation against Google Geo"
        End Get
    End Property

    ''' <summary>
    ''' Joins the row's values in the order the columns were added, so "A" and "B" give "A,B"; with
    ''' no columns the result is an empty string.
    ''' </summary>
    Private Function ConcatAddress(ByVal row As Integer) As String
        Dim result As String = ""
        Dim first As Boolean = True
        Dim field As DataSources.TableColumn
        For Each field In _address_fields
            If first Then
                first = False
            Else
                result += ","
            End If
            result += field(row)
        Next
        Return result
    End Function

    Overrides Function Evaluate(ByVal row As Integer) As Boolean
        Dim address As String
        address = ConcatAddress(row)
        ' A new lookup is made for every evaluated row.
        Dim google_reply As GoogleGeo = New GoogleGeo(address)
        ' Any status other than success fails the row, as does an accuracy below 8.
        If google_reply.StatusCode = KmlStatusCode.GoogleGeoSuccess Then
            If google_reply.Accuracy >= 8 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Friend Overrides Function GetNode() As System.Xml.XmlNode
        Throw New NotImplementedException("Google geo is not a part of the project due to licensing issue.")
    End Function

    Friend Overrides Sub Initiate()
        If _address_field_names Is Nothing Then Return
        _address_fields = New System.Collections.Generic.List(Of DataSources.TableColumn)
        Dim field As String
        For Each field In _address_field_names
            ' Each name must resolve to a TableColumn of the parent's data source, otherwise
            ' DirectCast throws InvalidCastException.
            _address_fields.Add(DirectCast(Parent.Column.DataSource.Column(field), DataSources.TableColumn))
        Next
    End Sub

    Overrides ReadOnly Property RuleName() As String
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
