<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReporte
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents crReporte As CrystalDecisions.Windows.Forms.CrystalReportViewer
    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse en el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.crReporte = New CrystalDecisions.Windows.Forms.CrystalReportViewer
        Me.SuspendLayout()
        '
        'crReporte
        '
        Me.crReporte.ActiveViewIndex = -1
        Me.crReporte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crReporte.Cursor = System.Windows.Forms.Cursors.Default
        Me.crReporte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.crReporte.Location = New System.Drawing.Point(0, 0)
        Me.crReporte.Name = "crReporte"
        Me.crReporte.ShowParameterPanelButton = False
        Me.crReporte.ShowRefreshButton = False
        Me.crReporte.Size = New System.Drawing.Size(501, 271)
        Me.crReporte.TabIndex = 1
        Me.crReporte.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        '
        'frmReporte
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(501, 271)
        Me.Controls.Add(Me.crReporte)
        Me.Name = "frmReporte"
        Me.Text = "Listado"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
