Namespace DataSources
    <Serializable()> _
    Public Class ValidationTableException : Inherits Exception

        ''' <summary>
        ''' Stays Nothing in every constructor except the one taking a Table, so Message falls back
        ''' to the base text in all other cases.
        ''' </summary>
        Dim _source As Table

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' The fixed base message is replaced by Message whenever a source is given.
        ''' </summary>
        Public Sub New(ByVal source As Table, ByVal innerException As Exception)
            MyBase.New("Source validation failed.", innerException)
            _source = source
        End Sub

        ''' <summary>
        ''' The LinkDemand requires the immediate caller to hold the serialization-formatter
        ''' permission; the body only forwards to the base implementation.
        ''' </summary>
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Unlike the Table overload, this keeps the given message, because _source stays Nothing.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' With a source, the alias text replaces the base message entirely.
                If _source Is Nothing Then
                    Return MyBase.Message
                Else
                    ' For example, a table whose AliasName is Orders yields "Data validation of
                    ' the source Orders failed."
                    Return "Data validation of the source " & _source.AliasName & " failed."
                End If
            End Get
        End Property
    End Class

End Namespace
