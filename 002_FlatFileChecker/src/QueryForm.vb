' Shows and edits a QueryChecker rule. SetQueryTypeControls copies the rule's cardinality into the
' radio buttons, and for row-count conditions it also fills the count box and the operator box.
' The mouse handlers on the border panel let the user drag the borderless form, sharing the last
' screen mouse position in x and y between MouseDown and MouseMove. DataRule gives callers the
' same checker through IDataRuleForm. Query must be assigned before SetQueryTypeControls runs.
Imports System.ComponentModel
Imports FlatFileLibrary

Public Class QueryForm
    Implements IDataRuleForm

    Private _query As QueryChecker
    Protected Property Query() As QueryChecker
        Get
            Return _query
        End Get
        Set(ByVal value As QueryChecker)
            _query = value
        End Set
    End Property

#Region " Drag Window "
    'Declare variables
    ' Members needed for dragging the window
    Dim drag As Boolean
    Dim x As Integer
    Dim y As Integer

#End Region

    ''' <summary>
    ''' Set form elements if this is not first time for user for this form
    ''' </summary>
    Public Sub SetQueryTypeControls()
        Select Case _query.Cardinality
            Case CardinalityType.Condition
                rbMyRowCount.Checked = True
                ' The cast throws InvalidCastException if a Condition-cardinality query is not a
                ' CardinalityQueryChecker.
                Dim cardinalityQuery As CardinalityQueryChecker = CType(_query, CardinalityQueryChecker)
                txtMyCardinality.Text = CStr(cardinalityQuery.RowsCount)
                cmbMyOperator.Text = ConditionTypeParser.GetOperatorType(cardinalityQuery.Condition)
            Case CardinalityType.Exists
                rbMyExists.Checked = True
            Case CardinalityType.NotExists
                rbMyNotExists.Checked = True
        End Select

    End Sub

#Region " Query Form Event Handlers "

    Private Sub pnlBorders_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMyBorders.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Records the screen position where the drag starts, so the first MouseMove has a
            ' point to measure from.
            drag = True
            x = MousePosition.X
            y = MousePosition.Y
        End If
    End Sub
    Private Sub pnlBorders_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMyBorders.MouseMove
        If drag Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' The form moves by the change in screen mouse position. For example, Left 100,
                ' stored X 500 and current X 510 give a new Left of 110. X is then updated so the
                ' next move adds only its own change.
                Me.Location = New Point((Me.Left + MousePosition.X) - x, (Me.Top + MousePosition.Y) - y)
                x = MousePosition.X
                y = MousePosition.Y
            End If
        Else
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' When the mouse is within 10 pixels of the right edge, the cursor changes to a
                ' horizontal-resize cursor. e.X is measured from the panel's left edge.
                If (Me.Width - e.X) < 10 Then
                    Me.Cursor = Cursors.SizeWE
                End If
            End If
        End If
    End Sub

    Private Sub rbRowCount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMyRowCount.CheckedChanged
        ' Display the row count selection box when the radiobutton is checked
        If rbMyRowCount.Checked Then
            txtMyCardinality.Visible = True
            cmbMyOperator.Visible = True
        Else
            txtMyCardinality.Visible = False
            cmbMyOperator.Visible = False
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Returns the same object as Query, so callers get whatever checker was last assigned.
    ''' </summary>
    Public ReadOnly Property DataRule As IDataRule Implements IDataRuleForm.DataRule
        Get
            Return _query
        End Get
    End Property
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
