''' <summary>
''' Exception for an invalid column name that keeps the offending column and carries it through
''' serialization. GetObjectData writes the column under the "column" key, and the protected
''' constructor reads it back from that same key, so the two key strings must always match.
''' </summary>
<Serializable()> _
Public Class ColumnNameException
    Inherits FormatTableException

    Private _column As TableColumn

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Serialization constructor: restores the column from the "column" entry of the serialized
    ''' data.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal s As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, s)
        _column = DirectCast(info.GetValue("column", GetType(TableColumn)), TableColumn)

    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    ''' <summary>
    ''' Only the message reaches the base class; the column is kept solely in this class's field and
    ''' exposed through Column.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal column As TableColumn)
        MyBase.New(message)
        _column = column

    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            ' Unlike the duplicate-column exception, the column is never worked into the message
            ' text.
            Return MyBase.Message
        End Get
    End Property

    Public ReadOnly Property Column() As TableColumn
        Get
            Return _column
        End Get
    End Property

    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("column", _column, GetType(TableColumn))
    End Sub

End Class
