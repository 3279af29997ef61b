''' <summary>
''' Per-row corrections for all data sources of one schema. AddCorrection merges entries by row
''' and source, and EffectiveCorrections folds the list down to one correction per row of each source.
''' </summary>
Public Class CorrectionCollection
    Inherits List(Of IValueCorrection)

    ''' <summary>
    ''' Supplies the data sources that Apply walks; corrections are matched to sources by alias, not
    ''' through this field.
    ''' </summary>
    Private _schema As FlatFileSchema

    Public Sub New(ByVal schema As FlatFileSchema)
        _schema = schema
    End Sub

    ''' <summary>
    ''' Returns the first stored Delete for this source alias and row, cast to
    ''' DeleteRecordCorrection, or Nothing; IsDeletedRow relies on that Nothing.
    ''' </summary>
    Public Function DeleteCorrection(ByVal dataSource As DataSources.DataSource, ByVal rowNumber As Integer) As DeleteRecordCorrection
        With Me
            For Each correction As IValueCorrection In Me
                If dataSource.SameAliasWith(correction.DataSource) AndAlso correction.CorrectionType = EnumCorrectionType.Delete _
                AndAlso rowNumber = correction.Row AndAlso correction.CorrectionType = EnumCorrectionType.Delete Then
                    Return CType(correction, DeleteRecordCorrection)
                End If
            Next
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Every stored entry with the same row and source alias goes through the new correction's
    ''' MasterCorrection. Example: with Update r5 stored, adding Delete r5 makes the Delete master.
    ''' It differs from the stored entry and is a Delete, so the update stays and the Delete is
    ''' appended, giving [Update r5, Delete r5].
    ''' </summary>
    Public Sub AddCorrection(ByVal correction As IValueCorrection)
        With Me
            Dim correctionsToAdd As New List(Of IValueCorrection), correctionsToRemove As New List(Of IValueCorrection)
            Dim lastMasterCorrection As IValueCorrection = Nothing

            For Each existingCorrection As IValueCorrection In Me
                ' Existing entries are matched on row number and source alias.
                If existingCorrection.Row = correction.Row AndAlso correction.DataSource.SameAliasWith(existingCorrection.DataSource) Then
                    lastMasterCorrection = correction.MasterCorrection(existingCorrection)
                    ' When the master is the stored entry itself, as when a newer update was
                    ' combined into it, nothing is swapped in the list.
                    If existingCorrection.Equals(lastMasterCorrection) = False Then
                        If lastMasterCorrection.CorrectionType <> EnumCorrectionType.Delete Then
                            correctionsToRemove.Add(existingCorrection)
                        End If
                        correctionsToAdd.Add(lastMasterCorrection)
                    End If
                End If
            Next

            ' Removals and additions wait until enumeration ends, because changing a List while
            ' For Each walks it throws InvalidOperationException.
            For Each correctionToRemove As IValueCorrection In correctionsToRemove
                .Remove(correctionToRemove)
            Next

            For Each correctionToAdd As IValueCorrection In correctionsToAdd
                .Add(correctionToAdd)
            Next

            ' Example: stored Update r5 "1"→"2" plus new Update r5 "2"→"1" combines the stored
            ' object to "1"→"1". That no longer changes the record, so it is removed. With no
            ' match, the new correction is stored only if it changes the record.
            If lastMasterCorrection IsNot Nothing Then
                If lastMasterCorrection.ChangesOriginalRecord = False Then
                    .Remove(lastMasterCorrection)
                End If
            ElseIf correction.ChangesOriginalRecord Then
                .Add(correction)
            End If

        End With
    End Sub

    Public Function CountRowsWithChanges() As Integer
        Throw New NotImplementedException
    End Function

    Public Function IsDeletedRow(ByVal dataSource As DataSources.DataSource, ByVal rowInFile As Integer) As Boolean
        Return Me.DeleteCorrection(dataSource, rowInFile) IsNot Nothing
    End Function

    ''' <summary>
    ''' Returns OldValue from the first Update on this row and column source alias that has a
    ''' replacement for that same column object, else Nothing.
    ''' </summary>
    Public Function OldValue(ByVal row As Integer, ByVal column As DataSources.DataColumn) As String
        With Me
            For Each correction As IValueCorrection In Me
                If correction.DataSource.SameAliasWith(column.DataSource) AndAlso (correction.Row = row And correction.CorrectionType = EnumCorrectionType.Update) Then
                    With CType(correction, UpdateRecordCorrection)
                        If .Replacement(column) IsNot Nothing Then
                            Return .Replacement(column).OldValue
                        End If
                    End With
                End If
            Next
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Entries for one row of one source are folded in list order, each later entry acting as master over the
    ''' result so far. Combining mutates the stored update objects. Example: [Update r5, Delete
    ''' r5, Update r7] gives [Delete r5, Update r7].
    ''' </summary>
    Public Function EffectiveCorrections() As IList(Of IValueCorrection)
        Dim masterCorrection As IValueCorrection
        Dim correctionsResult As New List(Of IValueCorrection)
        ' Positions already folded into an earlier group, so each row and alias pair is emitted
        ' once, at the place of its first entry.
        Dim correctionIndexesHandled As New List(Of Integer)

        For correctionIndex As Integer = 0 To (Me.Count - 1)
            If correctionIndexesHandled.Contains(correctionIndex) = False Then
                masterCorrection = Me(correctionIndex)
                For nextCorrectionIndex As Integer = correctionIndex + 1 To (Me.Count - 1)
                    ' Matching compares against the group's first entry, while the master chains
                    ' through every later match in list order.
                    If Me(correctionIndex).Row = Me(nextCorrectionIndex).Row AndAlso Me(correctionIndex).DataSource.SameAliasWith(Me(nextCorrectionIndex).DataSource) Then
                        masterCorrection = Me(nextCorrectionIndex).MasterCorrection(masterCorrection)
                        correctionIndexesHandled.Add(nextCorrectionIndex)
                    End If
                Next

                ' A group whose folded result no longer changes the record, such as an update set
                ' back to its old value, is left out.
                If masterCorrection.ChangesOriginalRecord Then
                    correctionsResult.Add(masterCorrection)
                End If
            End If
        Next

        Return correctionsResult
    End Function

    Public Function EffectiveCount() As Integer
        Return EffectiveCorrections().Count
    End Function

    ''' <summary>
    ''' For each schema source, replaces its correction set with the effective corrections of the
    ''' same alias, then applies them.
    ''' </summary>
    Public Sub Apply()
        For Each source As DataSources.DataSource In _schema.DataSources
            source.ClearCorrections()

            For Each correction As IValueCorrection In Me.EffectiveCorrections
                If source.SameAliasWith(correction.DataSource) Then
                    source.AddCorrection(correction)
                End If
            Next

            ' A failure is traced with the source alias and rethrown, so sources after it are not
            ' processed.
            Try
                source.ApplyCorrections()
            Catch ex As Exception
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, "Failed to apply corrections to the datasource: " & source.AliasName & ".", "Error")
                Trace.WriteLineIf(GlobalErr.DefaultSwitch.TraceError, ex.Message(), "Error")
                Throw
            End Try

        Next
    End Sub
End Class
