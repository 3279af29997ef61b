''' <summary>Represents an action that replaces the record with a different text.</summary>
''' <remarks>Replacement occurs automatically during the record writting to Valid file.</remarks>
Public Class ReplaceRow
    Inherits RowAction

    ''' <summary>
    ''' Per the RowAction rule, returning True stops the original line from going to the valid
    ''' file unchanged. Nothing is written to an extra file.
    ''' </summary>
    Friend Overrides Function WriteToExtra(ByVal line As String, ByVal row As Integer) As Boolean
        Return True
    End Function

    Public Overridable ReadOnly Property Replacement() As String
        Get
            Return Me._replacement
        End Get
    End Property

    ''' <summary>
    ''' The data source builds the replaced line from the line and row, and the replacement text
    ''' is not passed in. Nothing, for a merged duplicate, writes no line.
    ''' </summary>
    Friend Overrides Sub WriteToValid(ByVal stream As DataSources.RecordSaver, ByVal line As String, ByVal row As Integer)
        Dim replaced As String = Me.Column.DataSource.ReplaceLine(line, row)
        If replaced IsNot Nothing Then stream.SaveLine(replaced)
    End Sub

    Public Overrides Function Type() As EnumActionType
        Return EnumActionType.Replace
    End Function

#Region " Properties "

    Private _replacement As String

    ''' <summary>Creats a new instance of ReplaceRow action using the given text to replace the record with.</summary>
    Public Sub New(ByVal replaceWith As String, ByVal check As IDataRule)
        MyBase.New(check)
        Me._replacement = replaceWith
    End Sub

    Public Sub New(ByVal check As IDataRule)
        MyBase.New(check)
    End Sub

#End Region

#Region " Methods "

#Region " New from Xml "

    ''' <summary>Creates a new instance of the ReplaceRow action.</summary>
    ''' <param name="definition">An object implementing INavigable interface used to initialise the instance. Generally an XmlNode.</param>
    ''' <param name="check">Action will execute this check.</param>
    Public Sub New(ByVal definition As Xml.XPath.IXPathNavigable, ByVal check As IDataRule)
        Me.New(check)

        Dim nav As Xml.XPath.XPathNavigator = definition.CreateNavigator
        ' A missing Value attribute yields an empty string, so the replacement is never
        ' Nothing here.
        Me._replacement = nav.GetAttribute("Value", "")

        If String.IsNullOrEmpty(Me._replacement) Then Me._replacement = ""
    End Sub
#End Region

#Region " XmlNode "
    Friend Overrides Function GetNode() As Xml.XmlNode

        Dim _node As Xml.XmlNode = MyBase.GetNode

        ' An empty replacement omits the attribute, and reading it back gives the empty string
        ' again.
        If Not String.IsNullOrEmpty(Me._replacement) Then
            CustomGeneralFunctions.XmlNodeAppendAttribute(_node.FirstChild, "Value", Me._replacement)
        End If

        Return _node
    End Function
#End Region

    Public Overrides ReadOnly Property TargetText() As String
        Get
            Return Me.Replacement
        End Get
    End Property

    Public Overrides Function Clone() As Object
        Return New ReplaceRow(Me._replacement, Me.Check)
    End Function

#End Region

End Class
