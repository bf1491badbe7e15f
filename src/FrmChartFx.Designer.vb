<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmChartFx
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
        Me.FatTabCnt = New FarsiLibrary.Win.FATabStrip()
        Me.SuspendLayout()
        '
        'FatTabCnt
        '
        Me.FatTabCnt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FatTabCnt.Name = "FatTabCnt"
        '
        'FrmChartFx
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.FatTabCnt)
        Me.Name = "FrmChartFx"
        Me.Text = "PELRAVEL Visualizer"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FatTabCnt As FarsiLibrary.Win.FATabStrip
End Class
