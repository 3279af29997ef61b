Imports FlatFileLibrary

''' <summary>
''' Where the schema's style sheet is taken from: installed, online or a custom address.
''' MainForm reads the choice from the radio buttons and txtCustomURI.
''' </summary>
Public Class FormTransformationSettings

    Private Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal location As XsltLocation, ByVal uri As String)
        Me.New()
        Select Case location
            Case XsltLocation.Custom
                rbtCustom.Checked = True
                txtCustomURI.Text = uri
            Case XsltLocation.Home
                rbtOffline.Checked = True
            Case Else
                rbtOnline.Checked = True
        End Select
        txtCustomURI.Enabled = rbtCustom.Checked
    End Sub

    Private Sub rbtCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtCustom.CheckedChanged
        txtCustomURI.Enabled = rbtCustom.Checked
    End Sub

End Class
