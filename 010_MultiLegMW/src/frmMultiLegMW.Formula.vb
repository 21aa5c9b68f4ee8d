''' <summary>
''' The market watch's formula builder: "Add Formula" on the grid's menu opens it, offering the
''' watch's formula columns by name; a formula saved on the server comes back as a column when the
''' watch is loaded again.
''' </summary>
Partial Public Class frmMultiLegMW

    Private WithEvents mfrmFormulaBuilder As frmFormulaBuilder

    Private Sub frmMultiLegMW_LoadFormula(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        mctlMarketWatch.ContextMenuStrip = New ContextMenuStrip()
        mctlMarketWatch.ContextMenuStrip.Items.Add("Add &Formula", Nothing, Sub() OpenFormulaBuilder())
    End Sub

    Public Function OpenFormulaBuilder() As frmFormulaBuilder
        mfrmFormulaBuilder = New frmFormulaBuilder()
        If mobjHelper IsNot Nothing Then
            For Each lobjColumn As MWColumn In mobjHelper.MW_Formula_Columns
                mfrmFormulaBuilder.FormulaColl(lobjColumn.Name) = New struFormula With {.strFormulaName = lobjColumn.Name, .strFormula = lobjColumn.FormulaText}
            Next
        End If
        mfrmFormulaBuilder.MdiParent = MdiParent
        mfrmFormulaBuilder.Show()
        Return mfrmFormulaBuilder
    End Function

    Private Sub mfrmFormulaBuilder_Save(ByVal lobjFormulaData As FormulaData) Handles mfrmFormulaBuilder.Save
        LoadMarketWatch()
    End Sub

End Class
