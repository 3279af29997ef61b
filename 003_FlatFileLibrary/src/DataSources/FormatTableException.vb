' Exception for table format errors that carries the table and the row numbers involved and
' composes them into its Message. Constructors accept no row, one row or a collection of rows,
' while serialization keeps only the first row and not the table.
Namespace DataSources

    ''' <summary>
    ''' When error in the file format
    ''' </summary>
    <Serializable()> _
    Public Class FormatTableException : Inherits Exception

        ''' <summary>
        ''' When Nothing, Message ends with a generic format notice and lists no rows.
        ''' </summary>
        Dim _file As Table
        Dim _rows As ICollection(Of Integer)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Restores a one-item row list from the "row" value that GetObjectData writes; the table
        ''' is not restored.
        ''' </summary>
        Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, s As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, s)
            _rows = New List(Of Integer)
            _rows.Add(DirectCast(info.GetValue("row", GetType(Integer)), Integer))
        End Sub

        Public Sub New(ByVal message As String)
            ' Leaves a row list holding -1 and no table.
            Me.New(message, Nothing, -1)
        End Sub

        Public Sub New(ByVal message As String, ByVal file As Table)
            Me.New(message, Nothing, -1)
            _file = file
        End Sub

        Public Sub New(ByVal message As String, ByVal file As Table, ByVal row As Integer)
            MyBase.New(message)
            _rows = New List(Of Integer)
            _file = file
            _rows.Add(row)
        End Sub

        ''' <summary>
        ''' Keeps the caller's collection itself, so later changes to it show in Message and Rows.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal file As Table, ByVal rows As ICollection(Of Integer))
            MyBase.New(message)
            _file = file
            _rows = rows
        End Sub

        ''' <summary>
        ''' When error in the file occured in a row
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal file As FlatFile, ByVal row As Integer, ByVal innerException As Exception)
            MyBase.New(message, innerException)
            _file = file
            _rows = New List(Of Integer)
            _rows.Add(row)
        End Sub

        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' Only the first row is stored, or -1 when there are none.
            Dim row As Integer = -1
            If _rows IsNot Nothing Then
                For Each r As Integer In _rows
                    row = r
                    Exit For
                Next
            End If
            info.AddValue("row", row)
        End Sub

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                Dim msg As String = ""
                If MyBase.Message IsNot Nothing Then
                    msg &= MyBase.Message
                End If
                ' Without a table the rows are not listed. With a table, rows {3, 7} and alias
                ' "orders" append " Rows 3, 7 of the file orders have wrong format."; a single row
                ' uses "Row" and "has a wrong format."; an empty or missing row list adds nothing.
                If _file Is Nothing Then
                    msg &= " File format is wrong."
                Else
                    If _rows IsNot Nothing AndAlso _rows.Count > 0 Then
                        If _rows.Count = 1 Then
                            msg &= " Row "
                        Else
                            msg &= " Rows "
                        End If
                        msg &= Join(_rows) & " of the file " & _file.AliasName
                        If _rows.Count = 1 Then
                            msg &= " has a wrong format."
                        Else
                            msg &= " have wrong format."
                        End If
                    End If
                End If
                Return msg
            End Get
        End Property

        ''' <summary>
        ''' Comma-separated row numbers; an empty collection gives an empty string.
        ''' </summary>
        Private Shared Function Join(ByVal rows As ICollection(Of Integer)) As String
            Dim s As String = ""
            Dim c As Boolean = True
            For Each r As Integer In rows
                If c Then
                    c = False
                Else
                    s &= ", "
                End If
                s &= r.ToString
            Next
            Return s
        End Function

        Public Property Rows() As ICollection(Of Integer)
            Get
                ' Created on first read so the getter never returns Nothing, for example after the
                ' constructor that sets only the message and inner exception.
                If _rows Is Nothing Then
                    _rows = New List(Of Integer)
                End If
                Return _rows
            End Get
            Set(ByVal value As ICollection(Of Integer))
                _rows = value
            End Set
        End Property
    End Class


End Namespace
