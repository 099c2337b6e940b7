<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ctrlPlaylist
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.mnuItemRClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRemoveItems = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAddFiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenPlaylist = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClearList = New System.Windows.Forms.ToolStripMenuItem()
        Me.SortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSortByName = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSortByPath = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSavePlaylist = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.mnuItemRClick.SuspendLayout()
        Me.SuspendLayout()
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.Enabled = False
        Me.VScrollBar1.Location = New System.Drawing.Point(142, 0)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(18, 157)
        Me.VScrollBar1.TabIndex = 0
        '
        'mnuItemRClick
        '
        Me.mnuItemRClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRemoveItems, Me.ToolStripMenuItem1, Me.mnuAddFiles, Me.mnuOpenPlaylist, Me.ToolStripSeparator1, Me.mnuSavePlaylist, Me.ToolStripMenuItem2, Me.mnuClearList, Me.SortToolStripMenuItem})
        Me.mnuItemRClick.Name = "ContextMenuStrip1"
        Me.mnuItemRClick.Size = New System.Drawing.Size(196, 176)
        '
        'mnuRemoveItems
        '
        Me.mnuRemoveItems.Name = "mnuRemoveItems"
        Me.mnuRemoveItems.Size = New System.Drawing.Size(195, 22)
        Me.mnuRemoveItems.Text = "Remove selected items"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(192, 6)
        '
        'mnuAddFiles
        '
        Me.mnuAddFiles.Name = "mnuAddFiles"
        Me.mnuAddFiles.Size = New System.Drawing.Size(195, 22)
        Me.mnuAddFiles.Text = "Add files..."
        '
        'mnuOpenPlaylist
        '
        Me.mnuOpenPlaylist.Name = "mnuOpenPlaylist"
        Me.mnuOpenPlaylist.Size = New System.Drawing.Size(195, 22)
        Me.mnuOpenPlaylist.Text = "Add playlist..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(192, 6)
        '
        'mnuClearList
        '
        Me.mnuClearList.Name = "mnuClearList"
        Me.mnuClearList.Size = New System.Drawing.Size(195, 22)
        Me.mnuClearList.Text = "Clear list"
        '
        'SortToolStripMenuItem
        '
        Me.SortToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSortByName, Me.mnuSortByPath})
        Me.SortToolStripMenuItem.Name = "SortToolStripMenuItem"
        Me.SortToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.SortToolStripMenuItem.Text = "Sort"
        '
        'mnuSortByName
        '
        Me.mnuSortByName.Name = "mnuSortByName"
        Me.mnuSortByName.Size = New System.Drawing.Size(139, 22)
        Me.mnuSortByName.Text = "By Name"
        '
        'mnuSortByPath
        '
        Me.mnuSortByPath.Name = "mnuSortByPath"
        Me.mnuSortByPath.Size = New System.Drawing.Size(139, 22)
        Me.mnuSortByPath.Text = "By file path"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(192, 6)
        '
        'mnuSavePlaylist
        '
        Me.mnuSavePlaylist.Name = "mnuSavePlaylist"
        Me.mnuSavePlaylist.Size = New System.Drawing.Size(195, 22)
        Me.mnuSavePlaylist.Text = "Save playlist..."
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "m3u"
        Me.SaveFileDialog1.Filter = "Playlist|*.m3u"
        Me.SaveFileDialog1.Title = "Save playlist"
        '
        'ctrlPlaylist
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.VScrollBar1)
        Me.DoubleBuffered = True
        Me.Name = "ctrlPlaylist"
        Me.Size = New System.Drawing.Size(160, 157)
        Me.mnuItemRClick.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents VScrollBar1 As VScrollBar
    Friend WithEvents mnuItemRClick As ContextMenuStrip
    Friend WithEvents mnuRemoveItems As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents mnuAddFiles As ToolStripMenuItem
    Friend WithEvents mnuOpenPlaylist As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents mnuClearList As ToolStripMenuItem
    Friend WithEvents SortToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuSortByName As ToolStripMenuItem
    Friend WithEvents mnuSortByPath As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents mnuSavePlaylist As ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
End Class
