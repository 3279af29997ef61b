''' <summary>
''' Process was interrupted because of the exception in the case of validation or processing.
''' </summary>
<Serializable()> _
Public Class InterruptedException : Inherits Exception

    ''' <summary>
    ''' Set by the constructors that take names and read by Message and serialization; both stay
    ''' Nothing in the other constructors.
    ''' </summary>
    Private _file_name As String
    Private _column_name As String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    Public Sub New(ByVal message As String, ByVal fileName As String)
        MyBase.New(message)
        _file_name = fileName
    End Sub

    ''' <summary>
    ''' Chains to the file-name constructor, then adds the column name.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal fileName As String, ByVal columnName As String)
        Me.New(message, fileName)
        _column_name = columnName
    End Sub

    ''' <summary>
    ''' Reads the FileName and ColumnName values that GetObjectData writes.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        _file_name = info.GetString("FileName")
        _column_name = info.GetString("ColumnName")
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The base data and the two names are written, and either name may be Nothing.
        If info Is Nothing Then
            Throw New ArgumentNullException("info")
        End If
        MyBase.GetObjectData(info, context)
        info.AddValue("FileName", _file_name)
        info.AddValue("ColumnName", _column_name)
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            ' The column name takes precedence: with it both names are shown, with only a file
            ' name just the file is shown, and with neither the base message is returned. A
            ' Nothing file name next to a column name concatenates as empty, giving "[].[column]".
            If _column_name Is Nothing Then
                If _file_name Is Nothing Then
                    Return MyBase.Message
                Else
                    Return "Process was stopped while validating [" + _file_name + "]"
                End If
            Else
                Return "Process was stopped while validating [" + _file_name + "].[" + _column_name + "]"
            End If
        End Get
    End Property
End Class
