''' <summary>
''' A Word task pane that turns merge-field requests from the hosted distribution pane into
''' MERGEFIELD codes at the cursor, and keeps its caption and a ribbon button in step. On insert,
''' the selection, active document and its Fields collection are fetched, used and released in a
''' Finally block. Known read-only or locked errors become message boxes; any other error is
''' rethrown. The caption comes from a label at load and before showing, and is replaced whenever
''' the hosted pane asks.
''' </summary>
Public Class DistributionADXWordTaskPane

    Private Sub DistributionPane1_PasteMergeCode(ByVal field As Fundamentals.Model.MetaForms.Field) Handles DistributionPane1.MergeCodePasteRequested
        Dim selection As Word.Selection = Nothing
        Dim doc As Word.Document = Nothing
        Dim mergeCodeFields As Word.Fields = Nothing
        Try
            If Me.AddinModule.WordApp IsNot Nothing Then selection = Me.AddinModule.WordApp.Selection
            If selection IsNot Nothing Then
                Try

                    doc = Me.AddinModule.WordApp.ActiveDocument

                    mergeCodeFields = doc.Fields
                    Dim mergeCode As String
                    ' User merge fields use the name of the built-in enum member that FieldId
                    ' casts to; every other field type uses its own Name.
                    If field.Type = Fundamentals.Enums.Designer.BaseFieldType.UserMergeField Then
                        Dim gartaniaBuiltInField As Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField = CType(field.FieldId, Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField)

                        mergeCode = gartaniaBuiltInField.ToString()
                    Else
                        mergeCode = field.Name
                    End If

                    ' The final True keeps the formatting of the selection range in the inserted
                    ' field.
                    mergeCodeFields.Add(selection.Range, Word.WdFieldType.wdFieldMergeField, mergeCode, True)
                Catch ex As Exception
                    ' Errors are told apart only by matching Word's message text, so a reworded
                    ' message falls through to the rethrow.
                    If ex.Message.ToString.Contains("available for reading") Then
                        MsgBox(GartaNia.Client.Label.GetLabel("@PL_DocumentReadOnlu"), MsgBoxStyle.Exclamation, "GartaNia")
                    ElseIf ex.Message.ToString.Contains("This command is not available") Then
                        MsgBox(GartaNia.Client.Label.GetLabel("@General_DocumentIsSignedOrLocked"), MsgBoxStyle.Exclamation, "GartaNia")
                    Else
                        Throw ex
                    End If
                End Try
            Else
                ' Selection stays Nothing when WordApp is missing, so this prompt also covers that
                ' case.
                MsgBox(GartaNia.Client.Label.GetLabel("@PL_PlaceCursorAndTryAgain"), MsgBoxStyle.OkOnly, "GartaNia")
            End If
        Finally
            ' Each reference is checked because an exception can occur before it is assigned.
            If mergeCodeFields IsNot Nothing Then
                Marshal.ReleaseComObject(mergeCodeFields)
            End If
            If selection IsNot Nothing Then
                Marshal.ReleaseComObject(selection)
            End If
            If doc IsNot Nothing Then
                Marshal.ReleaseComObject(doc)
            End If
        End Try
    End Sub

    Private Sub DistributionADXWordTaskPane_ADXBeforeTaskPaneShow(ByVal sender As Object, ByVal e As AddinExpress.WD.ADXBeforeTaskPaneShowEventArgs) Handles Me.ADXBeforeTaskPaneShow
        ' The DesignMode guard keeps the label lookup out of the designer.
        If Not Me.DesignMode Then Me.Text = Client.Label.GetLabel("@General_ABMergeFields")
    End Sub

    Private Sub DistributionADXWordTaskPane_ADXCloseButtonClick(sender As Object, e As AddinExpress.WD.ADXCloseButtonClickEventArgs) Handles Me.ADXCloseButtonClick
        ' Closing the pane makes the ribbon button visible again.
        AddinModule.DistributionMergeAdxRibbonButton.Visible = True
    End Sub

    Private Sub DistributionADXWordTaskPane_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not Me.DesignMode Then Me.Text = Client.Label.GetLabel("@General_ABMergeFields")
    End Sub

    Private Sub DistributionPane1_LabelChangeRequested(label As String) Handles DistributionPane1.LabelChangeRequested
        Me.Text = label
    End Sub

End Class
