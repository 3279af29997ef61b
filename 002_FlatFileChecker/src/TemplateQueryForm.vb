' A dialog for building or editing a query rule from the templates and connections in a flat-file
' schema. On load, PopulateValues fills the connection and template lists. It then either
' auto-selects single choices or restores an existing Query's connection, template and query name.
' Choosing a template lists its rule templates. Choosing a rule template rebuilds two panels:
' labels for fixed default conditions, and attribute input controls filled from the existing
' Query's stored conditions. Save builds an exists or cardinality checker from the radio choice,
' adds one ValueFieldCondition per filled attribute control, and closes with OK.
Imports FlatFileLibrary
Imports FlatFileLibrary.DataSources

Public Class TemplateQueryForm

    ''' <summary>
    ''' Schema whose Templates and Connections fill the combo boxes and are searched by name when a
    ''' template or rule template is picked.
    ''' </summary>
    Private _dataset As FlatFileSchema
    ''' <summary>
    ''' Number of attribute controls placed in pnlAttributes since the last rule-template change; it
    ''' sets each control's top, tab order and the panel height.
    ''' </summary>
    Private _controls As Integer
    ''' <summary>
    ''' Number of default-condition labels in pnlDefaults since the last rule-template change, used
    ''' for label placement and panel height.
    ''' </summary>
    Private _defaults As Integer
    ''' <summary>
    ''' Parent rule and column are handed unchanged to the checker created on save.
    ''' </summary>
    Private _parent As IDataRule
    Private _column As DataColumn

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        rbMyNotExists = rbNotExists
        ' Points the rbMy, txtMy and cmbMy members at the designer-created controls; this has to
        ' come after InitializeComponent, which creates them.
        rbMyRowCount = rbRowCount
        rbMyExists = rbExists
        txtMyCardinality = txtCardinality
        cmbMyOperator = cmbOperator
    End Sub

    ''' <summary>
    ''' Editing constructor: parent, column and schema come from the query viewed as a
    ''' GeneralChecker, so CType throws if it is not one or if its column's DataSource is not a
    ''' Table.
    ''' </summary>
    Public Sub New(ByVal query As QueryChecker)

        Me.New()

        ' Setting Query before the form loads makes PopulateValues take the restore branch instead
        ' of SetDefaultValues.
        Me.Query = query

        ' Read from the data source to populate the form controls
        _column = CType(query, GeneralChecker).Column
        _dataset = CType(CType(query, GeneralChecker).Column.DataSource, Table).Schema
        _parent = CType(query, GeneralChecker).Parent

        ' Query Params
        SetQueryTypeControls()

    End Sub

    ''' <summary>
    ''' Constructor for a new rule; Query stays unset, so on load PopulateValues applies single-item
    ''' defaults.
    ''' </summary>
    Public Sub New(ByVal schema As FlatFileSchema, ByVal parent As IDataRule, ByVal column As DataColumn)

        Me.New()

        _dataset = schema
        _parent = parent
        _column = column
        SetDefaultValues()

    End Sub

    Private Sub cmbTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTemplate.SelectedIndexChanged
        ' The template is looked up again in the schema by the selected item's Name, so a name
        ' missing from _dataset.Templates yields Nothing and an error marker instead of a list.
        Dim template As FlatFileLibrary.Template = _dataset.Templates.Template(CType(Me.cmbTemplate.SelectedItem, FlatFileLibrary.Template).Name)
        Dim ruleTemplate As FlatFileLibrary.TemplateQuery

        If Not template Is Nothing Then

            Me.cmbQueryName.Items.Clear()
            For Each ruleTemplate In template.RuleTemplates
                Me.cmbQueryName.Items.Add(ruleTemplate.Name)
            Next

            ' Sorting does not affect restoring, because PopulateValues finds the query name with
            ' FindStringExact rather than by position.
            Me.cmbQueryName.Sorted = True

        Else
            Me.errProvider.SetError(Me.cmbTemplate, "Template was not found within templates defined in schema.")
        End If


    End Sub

    Private Sub cmbQueryName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbQueryName.SelectedIndexChanged
        Me.errProvider.Clear()

        ' Any failure below, such as no template selected or an unknown rule-template name, is
        ' shown as an error on cmbQueryName, and the panels may be left partly rebuilt.
        On Error GoTo L0

        Me.pnlAttributes.Controls.Clear()
        Me.pnlDefaults.Controls.Clear()

        _controls = 0
        _defaults = 0

        Dim field As TemplateField
        Dim value As Control
        Dim fieldList As List(Of TemplateField)
        Dim query As TemplateQuery = _dataset.Templates.Template(CType(Me.cmbTemplate.SelectedItem, FlatFileLibrary.Template).Name).RuleTemplate(Me.cmbQueryName.SelectedItem.ToString)

        fieldList = New List(Of TemplateField)

        ' A mapped field only sets the mapping caption. Other fields become a default label when
        ' they have no Attribute and get an input control when they have a Control, so a field can
        ' produce both.
        For Each field In query.Fields

            If field.Map Then
                Me.lblMapping.Text = "Mapped to: " & field.Name
            Else
                If String.IsNullOrEmpty(field.Attribute) Then
                    AddDefault(field)
                End If

                If Not field.Control Is Nothing Then
                    fieldList.Add(field)
                End If

            End If

        Next

        For Each field In fieldList
            AddControl(field.Control)
        Next

        ' Values are filled only after every control exists, and only for IAttributeControl
        ' children, skipping the caption labels.
        For Each value In pnlAttributes.Controls
            If TypeOf value Is IAttributeControl Then
                SetControlValue(value)
            End If
        Next

        ''''''''''''''''''''''''''''''''''''''''''''''''
        ' Resize
        If _controls > 0 Then
            Me.pnlAttributes.Visible = True
            Me.pnlAttributes.Height = 20 + (_controls * 50)
        Else
            Me.pnlAttributes.Visible = False
            Me.pnlAttributes.Height = 0
        End If

        ' Make invisible once it is empty
        If _defaults > 0 Then
            Me.pnlDefaults.Visible = True
            Me.pnlDefaults.Height = 10 + (_defaults * 40)
            Me.pnlAttributes.Top = Me.pnlDefaults.Bottom + 20
        Else
            Me.pnlDefaults.Visible = False
            Me.pnlDefaults.Height = 0
            Me.pnlAttributes.Top = Me.pnlDefaults.Top
        End If

        ' MinimumSize is cleared first so the form can shrink to fit fewer controls. It is then
        ' pinned to the new height so the user cannot drag the form smaller than its content.
        Me.MinimumSize = New Size(0, 0)
        Me.Height = Me.pnlAttributes.Bottom + 80

        Me.MinimumSize = New Size(250, Me.Height)

        Exit Sub

