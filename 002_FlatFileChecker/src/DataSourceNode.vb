' Tree node for one data source, labelled with the source's alias name. The icon depends on
' whether the source is a flat file or a database. A shadowing Text property reads the alias live
' from the source.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources
Public Class DataSourceNode
    Inherits TreeNode
    Friend Property Source() As DataSource
    Public Sub New(ByVal source As DataSource)
        Me.Source = source
        ' This assignment goes through the shadowing setter below, which stores the alias as the
        ' base TreeNode text.
        Me.Text = CType(source, Table).AliasName
        Select Case source.SourceType
            Case DataSources.SourceType.flatfile
                Me.ImageIndex = 10
                Me.SelectedImageIndex = 10
            Case DataSources.SourceType.Database
                Me.ImageIndex = 12
                Me.SelectedImageIndex = 12
        End Select
    End Sub
    ''' <summary>
    ''' Because this Shadows rather than overrides Text, code that holds the node as a TreeNode sees
    ''' the stored base text. Only code using the DataSourceNode type sees the current alias.
    ''' </summary>
    Public Shadows Property Text() As String
        Get
            Return CType(Source, Table).AliasName
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property
End Class
