<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCaisseStat2
    Inherits Syvoza.slCaisse.frmCaisseStat

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btExportZenvorio = New System.Windows.Forms.Button()
        Me.gbResult.SuspendLayout()
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.szDialog.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbResult
        '
        Me.gbResult.Location = New System.Drawing.Point(11, 59)
        Me.gbResult.Size = New System.Drawing.Size(256, 186)
        '
        'fgResult
        '
        Me.fgResult.Rows.Count = 3
        Me.fgResult.Rows.DefaultSize = 20
        Me.fgResult.Size = New System.Drawing.Size(252, 168)
        Me.fgResult.Tree.Column = 0
        Me.fgResult.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.None
        '
        'szDialog
        '
        Me.szDialog.Controls.Add(Me.btExportZenvorio)
        Me.szDialog.Controls.SetChildIndex(Me.btExportZenvorio, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btPrint, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btClose, 0)
        Me.szDialog.Controls.SetChildIndex(Me.btSearch, 0)
        Me.szDialog.Controls.SetChildIndex(Me.lblNoResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.gbResult, 0)
        Me.szDialog.Controls.SetChildIndex(Me.elemSel, 0)
        '
        'tTip
        '
        Me.tTip.SetToolTip(Me.btPrint, "Impression du récapitulatif de la période")
        '
        'btExportZenvorio
        '
        Me.btExportZenvorio.Location = New System.Drawing.Point(11, 246)
        Me.btExportZenvorio.Name = "btExportZenvorio"
        Me.btExportZenvorio.Size = New System.Drawing.Size(254, 31)
        Me.btExportZenvorio.TabIndex = 11
        Me.btExportZenvorio.Text = "Export ZENVORIO"
        Me.btExportZenvorio.UseVisualStyleBackColor = True
        '
        'frmCaisseStat2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(759, 307)
        Me.Name = "frmCaisseStat2"
        Me.gbResult.ResumeLayout(False)
        CType(Me.fgResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.szDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.szDialog.ResumeLayout(False)
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btExportZenvorio As System.Windows.Forms.Button
End Class
