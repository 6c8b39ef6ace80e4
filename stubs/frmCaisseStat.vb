' Stand-in for the host's register search over a period (Syvoza.slCaisse.frmCaisseStat).
Imports System.Data.Common
Imports System.Drawing
Imports System.Windows.Forms

Namespace Syvoza.slCaisse
    Public Class frmCaisseStat
        Inherits Form

        Public WithEvents szDialog As New C1.Win.C1Sizer.C1Sizer With {.Dock = DockStyle.Fill}
        Public WithEvents C1StatusBar1 As New C1.Win.C1Ribbon.C1StatusBar With {.Dock = DockStyle.Bottom, .Height = 22}
        Public WithEvents elemSel As New elemPeriode With {.Location = New Point(11, 8), .Size = New Size(256, 45)}
        Public WithEvents gbResult As New GroupBox With {.Text = "Caisses"}
        Public WithEvents fgResult As New C1.Win.C1FlexGrid.C1FlexGrid With {.Dock = DockStyle.Fill}
        Public WithEvents btSearch As New Button With {.Text = "Rechercher", .Location = New Point(280, 12), .Size = New Size(120, 31)}
        Public WithEvents btPrint As New Button With {.Text = "Imprimer", .Location = New Point(280, 59), .Size = New Size(120, 31)}
        Public WithEvents btClose As New Button With {.Text = "Fermer", .Location = New Point(280, 246), .Size = New Size(120, 31)}
        Public WithEvents lblNoResult As New Label With {.Text = "Aucune caisse sur cette période.", .Location = New Point(280, 100), .AutoSize = True, .Visible = False}
        Public WithEvents tTip As New ToolTip

        Public Sub New()
            For Each caption As String In {"Date", "Magasin", "Tickets", "Caisse"}
                fgResult.Columns.Add(caption, caption)
            Next
            gbResult.Controls.Add(fgResult)
            szDialog.Controls.AddRange({elemSel, gbResult, btSearch, btPrint, btClose, lblNoResult})
            Controls.AddRange({szDialog, C1StatusBar1})
            Text = "Recherche de caisses"
        End Sub

        ''' <summary>Lists the registers of the period, one row each, the register's id in column 4.</summary>
        Private Sub btSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSearch.Click
            fgResult.Rows.Count = 1
            Using cx As DbConnection = DbProviderFactories.GetFactory("System.Data.SqlServerCe.3.5").CreateConnection()
                cx.ConnectionString = slConnect.defs.gDBConfigMgr.cxString
                cx.Open()
                Dim cmd As DbCommand = cx.CreateCommand()
                cmd.CommandText = "SELECT date, idMag, (SELECT COUNT(*) FROM Ticket WHERE idCaisse = Caisse.id), id FROM Caisse WHERE date >= ? AND date < ? ORDER BY date, id"
                For Each day As Date In {elemSel.dtFrom.Value, elemSel.dtTo.Value.AddDays(1)}
                    Dim p As DbParameter = cmd.CreateParameter()
                    ' DateTimePicker.Value also carries the time of day, and the yyyy-MM-dd text
                    ' drops it, so with the day after dtTo as the excluded upper bound both chosen
                    ' days are searched whole.
                    p.Value = day.ToString("yyyy-MM-dd")
                    cmd.Parameters.Add(p)
                Next
                Using r As DbDataReader = cmd.ExecuteReader()
                    While r.Read()
                        Dim row As Integer = fgResult.Rows.Count
                        fgResult.Rows.Count = row + 1
                        fgResult.Item(row, 1) = r.GetDateTime(0).ToShortDateString()
                        For col As Integer = 2 To 4
                            fgResult.Item(row, col) = r.GetInt32(col - 1)
                        Next
                    End While
                End Using
            End Using
            lblNoResult.Visible = fgResult.Rows.Count = 1
        End Sub

        Private Sub btClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClose.Click
            Close()
        End Sub
    End Class

    ''' <summary>The period: from dtFrom to dtTo, both days included.</summary>
    Public Class elemPeriode
        Inherits FlowLayoutPanel
        Public dtFrom As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 110}
        Public dtTo As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 110}

        Public Sub New()
            Controls.AddRange({dtFrom, dtTo})
        End Sub
    End Class
End Namespace
