<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileAnalyzer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tvFeatures = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'tvFeatures
        '
        Me.tvFeatures.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFeatures.Location = New System.Drawing.Point(0, 0)
        Me.tvFeatures.Name = "tvFeatures"
        Me.tvFeatures.Size = New System.Drawing.Size(284, 261)
        Me.tvFeatures.TabIndex = 0
        '
        'FileAnalyzer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.Controls.Add(Me.tvFeatures)
        Me.Name = "FileAnalyzer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FileAnalyzer"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tvFeatures As System.Windows.Forms.TreeView
End Class
