Imports System.Xml.XPath
Imports System.Xml
Imports System.Data.OleDb
Imports FlatFileLibrary.DataSources

''' <summary> Mapping class to map source column and target table column. </summary>
''' <seealso cref="FlatFileLibrary.FieldMappingCollection"></seealso>
Public Class FieldMapping
    Friend Property IndexInFile() As Integer = -1

#Region " Intiation of this class "
    ''' <summary> Map source column object with Database target column. </summary>
    ''' <param name="column"></param>
    ''' <param name="dbColumn">        Name of the column in a Database/Target File. </param>
    ''' <param name="type">            OleDbType for target column. Need for saving. </param>
    Public Sub New(ByVal column As _
                DataSources.DataColumn, ByVal dbColumn As String, ByVal type As OleDbType)

        Me.SourceColumn = column
        Me.DbColumnName = dbColumn
        Me.FieldType = type
        ' -1 means no size. Only positive sizes are applied to parameters or written back to
        ' XML.
        Me.FieldSize = -1
    End Sub

    ''' <summary> Initiate FieldMapping object that maps source column to database column. </summary>
    ''' <param name="column">          The column to be mapped to the database table. </param>
    ''' <param name="dbColumn">        Name of the column in a Database/Target File. </param>
    ''' <param name="Type">            OleDB data type for this column. </param>
    ''' <param name="size">            Field size. </param>
    Public Sub New(ByVal column As DataSources.DataColumn, ByVal dbColumn As String, ByVal Type As OleDbType, ByVal size As Integer)
        Me.New(column, dbColumn, Type)
        Me.FieldSize = size
    End Sub

    ''' <summary> Initiate FieldMapping object from the definition given. </summary>
    ''' <param name="defintion"> XPath Navigator def for the fieldmapping. </param>
    Friend Sub New(ByVal defintion As IXPathNavigable)
        Dim val As String
        Dim typeName As String
        Dim nav As XPathNavigator
        nav = defintion.CreateNavigator
        Me._DbColumnName = nav.GetAttribute("DbColumn", "")
        Me._source_column_name = nav.GetAttribute("Column", "")

        typeName = nav.GetAttribute("OleDbType", "")
        If Not String.IsNullOrEmpty(typeName) Then
            ' The type name is matched ignoring case. An unknown name makes Enum.Parse throw.
            Me.FieldType = CType([Enum].Parse(GetType(Data.OleDb.OleDbType), typeName, True), OleDbType)
        Else
            ' When the type is missing, FieldType keeps the enum's default value.
            Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "OleDb type was not provided.")
        End If

        val = nav.GetAttribute("Size", "")
        If Not String.IsNullOrEmpty(val) Then
            ' FieldSize is a property passed ByRef, so the parsed value is copied back. On
            ' failure TryParse writes 0, which is treated the same as no size.
            If Integer.TryParse(val, FieldSize) = False Then
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to parse the field size as an integer. Value = " + val)
            End If
        Else
            Me.FieldSize = -1
        End If
    End Sub
#End Region
    ''' <summary> Access to the source DataColumn. </summary>
    ''' <value> Source DataColumn object. </value>
    ''' <returns> Source Data Column object. </returns>
    Friend Property SourceColumn() As DataSources.DataColumn

    ''' <summary> Name of the column that represents field in database. </summary>
    ''' <returns>aka destination column from a source file.</returns>
    Public Property DbColumnName() As String

    ''' <summary> OleDbType of the Target Column. Need for saving.</summary>
    ''' <value> Field Type for OleDbColumn</value>
    ''' <returns> Field Type for OleDbColumn</returns>
    Public Property FieldType() As OleDbType

    Public Property FieldSize() As Integer

    ''' <summary> Takes in a list of string (Record) and returns according to this Mapping. </summary>
    ''' <param name="record"> String array to extract Value from. </param>
    ''' <returns> Converted corresponding value according to this Mapping. </returns>
    Public Function Value(ByVal record As IList(Of String)) As Object
        ' Initiate must have run first, because the value is found through the bound column's
        ' IndexInData.
        Dim strvalue As String = record(SourceColumn.IndexInData)

        Select Case FieldType
            ' Parse failures, including empty text, throw rather than giving NULL. SmallInt
            ' values are parsed as Integer, so Int16 range is not checked here.
            Case OleDbType.Integer, OleDbType.SmallInt
                Return Integer.Parse(strvalue)
            Case OleDbType.Char, OleDbType.VarChar
                Return strvalue
            Case OleDbType.Date
                Return Date.ParseExact(strvalue, SourceColumn.Format, System.Globalization.CultureInfo.InvariantCulture)
            Case OleDbType.DBTimeStamp
                ' Timestamps always use a fixed 14-digit pattern, whatever the column's
                ' Format.
                Return Date.ParseExact(strvalue, "yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture)
            Case OleDbType.Decimal, OleDbType.Numeric
                Return Decimal.Parse(strvalue)
            Case Else
                ' Other types pass the raw text and leave conversion to the provider.
                Return strvalue
        End Select
    End Function

    Public Sub Initiate(ByVal source As DataSource)
        SourceColumn = source.Column(SourceColumnName)
    End Sub
    Public Property SourceColumnName As String
        Get
            ' Before Initiate this returns the name from the definition. Afterwards it returns
            ' the bound column's name.
            If SourceColumn Is Nothing Then
                Return _source_column_name
            Else
                Return SourceColumn.Name
            End If
        End Get
        Set(value As String)
            _source_column_name = value
        End Set
    End Property
    ''' <summary> The value from the Definition of the source document, which is not
    ''' populated until the Initiate functions called. </summary>
    Private _source_column_name As String

    Friend Function GetNode(ByVal document As XmlDocument) As XmlNode
        Dim node As XmlNode
        node = document.CreateElement("Entry")

        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Column", SourceColumnName)
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "DbColumn", DbColumnName)
        ' The type is written by enum name so the definition constructor can parse it back.
        CustomGeneralFunctions.XmlNodeAppendAttribute(node, "OleDbType", [Enum].GetName(GetType(OleDbType), FieldType))
        If FieldSize > 0 Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Size", FieldSize.ToString())
        End If


        Return node
    End Function

End Class
