<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class waveformViewer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.mnuPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuResetMarks = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClearLoop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopup.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuPopup
        '
        Me.mnuPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuResetMarks, Me.ToolStripMenuItem1, Me.mnuClearLoop})
        Me.mnuPopup.Name = "mnuPopup"
        Me.mnuPopup.Size = New System.Drawing.Size(145, 54)
        '
        'mnuResetMarks
        '
        Me.mnuResetMarks.Name = "mnuResetMarks"
        Me.mnuResetMarks.Size = New System.Drawing.Size(144, 22)
        Me.mnuResetMarks.Text = "Reset marks"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(141, 6)
        Me.ToolStripMenuItem1.Visible = False
        '
        'mnuClearLoop
        '
        Me.mnuClearLoop.Name = "mnuClearLoop"
        Me.mnuClearLoop.Size = New System.Drawing.Size(152, 22)
        Me.mnuClearLoop.Text = "Clear Loop"
        '
        'waveformViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = Me.mnuPopup
        Me.DoubleBuffered = True
        Me.Name = "waveformViewer"
        Me.Size = New System.Drawing.Size(319, 117)
        Me.mnuPopup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuResetMarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClearLoop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator

End Class
