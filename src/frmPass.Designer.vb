<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPass
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbAbrir = New System.Windows.Forms.ToolStripButton()
        Me.tsbBarras = New System.Windows.Forms.ToolStripButton()
        Me.tsbLineas = New System.Windows.Forms.ToolStripButton()
        Me.tsbTarta = New System.Windows.Forms.ToolStripButton()
        Me.tsdBurbujas = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsmRadio = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSuperficie = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmVolumen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContourGrid1 = New ContourComponents.OLAP.ContourGrid()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAbrir, Me.tsbBarras, Me.tsbLineas, Me.tsbTarta, Me.tsdBurbujas})
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'tsbAbrir
        '
        Me.tsbAbrir.Name = "tsbAbrir"
        Me.tsbAbrir.Text = "Abrir"
        '
        'tsbBarras
        '
        Me.tsbBarras.Name = "tsbBarras"
        Me.tsbBarras.Text = "Barras"
        '
        'tsbLineas
        '
        Me.tsbLineas.Name = "tsbLineas"
        Me.tsbLineas.Text = "Líneas"
        '
        'tsbTarta
        '
        Me.tsbTarta.Name = "tsbTarta"
        Me.tsbTarta.Text = "Tarta"
        '
        'tsdBurbujas
        '
        Me.tsdBurbujas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmRadio, Me.tsmSuperficie, Me.tsmVolumen})
        Me.tsdBurbujas.Name = "tsdBurbujas"
        Me.tsdBurbujas.Text = "Burbujas"
        '
        'tsmRadio
        '
        Me.tsmRadio.Name = "tsmRadio"
        Me.tsmRadio.Text = "Radio"
        '
        'tsmSuperficie
        '
        Me.tsmSuperficie.Name = "tsmSuperficie"
        Me.tsmSuperficie.Text = "Superficie"
        '
        'tsmVolumen
        '
        Me.tsmVolumen.Name = "tsmVolumen"
        Me.tsmVolumen.Text = "Volumen"
        '
        'ContourGrid1
        '
        Me.ContourGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContourGrid1.Name = "ContourGrid1"
        '
        'frmPass
        '
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.ContourGrid1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "frmPass"
        Me.Text = "PELRAVEL Visualizer"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAbrir As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbBarras As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbLineas As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbTarta As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsdBurbujas As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsmRadio As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSuperficie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmVolumen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContourGrid1 As ContourComponents.OLAP.ContourGrid
End Class