L0:
        Me.errProvider.SetError(Me.cmbQueryName, Err.Description)


    End Sub

    ''' <summary>
    ''' Shows a fixed condition as "Name Condition Value" text, stacking labels 50 pixels apart by
    ''' the _defaults count.
    ''' </summary>
    Private Sub AddDefault(ByVal definition As TemplateField)
        Dim DefaultName As String = definition.Name
        Dim DefaultSign As String = definition.Condition
        Dim DefaultText As String = definition.Value

        Dim defaultlabel As New Label

        defaultlabel.Text = DefaultName & " " & DefaultSign & " " & DefaultText
        defaultlabel.Left = 10

        defaultlabel.Top = 10 + (50 * _defaults)
        Me.pnlDefaults.Controls.Add(defaultlabel)
        _defaults += 1

    End Sub

    Private Sub AddControl(ByVal definition As TemplateControl)
        Dim controlName As String = definition.FieldTemplate.Attribute
        Dim valueControl As Control
        Dim attributeControl As IAttributeControl
        Dim bSkipCondition As Boolean

        Dim controlType As String = definition.Type
        ' Enum.Parse ignores case but throws for a type name that is not an AttributeControlTypes
        ' member.
        Dim attControlType As AttributeControlTypes = CInt([Enum].Parse(GetType(AttributeControlTypes), controlType, True))
        valueControl = AttributeControlCreator.Create(attControlType, controlName)
        attributeControl = CType(valueControl, IAttributeControl)
        ' Initialise some controls that need to be initialised
        ' on call
        Select Case attributeControl.Type
            Case AttributeControlTypes.ComboBox
                Dim attComboBox As AttributeComboBox = CType(attributeControl, AttributeComboBox)
                ' The combo box is initiated with the connection named by cmbConnection's text, so
                ' a connection has to be chosen before a rule template; PopulateValues restores
                ' them in that order.
                attComboBox.Initiate(definition, _dataset.Connections.Connection(Me.cmbConnection.Text), Me.pnlAttributes)
                attComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            Case AttributeControlTypes.DateTimePicker

            Case Else
                If valueControl Is Nothing Then
                    MsgBox("Control type is wrong:" & controlType & ".")
                    Return
                End If
        End Select

        Dim label As New Label
        Dim aleft As Integer

        ' When the field has no condition, the control is shifted 80 pixels right and added
        ' through AddToForm with the skip flag. Otherwise it is added straight to the panel. For
        ' example, a 400-wide panel gives left 90 and width 300.
        If Not definition.FieldTemplate.HasCondition Then
            bSkipCondition = True
            aleft = 80
        Else
            aleft = 0
        End If

        label.Text = definition.Caption
        valueControl.Left = 10 + aleft
        valueControl.Width = Me.pnlAttributes.Width - valueControl.Left - 10

        label.Left = 10
        label.Width = valueControl.Width

        ' Row n puts its caption at 10 + 50n and its control 20 below; for n = 2 that is 110 and
        ' 130.
        label.Top = 10 + (50 * _controls)
        valueControl.Top = label.Top + 20

        valueControl.TabIndex = 10 + _controls

        _controls += 1

        If bSkipCondition Then
            CType(valueControl, IAttributeControl).AddToForm(Me.pnlAttributes, bSkipCondition)
        Else
            Me.pnlAttributes.Controls.Add(valueControl)
        End If
        Me.pnlAttributes.Controls.Add(label)
    End Sub

    ''' <summary>
    ''' Loads a control's value from the stored condition whose attribute matches it. The text is
    ''' cleared when there is no Query, no matching template field or no stored condition.
    ''' </summary>
    Public Sub SetControlValue(ByVal control As Control)
        Dim field As TemplateField
        Dim attControl As IAttributeControl = TryCast(control, IAttributeControl)

        If Query Is Nothing Then
            control.Text = vbNullString
            Exit Sub
        End If

        For Each field In Query.QueryTemplate.Fields
            If attControl.Attribute = field.Attribute Then
                ' The template field names the attribute; the value and operator are the rule's own.
                Dim stored As ValueFieldCondition = Query(field.Attribute)
                If stored Is Nothing Then Exit For

                Dim cmbbox As AttributeComboBox = TryCast(control, AttributeComboBox)
                If Not cmbbox Is Nothing Then
                    ' need to setup attributeCombo
                    Dim i As Integer
                    Dim datasourcerow As DataSourceRow

                    ' Each DataSourceRow whose Key equals the stored value is selected in turn, so
                    ' the last matching row wins.
                    For i = 0 To cmbbox.Items.Count - 1

                        If TypeOf cmbbox.Items(i) Is DataSourceRow Then
                            datasourcerow = DirectCast(cmbbox.Items(i), DataSourceRow)
                            If datasourcerow.Key = stored.Value Then
                                cmbbox.SelectedItem = datasourcerow
                            End If
                        End If
                    Next i
                Else
                    control.Text = stored.Value
                End If

                ' The stored operator is copied into the control's ConditionText only when the
                ' template field's HasCondition is False.
                If Not field.HasCondition Then attControl.ConditionText = ConditionTypeParser.GetOperatorType(stored.Condition)

                Exit Sub
            End If
        Next

        control.Text = vbNullString

    End Sub

    Public Sub PopulateValues()
        Dim connection As Connection
        Dim count As Integer = -1
        For Each template As FlatFileLibrary.Template In _dataset.Templates
            count = cmbTemplate.Items.Add(template)
        Next

        For Each connection In _dataset.Connections
            count = cmbConnection.Items.Add(connection)
        Next

        ' Restore order matters: connection first, because combo-box attributes read it. Then the
        ' template, whose change handler lists rule names. Then the name, whose change rebuilds
        ' the panels; FindStringExact gives -1 and clears the selection if the name is absent.
        If Query Is Nothing Then
            SetDefaultValues()
        Else
            Me.cmbConnection.SelectedItem = Query.Connection
            Me.cmbTemplate.SelectedItem = Query.QueryTemplate.Template
            Me.cmbQueryName.SelectedIndex = cmbQueryName.FindStringExact(Query.QueryTemplate.Name)
        End If
    End Sub

    ''' <summary>
    ''' A connection or template is auto-selected only when it is the sole choice.
    ''' </summary>
    Public Sub SetDefaultValues()

        If cmbConnection.Items.Count = 1 Then cmbConnection.SelectedIndex = 0
        If cmbTemplate.Items.Count = 1 Then cmbTemplate.SelectedIndex = 0

    End Sub

    Private Sub frmCustomQuery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PopulateValues()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Failures, including CInt on non-numeric cardinality text, are shown in a message box.
        On Error GoTo L0
        Dim control As Control
        Dim value As IAttributeControl
        ' Ensure that a Query Name was selected
        If Not CustomGeneralFunctions.RequiredComboBoxCheck(Me.cmbQueryName) Then
            Exit Sub
        End If

        ' Create query
        If rbExists.Checked OrElse rbNotExists.Checked Then
            Me.Query = New ExistsQueryChecker(CType(Me.cmbConnection.SelectedItem, FlatFileLibrary.Connection), Me.cmbTemplate.Text, Me.cmbQueryName.Text, _parent, _column, Me.rbExists.Checked)
        ElseIf Me.rbRowCount.Checked Then
            Me.Query = New CardinalityQueryChecker(CType(Me.cmbConnection.SelectedItem, FlatFileLibrary.Connection), Me.cmbTemplate.Text, Me.cmbQueryName.Text, _parent, _column, Me.cmbOperator.Text, CInt(Me.txtCardinality.Text))
        Else
            Me.rbExists.Focus()
            Exit Sub
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' check each control, if found, get its fieldtemplate attributename, find it in query and add value
        For Each control In pnlAttributes.Controls
            value = TryCast(control, IAttributeControl)
            If Not value Is Nothing Then
                ' A control contributes a condition when it has a value, or when its operator is
                ' IsNull or IsNotNull, which need no value. When the condition is hidden, IsEqual
                ' is forced.
                If Not String.IsNullOrEmpty(value.AttributeValue) OrElse value.AttributeOperator = EnumOperator.IsNotNull OrElse value.AttributeOperator = EnumOperator.IsNull Then
                    If Not value.ConditionVisible Then
                        Me.Query.AddField(New ValueFieldCondition(value.Attribute, value.AttributeValue, EnumOperator.IsEqual, Me.Query))
                    Else
                        Me.Query.AddField(New ValueFieldCondition(value.Attribute, value.AttributeValue, value.AttributeOperator, Me.Query))
                    End If
                End If
            End If
        Next

        Me.Close()
        Exit Sub
L0:
        MsgBox(Err.Description)

    End Sub

    Private Sub pnlAttributes_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlAttributes.Resize
        Dim control As Control

        For Each control In pnlAttributes.Controls
            ' Under 300 pixels wide, every child is stretched to the panel width minus 20.
            If pnlAttributes.Width < 300 Then
                control.Width = Me.pnlAttributes.Width - 20
            Else
                Me.pnlAttributes.Width = Me.pnlAttributes.Width
            End If
        Next

    End Sub

    Private Sub frmCustomQuery_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Each repaint of the form also forces the attribute panel to redraw.
        Me.pnlAttributes.Refresh()
    End Sub

    Private Sub cmbConnection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbConnection.SelectedIndexChanged

    End Sub
End Class
