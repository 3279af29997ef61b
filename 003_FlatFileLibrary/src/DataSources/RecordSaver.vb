' Defines the shared contract for objects that save records, along with a factory and XML writing.
' Create picks a concrete saver from the definition element's name. A saver is used in this order:
' Initiate stores the data source, then lines or records are saved, then Close clears the source.
' GetNode writes an element whose name comes from XmlName and RecordSaverType, using the schema's
' document. DummyRecordSaver accepts every save and discards it.
Imports System.Xml.XPath
Imports FlatFileLibrary.DataSources
Imports System.Xml

Namespace DataSources

    ''' <summary> Base class to save records. Be it into Files or Databases. </summary>
    Public MustInherit Class RecordSaver : Implements IHasXmlNode

#Region " SaveLine(string), SaveRecord(IList(Of String)) "
        ''' <summary> Save the given line with the RecordSaver. </summary>
        ''' <param name="line"> Line to be saved. </param>
        Public MustOverride Sub SaveLine(ByVal line As String)

        ''' <summary> Save the given line with the RecordSaver. </summary>
        ''' <param name="line"> Line to be saved. </param>
        Public MustOverride Sub SaveRecord(ByVal line As IList(Of String))

        ''' <summary>
        ''' Database savers ignore the header; file savers write it as a line when it is not empty.
        ''' </summary>
        Public MustOverride Sub WriteHeader(ByVal line As String)
#End Region

        ''' <summary>
        ''' Protected, so only subclasses construct a saver; each one sets Schema and AliasName
        ''' itself.
        ''' </summary>
        Protected Sub New()

        End Sub

#Region " Save Record(String,Integer) "
        Private _Schema As FlatFileSchema

        Protected Property Schema() As FlatFileSchema
            Get
                Return _Schema
            End Get
            Set(ByVal value As FlatFileSchema)
                _Schema = value
            End Set
        End Property

        ''' <summary>
        ''' By default the row index is dropped and only the line is saved; the database saver
        ''' overrides this to read values by row.
        ''' </summary>
        Public Overridable Sub SaveLine(ByVal line As String, ByVal row As Integer)
            Me.SaveLine(line)
        End Sub

#End Region

#Region " Clossing functions - IDisposable(GetNode(Document) As XmlNode), Protected(onErrorCleanup(), GetNode(Document) As XmlNode,), Friend(Initiate(ByVal DataSource))"

        Public Overridable Sub Close()
            ' Subclasses that override Close call this base version to drop the data source
            ' reference.
            Me.DataSource = Nothing
        End Sub

#End Region

        Public Shared Function Create(ByVal definition As XPathNavigator, ByVal schema As FlatFileSchema) As RecordSaver
            Dim nav As XPathNavigator = definition.CreateNavigator
            ' The element name selects the class; each constructor reads its own attributes from
            ' the same definition.
            Select Case nav.Name

                Case "DatabaseRecordSaver"
                    Return New DatabaseRecordSaver(definition, schema)
                Case "FileRecordSaver"
                    Return New FileRecordSaver(definition, schema)

                Case Else
                    ' Any other element name, including "DummyRecordSaver", is rejected here.
                    Throw New ArgumentOutOfRangeException("Failed to match " + nav.Name + " to existing records savers.")


            End Select

        End Function

#Region " Name "

        ''' <summary> Name that refres to name in schema.</summary>
        Public Property AliasName As String
            Get
                Return Me._name
            End Get
            Set(value As String)
                Me._name = value
            End Set
        End Property
        Private _name As String

        ''' <summary>
        ''' Set by Initiate and cleared by Close; saving methods that consult the source need it
        ''' set.
        ''' </summary>
        Friend Property DataSource() As DataSource
            Get
                Return _DataSource
            End Get
            Set(ByVal value As DataSource)
                _DataSource = value
            End Set
        End Property

        Private _DataSource As DataSource

#End Region

#Region " Friend Methods("


        Friend Overridable Sub onErrorCleanUp()
        End Sub

        ''' <summary>
        ''' Overrides must call this base version or set DataSource themselves, since later saves
        ''' read it.
        ''' </summary>
        Friend Overridable Sub Initiate(ByVal sourceTable As DataSource)
            Me.DataSource = sourceTable
        End Sub
#End Region

        Public Overridable Sub SetHeader(header As ICollection(Of String))

        End Sub

        ''' <summary> Name of the Record Saver.</summary>
        ''' <returns> Name of the Record Saver.</returns>
        Public Overrides Function ToString() As String
            ' Returns the alias, so a saver displays under its schema name.
            Return Me._name
        End Function

#Region " Document properties"

        Friend ReadOnly Property Document() As XmlDocument
            Get
                ' With no schema there is no document, and Nothing is returned.
                If _Schema IsNot Nothing Then
                    Return _Schema.Document
                End If
                Return Nothing
            End Get
        End Property


#End Region


#Region " GetNode(XmlDocument) As XmlNode "
        ''' <summary> Write this object into an Xml Node. </summary>
        ''' <returns> XmlNode representing this object. </returns>
        Public Overridable Function GetNode() As XmlNode Implements IHasXmlNode.GetNode
            ' Each subclass appends its own attributes to this element after calling the base
            ' version.
            Dim node As XmlNode = Me.Document.CreateElement(XmlName)
            CustomGeneralFunctions.XmlNodeAppendAttribute(node, "Name", AliasName)
            Return node
        End Function

        ''' <summary>
        ''' Name of the xml element for this type of record saver.
        ''' </summary>
        ''' <returns></returns>
        Public Function XmlName() As String
            Select Case RecordSaverType
                Case RecordSaverType.Database
                    Return "DatabaseRecordSaver"
                Case RecordSaverType.TextFile
                    Return "FileRecordSaver"

                Case RecordSaverType.Dummy
                    Return "DummyRecordSaver"
            End Select

            ' Reached only for a RecordSaverType with no case above.
            Throw New NotImplementedException()
        End Function

        Public MustOverride ReadOnly Property RecordSaverType() As RecordSaverType


#End Region


    End Class

    ''' <summary>
    ''' All saving methods do nothing, so records sent here are discarded; GetNode throws, so this
    ''' saver cannot be written to XML.
    ''' </summary>
    Public Class DummyRecordSaver
        Inherits RecordSaver
        Public Overloads Overrides Sub SaveLine(ByVal line As String, ByVal row As Integer)
        End Sub

        Public Overrides Sub SaveLine(ByVal line As String)
        End Sub

        Public Overrides Sub Close()
        End Sub

        Public Overrides Sub WriteHeader(ByVal line As String)

        End Sub

        Public Overrides ReadOnly Property RecordSaverType As RecordSaverType
            Get
                Return RecordSaverType.Dummy
            End Get
        End Property

        Public Overrides Function GetNode() As XmlNode
            Throw New NotImplementedException()
        End Function

        Public Overrides Sub SaveRecord(line As IList(Of String))
        End Sub
    End Class

End Namespace
