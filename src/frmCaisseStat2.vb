' Runs the export for the record selected in the result grid, identified by the integer held in
' the grid's fifth column of the current row.
Imports System.Xml.XPath
Imports Syvoza.slBase.extDefs
Imports System.Data.Linq.SqlClient
Imports Syvoza.slCaisse

Partial Public Class frmCaisseStat2

    Private Sub btExportZenvorio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btExportZenvorio.Click

        If fgResult.Rows.Count > 1 Then

            ' CInt converts column index 4 of the current row and throws if that cell holds
            ' non-numeric text.
            cCaisseExport.Export(CInt(fgResult.Item(fgResult.Row, 4)))

        End If
    End Sub


End Class
