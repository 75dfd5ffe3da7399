<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TGraphPanel1 = New DemoNevronChartBorderBug.tGraphPanel()
        Me.SuspendLayout()
        '
        'TGraphPanel1
        '
        Me.TGraphPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TGraphPanel1.Location = New System.Drawing.Point(20, 20)
        Me.TGraphPanel1.Name = "TGraphPanel1"
        Me.TGraphPanel1.PanelFullView = Nothing
        Me.TGraphPanel1.SelectedSubpile = Nothing
        Me.TGraphPanel1.Size = New System.Drawing.Size(982, 416)
        Me.TGraphPanel1.TabIndex = 0
        Me.TGraphPanel1.TopYardPartView = Nothing
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1022, 456)
        Me.Controls.Add(Me.TGraphPanel1)
        Me.Name = "FormMain"
        Me.Padding = New System.Windows.Forms.Padding(20)
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TGraphPanel1 As DemoNevronChartBorderBug.tGraphPanel

End Class
