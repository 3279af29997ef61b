' Lets the user define fixed-width columns for a FixedPositionFile by selecting text in a preview
' of the file's first lines. On load, the existing columns fill lstFileFields and up to ten lines
' of the file fill the rich-text preview. HighlightPreview then shades every column range, line by
' line, in alternating grays. Selecting preview text fills the start and length boxes, and Add
' Column validates them, checks for overlap, adds the column to the file and records it in
' _new_columns. Close removes those recorded columns from the file again, while Save closes and
' keeps them.
Imports FlatFileLibrary.DataSources

Public Class DefineFixedWidthFileForm
    ''' <summary>
    ''' Placeholder name put in txtFieldName on load; btnAddColumn_Click refuses to add a column
    ''' while the name still equals it.
    ''' </summary>
    Const _new_column As String = "<New Column>"
    Private _file As FixedPositionFile

    ''' <summary>
    ''' Columns added during this session; btnClose_Click removes them from _file so closing
    ''' discards them, while btnSave_Click leaves them in place.
    ''' </summary>
    Private _new_columns As List(Of FileColumn)

    ''' <summary>
    ''' Private, so callers must use the overload taking a file; it runs the designer setup and
    ''' creates the tracking list.
    ''' </summary>
    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        _new_columns = New List(Of FileColumn)
    End Sub

    Sub New(ByVal file As FixedPositionFile)
        Me.New
        _file = file
    End Sub

    ''' <summary>
    ''' Rebuilds the list with one row per source column: name, then start, then length.
    ''' lstFileFields_SelectedIndexChanged reads start and length back from sub-items 1 and 2, so
    ''' this order must be kept.
    ''' </summary>
    Private Sub PopulateColumns()
        lstFileFields.Items.Clear()
        lstFileFields.View = View.Details
        For Each Fld As FixedPositionFileColumn In _file.SourceColumns
            Dim item As New ListViewItem(Fld.Name)
            item.SubItems.Add(Fld.StartAt.ToString)
            item.SubItems.Add(Fld.Length.ToString)
            lstFileFields.Items.Add(item)
        Next
        lstFileFields.Refresh()
    End Sub

    ''' <summary>
    ''' Bold and regular copies of the preview's own font family and size, built on load and reused
    ''' by BoldText and HighlightPreview.
    ''' </summary>
    Dim _bold_fnt, _regualar_fnt As Font

    Private Sub DefineFixedWidthFileForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtFieldName.Text = _new_column
        _bold_fnt = New Font(txtPreview.Font.FontFamily.Name, txtPreview.Font.SizeInPoints, System.Drawing.FontStyle.Bold)
        _regualar_fnt = New Font(txtPreview.Font.FontFamily.Name, txtPreview.Font.SizeInPoints, System.Drawing.FontStyle.Regular)

        PopulateColumns()

        Dim preview As String

        preview = _file.GetFullPath

        txtPreview.Text = ""

        If IO.File.Exists(preview) Then
            Dim lineCount As Integer = 0
            Dim lineData As String

            Dim fs As IO.StreamReader = Nothing
            Dim firstLine As Boolean = True

            Try
                fs = New IO.StreamReader(preview)

                'read the first 10 lines
                Do While Not fs.EndOfStream And lineCount < 10
                    ' Blank or whitespace-only lines still count towards the ten but are left out
                    ' of the preview; shown lines are joined with line breaks and get no trailing
                    ' one.
                    lineCount = lineCount + 1

                    lineData = fs.ReadLine

                    If lineData.Trim.Length > 0 Then
                        If firstLine Then
                            firstLine = False
                        Else
                            txtPreview.Text &= vbCrLf
                        End If
                        txtPreview.Text &= lineData
                    End If
                Loop
            Catch ex As IO.IOException
                MsgBox("IO Exception: " & ex.Message)
            Finally
                ' The reader is closed whether reading finished or an IOException was reported.
                If Not fs Is Nothing Then fs.Close()
            End Try
        Else
            MsgBox("File does not exist: " & preview)
        End If
        ' Runs even when the file is missing or unreadable; ColorField then returns at once on the
        ' empty text.
        HighlightPreview()
    End Sub

    ''' <summary>
    ''' Resets the whole preview to regular font on white, then colours each column across every
    ''' line, alternating DarkGray and SlateGray so neighbouring columns stay distinguishable. Each
    ''' ColorField call moves the selection, so the user's selection is saved first and restored at
    ''' the end.
    ''' </summary>
    Private Sub HighlightPreview()
        Dim startPosition As Integer = txtPreview.SelectionStart
        Dim SelentLength = txtPreview.SelectionLength

        txtPreview.SelectAll()
        txtPreview.SelectionFont = _regualar_fnt
        txtPreview.SelectionBackColor = Color.White

        Dim StartFrom As Integer = txtPreview.Text.IndexOf(vbLf) + 1
        Dim L As Integer
        Dim SA As Integer
        Dim isOdd As Boolean = True
        For Each Fld As FixedPositionFileColumn In _file.SourceColumns
            SA = Fld.StartAt
            L = Fld.Length
            ColorField(SA, L, isOdd)
            isOdd = Not isOdd
        Next
        txtPreview.Select(startPosition, SelentLength)
    End Sub

    Private Sub txtPreview_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPreview.GotFocus
        HighlightPreview()
    End Sub

    Dim _selectionLength As Integer
    ''' <summary>
    ''' When focus leaves with text selected, the selection gets a light blue background so the
    ''' chosen range stays visible; the next GotFocus repaints it away through HighlightPreview.
    ''' </summary>
    Private Sub txtPreview_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPreview.LostFocus
        If _selectionLength > 0 Then
            txtPreview.SelectionBackColor = Color.LightSkyBlue
        End If
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the selection start within its line. The substring runs up
    ''' to and including the selected character, so p is the last line feed before it, or -1 on the
    ''' first line. Example: text "abc" &amp; vbLf &amp; "def" with "e" selected at index 5 gives p
    ''' = 3 and result 2.
    ''' </summary>
    Private Function InLineStartAt() As Integer
        Dim i As Integer = txtPreview.SelectionStart + 1
        Dim p As Integer = txtPreview.Text.Substring(0, i).LastIndexOf(vbLf)
        InLineStartAt = txtPreview.SelectionStart - p
    End Function

    ''' <summary>
    ''' Only non-empty selections update the start and length boxes; a bare caret move leaves them
    ''' as they were.
    ''' </summary>
    Private Sub txtPreview_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPreview.SelectionChanged
        If txtPreview.SelectionLength <> 0 Then
            _selectionLength = txtPreview.SelectionLength

            txtFieldStartAt.Text = InLineStartAt().ToString
            txtFieldLength.Text = txtPreview.SelectionLength.ToString
        Else
            _selectionLength = 0
        End If
    End Sub

    ''' <summary>
    ''' Undoes this session's additions by removing every column recorded in _new_columns before
    ''' closing.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        For Each NewColumn As FileColumn In _new_columns
            _file.Remove(NewColumn)
        Next
        Me.Close()
    End Sub

    Private Sub btnAddColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddColumn.Click
        errProvider.Clear()
        Dim l As Integer
        Dim sa As Integer
        ' Each failed parse marks its own label and stops, so only one error shows at a time.
        If Integer.TryParse(txtFieldStartAt.Text, sa) Then
            If Integer.TryParse(txtFieldLength.Text, l) Then
                'ok
            Else
                errProvider.SetIconAlignment(lblLength, ErrorIconAlignment.TopRight)
                errProvider.SetError(lblLength, "Please provide integer value.")
                Exit Sub
            End If
        Else
            errProvider.SetIconAlignment(lblStartAt, ErrorIconAlignment.TopRight)
            errProvider.SetError(lblStartAt, "Please provide integer value.")
            Exit Sub
        End If

        If txtFieldName.Text = _new_column Then
            errProvider.SetIconAlignment(lblColumnName, ErrorIconAlignment.TopRight)
            errProvider.SetError(lblColumnName, "Please give new field a name.")
            Exit Sub
        Else
            'check for crossover with existing column
            For Each srcFld As FixedPositionFileColumn In _file.SourceColumns
                ' AndAlso binds tighter than OrElse, so this flags an existing column that starts
                ' inside the new range, or starts at or before the new start and reaches past it.
                ' Example: existing start 5 length 3 covers 5 to 7; a new start of 7 clashes, 8
                ' does not.
                If (srcFld.StartAt >= sa AndAlso srcFld.StartAt < sa + l) OrElse srcFld.StartAt <= sa AndAlso srcFld.StartAt + srcFld.Length > sa Then
                    errProvider.SetIconAlignment(lblStartAt, ErrorIconAlignment.TopRight)
                    errProvider.SetError(lblStartAt, "There is a cross-over with existing column: [" & srcFld.Name & "]. Please redefine position of the field.")
                    errProvider.SetIconAlignment(lblLength, ErrorIconAlignment.TopRight)
                    errProvider.SetError(lblLength, "There is a cross-over with existing column: [" & srcFld.Name & "]. Please redefine position of the field.")
                    Exit Sub
                End If
            Next

            Try
                Dim sourceFld As New FixedPositionFileColumn(_file, txtFieldName.Text)
                sourceFld.Length = l
                sourceFld.StartAt = sa
                ' The column is added to the file before being recorded, so one rejected with
                ' ColumnExistsException never enters _new_columns.
                _file.AddColumn(sourceFld)
                _new_columns.Add(sourceFld)
            Catch ex As ColumnExistsException
                errProvider.SetIconAlignment(lblColumnName, ErrorIconAlignment.TopRight)
                errProvider.SetError(lblColumnName, ex.Message)
                Exit Sub
            End Try

            ' Repaints all columns, then bolds and shades the new one in the even colour, then
            ' refreshes the list.
            UnboldPreview()
            BoldField(sa, l)
            ColorField(sa, l, False)

            PopulateColumns()
        End If
    End Sub

    Private Sub UnboldPreview()
        HighlightPreview()
    End Sub

    ''' <summary>
    ''' Repaints the preview, then bolds every selected column using the start and length text
    ''' PopulateColumns put in its sub-items.
    ''' </summary>
    Private Sub lstFileFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFileFields.SelectedIndexChanged
        UnboldPreview()
        For Each item As ListViewItem In Me.lstFileFields.SelectedItems
            Dim startAt As Integer = CInt(item.SubItems(1).Text)
            Dim Length As Integer = CInt(item.SubItems(2).Text)
            BoldField(startAt, Length)
        Next
    End Sub

    ''' <summary>
    ''' Applies one column's shading to every preview line; StartAt is 1-based. pos is where the
    ''' current line begins and l is its length up to the next line feed, or to the end of text on
    ''' the last line. A long enough line gets the full field, and a shorter one reaching StartAt
    ''' gets only its tail. Example: StartAt 3, Length 4 shades characters 3 to 6 of a 7-character
    ''' line, but only 3 and 4 of a 4-character line.
    ''' </summary>
    Private Sub ColorField(ByVal StartAt As Integer, ByVal Length As Integer, ByVal odd As Boolean)
        Dim pos As Integer = -1
        If txtPreview.Text.Length = 0 Then Exit Sub
        Do
            pos += 1
            Dim l As Integer = txtPreview.Text.IndexOf(vbLf, pos + 1) - pos

            If l < 0 Then l = txtPreview.Text.Length - pos
            If l >= StartAt - 1 + Length Then
                HighlightText(StartAt - 1 + pos, Length, odd)
            ElseIf l >= StartAt Then
                HighlightText(StartAt - 1 + pos, l - StartAt + 1, odd)
            End If
            ' Jumps to the next line feed; pos += 1 at the loop top then steps onto the following
            ' line's first character, and -1 ends the loop.
            pos = txtPreview.Text.IndexOf(vbLf, pos + 1)
        Loop While pos <> -1

    End Sub

    Private Sub HighlightText(ByVal StartAt As Integer, ByVal Length As Integer, ByVal odd As Boolean)
        txtPreview.Select(StartAt, Length)
        txtPreview.SelectionColor = Color.Black
        If odd Then
            txtPreview.SelectionIndent = 2
            txtPreview.SelectionBackColor = Color.DarkGray
        Else
            txtPreview.SelectionBackColor = Color.SlateGray
        End If
    End Sub

    ''' <summary>
    ''' Bolds one column on every preview line with the same line walk as ColorField, BoldText
    ''' making each range bold white.
    ''' </summary>
    Private Sub BoldField(ByVal startAt As Integer, ByVal Length As Integer)
        Dim pos As Integer = -1

        If txtPreview.Text.Length = 0 Then Exit Sub

        Do
            pos += 1
            Dim l As Integer = txtPreview.Text.IndexOf(vbLf, pos + 1) - pos

            If l < 0 Then l = txtPreview.Text.Length - pos
            If l >= startAt + Length Then
                BoldText(startAt - 1 + pos, Length)
            ElseIf l >= startAt Then
                BoldText(startAt - 1 + pos, l - startAt + 1)
            End If
            pos = txtPreview.Text.IndexOf(vbLf, pos + 1)
        Loop While pos <> -1

    End Sub

    Private Sub BoldText(ByVal start As Integer, ByVal len As Integer)
        txtPreview.Select(start, len)
        txtPreview.SelectionFont = _bold_fnt
        txtPreview.SelectionColor = Color.White

    End Sub

    ''' <summary>
    ''' Closes without removing _new_columns, so the added columns stay on the file.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Me.Close()
    End Sub

End Class
