''' <summary>Represents action to be undertaken on wrong record detection</summary>
''' <remarks>To process wrong record RowAction writes it to extra file in WriteToExtra method and changes its text in WriteToValid method. Wrong record is not written to Valid file if its WriteToExtra method returns true. Abstract RowAction class should be overridden by classes implementing actual actions to be performed on the wrong record.</remarks>
Public MustInherit Class RowAction
    Implements IComparable, ICloneable, Xml.IHasXmlNode, IRowAction


#Region " Methods "

    ''' <summary>Creates a new instance of RowAction abstract class.</summary>
    ''' <param name="check">IDataCheck instance that created the RowAction.</param>
    Protected Sub New(ByVal check As IDataRule)
        ' Column defaults to the check's column. The second constructor replaces it and
        ' rejects Nothing.
        If check Is Nothing Then Throw New ArgumentException("Check parameter must not be null in the RowAction initializer", "check")
        Me._check = check
        Me._column = check.Column
    End Sub

    ''' <summary>Creates a new instance of RowAction abstract class.</summary>
    ''' <param name="column">Column that checks the record.</param>
    ''' <param name="check">IRowCheck instance creating the action.</param>
    Protected Sub New(ByVal check As IDataRule, ByVal column As DataSources.DataColumn)
        Me.New(check)
        If column Is Nothing Then Throw New ArgumentException("Column parameter must not be null in the RowAction initializer", "column")
        Me._column = column
    End Sub

    Public MustOverride Overloads Function Clone() As Object Implements System.ICloneable.Clone

    Public MustOverride Function Type() As EnumActionType Implements IRowAction.Type

    Public MustOverride ReadOnly Property TargetText() As String Implements IRowAction.TargetText
#End Region

    Friend Overridable Property Column() As DataSources.DataColumn Implements IRowAction.Column
        Get
            Return Me._column
        End Get
        Set(ByVal value As DataSources.DataColumn)
            Me._column = value
        End Set
    End Property

#Region " IComparable "

    ''' <summary>Returns 1 if obj's action Type is "greater" than this one's, 0 if they are the same, -1 if obj's action Type is "less" this one's anType.</summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' obj must be a RowAction. Ordering uses only the EnumActionType value.
        Dim rc As RowAction = CType(obj, RowAction)

        If rc.Type < Me.Type Then Return 1
        If rc.Type = Me.Type Then Return 0
        Return -1
    End Function

    Shared Operator <(ByVal action1 As RowAction, ByVal action2 As RowAction) As Boolean
        If action1 Is Nothing Then Throw New ArgumentException("Parameter is null.", "action1")
        If action2 Is Nothing Then Throw New ArgumentException("Parameter is null.", "action2")

        Return action1.Type < action2.Type
    End Operator

    Shared Operator >(ByVal action1 As RowAction, ByVal action2 As RowAction) As Boolean
        ' Ordering uses only the action type, mirroring operator <.
        Return action2 < action1
    End Operator
#End Region


#Region " Properties "

    ''' <summary>IDataCheck instance that uses the RowAction and gives it the parameters.</summary>
    Public Shadows Property Check() As IDataRule Implements IRowAction.Check
        Get
            Return Me._check
        End Get
        Set(ByVal value As IDataRule)
            Me._check = value
            ' Setting a check also switches Column to that check's column, replacing any
            ' column given to the constructor.
            If value Is Nothing = False Then Me.Column = value.Column
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return RowActionTypeParser.ActionName(Me.Type)
    End Function

#End Region

#Region " Methods "

    Public Overridable Sub Initiate() Implements IRowAction.Initiate
    End Sub

    Public Overridable Sub Reset() Implements IRowAction.Reset
    End Sub

    ''' <summary>
    ''' Returns the Action wrapper with one child named after the type, and subclasses add their
    ''' data to that FirstChild. Column must have a Document.
    ''' </summary>
    Friend Overridable Function GetNode() As Xml.XmlNode Implements Xml.IHasXmlNode.GetNode
        Dim doc As Xml.XmlDocument = Me.Column.Document
        Dim name As String = RowActionTypeParser.ActionName(Me.Type)

        Dim _action As Xml.XmlNode = doc.CreateElement("Action")
        Dim _node As Xml.XmlNode = doc.CreateElement(name)

        _action.AppendChild(_node)

        Return _action
    End Function


#Region " Output functions "

    Friend MustOverride Overloads Function WriteToExtra(ByVal line As String, ByVal row As Integer) As Boolean

    ''' <summary>
    ''' These overloads pass row 0. MoveRow writes its header line through them.
    ''' </summary>
    Friend Overloads Function WriteToExtra(ByVal line As String) As Boolean
        Return WriteToExtra(line, 0)
    End Function

    Friend MustOverride Overloads Sub WriteToValid(ByVal stream As DataSources.RecordSaver, ByVal line As String, ByVal row As Integer)

    Friend Overloads Sub WriteToValid(ByVal stream As DataSources.RecordSaver, ByVal line As String)
        WriteToValid(stream, line, 0)
    End Sub

#End Region

#End Region

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' obj must be a RowAction or the cast throws. The comparison uses the operator below.
        Return Me = CType(obj, RowAction)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Select Case Me.Type
            Case EnumActionType.Delete
                Return 0
            Case EnumActionType.Move, EnumActionType.Copy, EnumActionType.Replace
                If String.IsNullOrEmpty(Me.TargetText) Then Return 0
                Return Me.TargetText.GetHashCode()
        End Select
        Return MyBase.GetHashCode()
    End Function

#Region " Operators = & <> "
    Shared Operator =(ByVal action1 As RowAction, ByVal action2 As RowAction) As Boolean
        ' Delete equals only Delete. Move and Copy equal each other when their targets match.
        ' Replace equals Replace with the same text. Every other pair is unequal, including a
        ' Merge or DupesReport action compared with itself.
        If action1 Is Nothing And action2 Is Nothing Then Return True
        If action2 Is Nothing And Not action1 Is Nothing Then Return False
        If action1 Is Nothing And Not action2 Is Nothing Then Return False

        If action1.Type = EnumActionType.Delete Then
            If action2.Type = EnumActionType.Delete Then Return True
            Return False
        End If
        If action1.Type = EnumActionType.Move OrElse action1.Type = EnumActionType.Copy Then
            If action2.Type = EnumActionType.Move OrElse action2.Type = EnumActionType.Copy Then
                Return action1.TargetText = action2.TargetText
            End If
        End If
        If action1.Type = EnumActionType.Replace Then
            If action2.Type = EnumActionType.Replace Then
                Return action1.TargetText = action2.TargetText
            End If
        End If

        Return False
    End Operator

    Shared Operator <>(ByVal action1 As RowAction, ByVal action2 As RowAction) As Boolean
        Return Not action1 = action2
    End Operator
#End Region

#Region " Variables "

    Private _column As DataSources.DataColumn
    Private _check As IDataRule

#End Region

End Class
