Partial Public Class frmPlayer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releasing the owned windows (the library) makes Mono lay the form out again. Run from the
        ' finalizer, that layout can meet GDI+ objects already finalized and throw, so none is done
        ' while the form goes away.
        Me.SuspendLayout()
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerPlayback = New System.Windows.Forms.Timer(Me.components)
        Me.TimerRMSLevel = New System.Windows.Forms.Timer(Me.components)
        Me.TimerWelcome = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMoveForm = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.SavePresetDialog = New System.Windows.Forms.SaveFileDialog()
        Me.mnuHelp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuHelp1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKeyb1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVideo1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVideo2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEQPreset = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSavePreset = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ComboGlobalPresets = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSplitButton2 = New System.Windows.Forms.ToolStripSplitButton()
        Me.SaveAsNewPresetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowLibraryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearRecordedDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblAppTitle = New System.Windows.Forms.Label()
        Me.lblhelp = New System.Windows.Forms.Label()
        Me.btnTopMost = New System.Windows.Forms.Button()
        Me.btnOptions = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TimeDisplay = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblLength = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblRepeat = New System.Windows.Forms.Label()
        Me.picRepeat = New System.Windows.Forms.PictureBox()
        Me.CtrlGradientFrame1 = New JamApp.ctrlGradientFrame()
        Me.flatBtnREWIND = New JamApp.ctrlFlatButton()
        Me.flatBtnBACK = New JamApp.ctrlFlatButton()
        Me.flatBtnPLAY = New JamApp.ctrlFlatButton()
        Me.flatBtnFORWARD = New JamApp.ctrlFlatButton()
        Me.flatBtnNEXT = New JamApp.ctrlFlatButton()
        Me.flatBtnSTOP = New JamApp.ctrlFlatButton()
        Me.BtnRec = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TrkBarVolume = New System.Windows.Forms.TrackBar()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.WaveformViewer1 = New JamApp.waveformViewer()
        Me.PictureBoxRecMap = New System.Windows.Forms.PictureBox()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.ChkDelay = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HScrDelayTime = New System.Windows.Forms.HScrollBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.HScrDelayMix = New System.Windows.Forms.HScrollBar()
        Me.ChkReverb = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.HScrReverbSize = New System.Windows.Forms.HScrollBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.HScrReverbMix = New System.Windows.Forms.HScrollBar()
        Me.ChkBassReduction = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.HScrBassIntensity = New System.Windows.Forms.HScrollBar()
        Me.ChkEQ = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboEQPreset = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HScrEQIntensity = New System.Windows.Forms.HScrollBar()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ComboMusicEQ = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.HScrVoiceRemoval = New System.Windows.Forms.HScrollBar()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.HScrollTempo = New System.Windows.Forms.HScrollBar()
        Me.btnResetTempo = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.HScrollPitch = New System.Windows.Forms.HScrollBar()
        Me.btnResetPitch = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.hscrollBalance = New System.Windows.Forms.HScrollBar()
        Me.btnResetBalance = New System.Windows.Forms.Button()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.VScrMusicLevel = New System.Windows.Forms.VScrollBar()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.VScrVoiceLevel = New System.Windows.Forms.VScrollBar()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.VuMeterMusic = New JamApp.VUMeter_UserCtrl()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.VuMeterVoice = New JamApp.VUMeter_UserCtrl()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.PbMicX1 = New JamApp.pbMicX()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.HScrMicLevel = New System.Windows.Forms.HScrollBar()
        Me.ChkMicMute = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TabControl3 = New System.Windows.Forms.TabControl()
        Me.TabEQ = New System.Windows.Forms.TabPage()
        Me.tabStem = New System.Windows.Forms.TabPage()
        Me.trkEQ1 = New System.Windows.Forms.TrackBar()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.trkEQ2 = New System.Windows.Forms.TrackBar()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.trkEQ3 = New System.Windows.Forms.TrackBar()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.trkEQ4 = New System.Windows.Forms.TrackBar()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.trkEQ5 = New System.Windows.Forms.TrackBar()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TrkGain = New System.Windows.Forms.TrackBar()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.btnEQPreset = New System.Windows.Forms.Button()
        Me.chkEnableStemSeparation = New System.Windows.Forms.CheckBox()
        Me.lblmlError = New System.Windows.Forms.Label()
        Me.trkInstVoice = New System.Windows.Forms.TrackBar()
        Me.lblStem1 = New System.Windows.Forms.Label()
        Me.trkInstDrums = New System.Windows.Forms.TrackBar()
        Me.lblStem2 = New System.Windows.Forms.Label()
        Me.trkInstBass = New System.Windows.Forms.TrackBar()
        Me.lblStem3 = New System.Windows.Forms.Label()
        Me.trkInstOther = New System.Windows.Forms.TrackBar()
        Me.lblStem4 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.chkStemOtherL = New System.Windows.Forms.CheckBox()
        Me.chkStemOtherR = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.btnShowLibrary = New System.Windows.Forms.Button()
        Me.CtrlPlaylist1 = New JamApp.ctrlPlaylist()
        Me.mnuHelp.SuspendLayout()
        Me.mnuEQPreset.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.CtrlGradientFrame1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabControl3.SuspendLayout()
        Me.TabEQ.SuspendLayout()
        Me.tabStem.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRepeat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrkBarVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxRecMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkEQ1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkEQ2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkEQ3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkEQ4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkEQ5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrkGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkInstVoice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkInstDrums, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkInstBass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkInstOther, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolTip1
        '
        '
        'TimerPlayback
        '
        Me.TimerPlayback.Interval = 100
        '
        'TimerRMSLevel
        '
        Me.TimerRMSLevel.Interval = 50
        '
        'TimerWelcome
        '
        Me.TimerWelcome.Interval = 1000
        '
        'tmrMoveForm
        '
        Me.tmrMoveForm.Interval = 500
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        Me.OpenFileDialog1.Title = "Open"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.RestoreDirectory = True
        Me.SaveFileDialog1.Title = "Save"
        '
        'SavePresetDialog
        '
        Me.SavePresetDialog.DefaultExt = "xml"
        Me.SavePresetDialog.Filter = "EQ preset|*.xml"
        Me.SavePresetDialog.Title = "Save EQ preset"
        '
        'mnuHelp
        '
        Me.mnuHelp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp1, Me.mnuKeyb1, Me.mnuVideo1, Me.mnuVideo2})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(210, 92)
        '
        'mnuHelp1
        '
        Me.mnuHelp1.Name = "mnuHelp1"
        Me.mnuHelp1.Size = New System.Drawing.Size(209, 22)
        Me.mnuHelp1.Text = "Help contents"
        '
        'mnuKeyb1
        '
        Me.mnuKeyb1.Name = "mnuKeyb1"
        Me.mnuKeyb1.Size = New System.Drawing.Size(209, 22)
        Me.mnuKeyb1.Text = "Keyboard shortcuts"
        '
        'mnuVideo1
        '
        Me.mnuVideo1.Name = "mnuVideo1"
        Me.mnuVideo1.Size = New System.Drawing.Size(209, 22)
        Me.mnuVideo1.Text = "Video: JamApp overview"
        '
        'mnuVideo2
        '
        Me.mnuVideo2.Name = "mnuVideo2"
        Me.mnuVideo2.Size = New System.Drawing.Size(209, 22)
        Me.mnuVideo2.Text = "Video: Stereo balance"
        '
        'mnuEQPreset
        '
        Me.mnuEQPreset.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.mnuSavePreset})
        Me.mnuEQPreset.Name = "mnuEQPreset"
        Me.mnuEQPreset.Size = New System.Drawing.Size(160, 32)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(156, 6)
        '
        'mnuSavePreset
        '
        Me.mnuSavePreset.Name = "mnuSavePreset"
        Me.mnuSavePreset.Size = New System.Drawing.Size(159, 22)
        Me.mnuSavePreset.Text = "Save preset..."
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSplitButton1, Me.ToolStripButton3, Me.ToolStripSeparator1, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripSeparator2, Me.ToolStripLabel1, Me.ComboGlobalPresets, Me.ToolStripButton4, Me.ToolStripSplitButton2, Me.ToolStripDropDownButton1, Me.ToolStripDropDownButton2})
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 140)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(960, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(75, 22)
        Me.ToolStripButton1.Text = "New project"
        Me.ToolStripButton1.ToolTipText = "Start a new, empty project"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripButton2.Text = "Open project..."
        Me.ToolStripButton2.ToolTipText = "Open a saved project"
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsToolStripMenuItem})
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(88, 22)
        Me.ToolStripSplitButton1.Text = "Save project"
        Me.ToolStripSplitButton1.ToolTipText = "Save the project (arrow: Save as...)"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SaveAsToolStripMenuItem.Text = "Save as..."
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(80, 22)
        Me.ToolStripButton3.Text = "Export mix..."
        Me.ToolStripButton3.ToolTipText = "Export the music and voice mix to an audio file"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(40, 22)
        Me.ToolStripButton6.Text = "Undo"
        Me.ToolStripButton6.ToolTipText = "Undo the last recording change"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(38, 22)
        Me.ToolStripButton7.Text = "Redo"
        Me.ToolStripButton7.ToolTipText = "Redo the last undone recording change"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(42, 22)
        Me.ToolStripLabel1.Text = "Preset:"
        '
        'ComboGlobalPresets
        '
        Me.ComboGlobalPresets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboGlobalPresets.Name = "ComboGlobalPresets"
        Me.ComboGlobalPresets.Size = New System.Drawing.Size(150, 25)
        Me.ComboGlobalPresets.ToolTipText = "Settings preset"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(72, 22)
        Me.ToolStripButton4.Text = "Load preset"
        Me.ToolStripButton4.ToolTipText = "Apply the selected preset to the project"
        '
        'ToolStripSplitButton2
        '
        Me.ToolStripSplitButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsNewPresetToolStripMenuItem})
        Me.ToolStripSplitButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton2.Name = "ToolStripSplitButton2"
        Me.ToolStripSplitButton2.Size = New System.Drawing.Size(84, 22)
        Me.ToolStripSplitButton2.Text = "Save preset"
        Me.ToolStripSplitButton2.ToolTipText = "Save the voice effects as a new preset"
        '
        'SaveAsNewPresetToolStripMenuItem
        '
        Me.SaveAsNewPresetToolStripMenuItem.Name = "SaveAsNewPresetToolStripMenuItem"
        Me.SaveAsNewPresetToolStripMenuItem.Size = New System.Drawing.Size(200, 22)
        Me.SaveAsNewPresetToolStripMenuItem.Text = "Save as new preset..."
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.ToolStripSeparator4, Me.ShowLibraryToolStripMenuItem, Me.ToolStripSeparator5, Me.ProjectToolStripMenuItem})
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(49, 22)
        Me.ToolStripDropDownButton1.Text = "Tools"
        Me.ToolStripDropDownButton1.ToolTipText = "Settings, library and project tools"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.SettingsToolStripMenuItem.Text = "Settings..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(177, 6)
        '
        'ShowLibraryToolStripMenuItem
        '
        Me.ShowLibraryToolStripMenuItem.Name = "ShowLibraryToolStripMenuItem"
        Me.ShowLibraryToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ShowLibraryToolStripMenuItem.Text = "Show library"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(177, 6)
        '
        'ProjectToolStripMenuItem
        '
        Me.ProjectToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearRecordedDataToolStripMenuItem})
        Me.ProjectToolStripMenuItem.Name = "ProjectToolStripMenuItem"
        Me.ProjectToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ProjectToolStripMenuItem.Text = "Project"
        '
        'ClearRecordedDataToolStripMenuItem
        '
        Me.ClearRecordedDataToolStripMenuItem.Name = "ClearRecordedDataToolStripMenuItem"
        Me.ClearRecordedDataToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ClearRecordedDataToolStripMenuItem.Text = "Clear recorded data"
        '
        'ToolStripDropDownButton2
        '
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.ToolStripSeparator3, Me.AboutToolStripMenuItem})
        Me.ToolStripDropDownButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        Me.ToolStripDropDownButton2.Size = New System.Drawing.Size(45, 22)
        Me.ToolStripDropDownButton2.Text = "Help"
        Me.ToolStripDropDownButton2.ToolTipText = "Help and information"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(157, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.AboutToolStripMenuItem.Text = "About JamApp..."
        '
        'lblAppTitle
        '
        Me.lblAppTitle.AutoSize = True
        Me.lblAppTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblAppTitle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAppTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppTitle.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblAppTitle.Location = New System.Drawing.Point(10, 10)
        Me.lblAppTitle.Name = "lblAppTitle"
        Me.lblAppTitle.Size = New System.Drawing.Size(104, 20)
        Me.lblAppTitle.TabIndex = 1
        Me.lblAppTitle.Text = "JamApp v1.2"
        Me.ToolTip1.SetToolTip(Me.lblAppTitle, "About JamApp")
        '
        'lblhelp
        '
        Me.lblhelp.AutoSize = True
        Me.lblhelp.BackColor = System.Drawing.Color.Transparent
        Me.lblhelp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblhelp.Location = New System.Drawing.Point(392, 13)
        Me.lblhelp.Name = "lblhelp"
        Me.lblhelp.Size = New System.Drawing.Size(29, 13)
        Me.lblhelp.TabIndex = 2
        Me.lblhelp.Text = "Help"
        Me.ToolTip1.SetToolTip(Me.lblhelp, "Help, keyboard shortcuts and videos")
        '
        'btnTopMost
        '
        Me.btnTopMost.Location = New System.Drawing.Point(436, 8)
        Me.btnTopMost.Name = "btnTopMost"
        Me.btnTopMost.Size = New System.Drawing.Size(70, 23)
        Me.btnTopMost.TabIndex = 3
        Me.btnTopMost.Text = "On top"
        Me.btnTopMost.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnTopMost, "Keep the player above other windows")
        '
        'btnOptions
        '
        Me.btnOptions.Location = New System.Drawing.Point(512, 8)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(74, 23)
        Me.btnOptions.TabIndex = 4
        Me.btnOptions.Text = "Options..."
        Me.btnOptions.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnOptions, "Sound device and library settings")
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Silver
        Me.PictureBox1.Location = New System.Drawing.Point(10, 36)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(576, 1)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'TimeDisplay
        '
        Me.TimeDisplay.AutoSize = False
        Me.TimeDisplay.BackColor = System.Drawing.Color.Transparent
        Me.TimeDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeDisplay.ForeColor = System.Drawing.Color.DarkBlue
        Me.TimeDisplay.Location = New System.Drawing.Point(8, 42)
        Me.TimeDisplay.Name = "TimeDisplay"
        Me.TimeDisplay.Size = New System.Drawing.Size(230, 46)
        Me.TimeDisplay.TabIndex = 6
        Me.TimeDisplay.Text = "00:00"
        Me.TimeDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.ForeColor = System.Drawing.Color.DimGray
        Me.Label20.Location = New System.Drawing.Point(250, 50)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(40, 13)
        Me.Label20.TabIndex = 7
        Me.Label20.Text = "Status"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.ForeColor = System.Drawing.Color.DimGray
        Me.Label21.Location = New System.Drawing.Point(250, 70)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(28, 13)
        Me.Label21.TabIndex = 8
        Me.Label21.Text = "Info"
        '
        'lblLength
        '
        Me.lblLength.AutoSize = True
        Me.lblLength.BackColor = System.Drawing.Color.Transparent
        Me.lblLength.Location = New System.Drawing.Point(12, 92)
        Me.lblLength.Name = "lblLength"
        Me.lblLength.Size = New System.Drawing.Size(43, 13)
        Me.lblLength.TabIndex = 9
        Me.lblLength.Text = "Length:"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Silver
        Me.PictureBox2.Location = New System.Drawing.Point(10, 110)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(576, 1)
        Me.PictureBox2.TabIndex = 10
        Me.PictureBox2.TabStop = False
        '
        'lblRepeat
        '
        Me.lblRepeat.AutoSize = True
        Me.lblRepeat.BackColor = System.Drawing.Color.Transparent
        Me.lblRepeat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblRepeat.ForeColor = System.Drawing.Color.Gray
        Me.lblRepeat.Location = New System.Drawing.Point(12, 116)
        Me.lblRepeat.Name = "lblRepeat"
        Me.lblRepeat.Size = New System.Drawing.Size(42, 13)
        Me.lblRepeat.TabIndex = 11
        Me.lblRepeat.Text = "Repeat"
        Me.ToolTip1.SetToolTip(Me.lblRepeat, "Repeat the current song")
        '
        'picRepeat
        '
        Me.picRepeat.BackColor = System.Drawing.Color.Transparent
        Me.picRepeat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picRepeat.Image = Global.JamApp.My.Resources.Resources.img_repeat
        Me.picRepeat.Location = New System.Drawing.Point(64, 113)
        Me.picRepeat.Name = "picRepeat"
        Me.picRepeat.Size = New System.Drawing.Size(18, 18)
        Me.picRepeat.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picRepeat.TabIndex = 12
        Me.picRepeat.TabStop = False
        Me.picRepeat.Visible = False
        Me.ToolTip1.SetToolTip(Me.picRepeat, "Repeat is on")
        '
        'CtrlGradientFrame1
        '
        Me.CtrlGradientFrame1.Controls.Add(Me.LinkLabel1)
        Me.CtrlGradientFrame1.Controls.Add(Me.Label32)
        Me.CtrlGradientFrame1.Controls.Add(Me.TrkBarVolume)
        Me.CtrlGradientFrame1.Controls.Add(Me.Label22)
        Me.CtrlGradientFrame1.Controls.Add(Me.BtnRec)
        Me.CtrlGradientFrame1.Controls.Add(Me.flatBtnSTOP)
        Me.CtrlGradientFrame1.Controls.Add(Me.flatBtnNEXT)
        Me.CtrlGradientFrame1.Controls.Add(Me.flatBtnFORWARD)
        Me.CtrlGradientFrame1.Controls.Add(Me.flatBtnPLAY)
        Me.CtrlGradientFrame1.Controls.Add(Me.flatBtnBACK)
        Me.CtrlGradientFrame1.Controls.Add(Me.flatBtnREWIND)
        Me.CtrlGradientFrame1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtrlGradientFrame1.BackColor1 = System.Drawing.Color.White
        Me.CtrlGradientFrame1.BackColor2 = System.Drawing.Color.LightSteelBlue
        Me.CtrlGradientFrame1.Location = New System.Drawing.Point(600, 4)
        Me.CtrlGradientFrame1.Name = "CtrlGradientFrame1"
        Me.CtrlGradientFrame1.ShowText = False
        Me.CtrlGradientFrame1.Size = New System.Drawing.Size(356, 132)
        Me.CtrlGradientFrame1.TabIndex = 13
        Me.CtrlGradientFrame1.Text = "Transport"
        '
        'flatBtnREWIND
        '
        Me.flatBtnREWIND.BackColor = System.Drawing.Color.Transparent
        Me.flatBtnREWIND.Image = Global.JamApp.My.Resources.Resources.iconRewind
        Me.flatBtnREWIND.Location = New System.Drawing.Point(10, 16)
        Me.flatBtnREWIND.Name = "flatBtnREWIND"
        Me.flatBtnREWIND.Size = New System.Drawing.Size(40, 40)
        Me.flatBtnREWIND.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.flatBtnREWIND, "Back to the start (at the start: previous song)")
        '
        'flatBtnBACK
        '
        Me.flatBtnBACK.BackColor = System.Drawing.Color.Transparent
        Me.flatBtnBACK.Image = Global.JamApp.My.Resources.Resources.iconBack
        Me.flatBtnBACK.Location = New System.Drawing.Point(56, 16)
        Me.flatBtnBACK.Name = "flatBtnBACK"
        Me.flatBtnBACK.Size = New System.Drawing.Size(40, 40)
        Me.flatBtnBACK.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.flatBtnBACK, "Back 10 seconds")
        '
        'flatBtnPLAY
        '
        Me.flatBtnPLAY.BackColor = System.Drawing.Color.Transparent
        Me.flatBtnPLAY.Image = Global.JamApp.My.Resources.Resources.iconPlay_trans
        Me.flatBtnPLAY.Location = New System.Drawing.Point(102, 8)
        Me.flatBtnPLAY.Name = "flatBtnPLAY"
        Me.flatBtnPLAY.Size = New System.Drawing.Size(56, 56)
        Me.flatBtnPLAY.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.flatBtnPLAY, "Play / pause")
        '
        'flatBtnFORWARD
        '
        Me.flatBtnFORWARD.BackColor = System.Drawing.Color.Transparent
        Me.flatBtnFORWARD.Image = Global.JamApp.My.Resources.Resources.iconFoward
        Me.flatBtnFORWARD.Location = New System.Drawing.Point(164, 16)
        Me.flatBtnFORWARD.Name = "flatBtnFORWARD"
        Me.flatBtnFORWARD.Size = New System.Drawing.Size(40, 40)
        Me.flatBtnFORWARD.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.flatBtnFORWARD, "Forward 10 seconds")
        '
        'flatBtnNEXT
        '
        Me.flatBtnNEXT.BackColor = System.Drawing.Color.Transparent
        Me.flatBtnNEXT.Image = Global.JamApp.My.Resources.Resources.iconNext
        Me.flatBtnNEXT.Location = New System.Drawing.Point(210, 16)
        Me.flatBtnNEXT.Name = "flatBtnNEXT"
        Me.flatBtnNEXT.Size = New System.Drawing.Size(40, 40)
        Me.flatBtnNEXT.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.flatBtnNEXT, "Next song")
        '
        'flatBtnSTOP
        '
        Me.flatBtnSTOP.BackColor = System.Drawing.Color.Transparent
        Me.flatBtnSTOP.Image = Global.JamApp.My.Resources.Resources.iconStop
        Me.flatBtnSTOP.Location = New System.Drawing.Point(256, 16)
        Me.flatBtnSTOP.Name = "flatBtnSTOP"
        Me.flatBtnSTOP.Size = New System.Drawing.Size(40, 40)
        Me.flatBtnSTOP.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.flatBtnSTOP, "Stop")
        '
        'BtnRec
        '
        Me.BtnRec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnRec.ForeColor = System.Drawing.Color.DarkRed
        Me.BtnRec.Location = New System.Drawing.Point(302, 24)
        Me.BtnRec.Name = "BtnRec"
        Me.BtnRec.Size = New System.Drawing.Size(46, 24)
        Me.BtnRec.TabIndex = 6
        Me.BtnRec.Text = "Rec"
        Me.BtnRec.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.BtnRec, "Record your voice over the music")
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Location = New System.Drawing.Point(10, 82)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(42, 13)
        Me.Label22.TabIndex = 7
        Me.Label22.Text = "Volume"
        '
        'TrkBarVolume
        '
        Me.TrkBarVolume.AutoSize = False
        Me.TrkBarVolume.LargeChange = 10
        Me.TrkBarVolume.Location = New System.Drawing.Point(60, 74)
        Me.TrkBarVolume.Maximum = 100
        Me.TrkBarVolume.Name = "TrkBarVolume"
        Me.TrkBarVolume.Size = New System.Drawing.Size(236, 36)
        Me.TrkBarVolume.TabIndex = 8
        Me.TrkBarVolume.TickFrequency = 10
        Me.TrkBarVolume.Value = 100
        Me.ToolTip1.SetToolTip(Me.TrkBarVolume, "Main volume")
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Location = New System.Drawing.Point(10, 114)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(49, 13)
        Me.Label32.TabIndex = 9
        Me.Label32.Text = "Website:"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel1.Location = New System.Drawing.Point(64, 114)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(110, 13)
        Me.LinkLabel1.TabIndex = 10
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.vendor.example"
        '
        'WaveformViewer1
        '
        Me.WaveformViewer1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WaveformViewer1.Location = New System.Drawing.Point(4, 170)
        Me.WaveformViewer1.LoopMark = -1
        Me.WaveformViewer1.Name = "WaveformViewer1"
        Me.WaveformViewer1.Size = New System.Drawing.Size(952, 110)
        Me.WaveformViewer1.TabIndex = 14
        Me.WaveformViewer1.TotalMarks = 9
        Me.ToolTip1.SetToolTip(Me.WaveformViewer1, "Waveform: drag the numbered marks, right-click for loop options")
        '
        'PictureBoxRecMap
        '
        Me.PictureBoxRecMap.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxRecMap.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PictureBoxRecMap.Location = New System.Drawing.Point(4, 284)
        Me.PictureBoxRecMap.Name = "PictureBoxRecMap"
        Me.PictureBoxRecMap.Size = New System.Drawing.Size(952, 8)
        Me.PictureBoxRecMap.TabIndex = 15
        Me.PictureBoxRecMap.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBoxRecMap, "Parts of the song with recorded voice")
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HScrollBar1.LargeChange = 10
        Me.HScrollBar1.Location = New System.Drawing.Point(4, 294)
        Me.HScrollBar1.Maximum = 10
        Me.HScrollBar1.Minimum = 0
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(952, 17)
        Me.HScrollBar1.SmallChange = 1
        Me.HScrollBar1.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.HScrollBar1, "Playback position")
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Location = New System.Drawing.Point(4, 318)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(400, 338)
        Me.TabControl1.TabIndex = 17
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.HScrEQIntensity)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.ComboEQPreset)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.ChkEQ)
        Me.TabPage1.Controls.Add(Me.HScrBassIntensity)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.ChkBassReduction)
        Me.TabPage1.Controls.Add(Me.HScrReverbMix)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.HScrReverbSize)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.ChkReverb)
        Me.TabPage1.Controls.Add(Me.HScrDelayMix)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.HScrDelayTime)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.ChkDelay)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(392, 312)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Voice FX"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label31)
        Me.TabPage2.Controls.Add(Me.btnResetBalance)
        Me.TabPage2.Controls.Add(Me.hscrollBalance)
        Me.TabPage2.Controls.Add(Me.Label30)
        Me.TabPage2.Controls.Add(Me.btnResetPitch)
        Me.TabPage2.Controls.Add(Me.HScrollPitch)
        Me.TabPage2.Controls.Add(Me.Label18)
        Me.TabPage2.Controls.Add(Me.btnResetTempo)
        Me.TabPage2.Controls.Add(Me.HScrollTempo)
        Me.TabPage2.Controls.Add(Me.Label19)
        Me.TabPage2.Controls.Add(Me.HScrVoiceRemoval)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(392, 312)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Music FX"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.PictureBox3)
        Me.TabPage4.Controls.Add(Me.VuMeterVoice)
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.VuMeterMusic)
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.Controls.Add(Me.GroupBox4)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(392, 312)
        Me.TabPage4.TabIndex = 2
        Me.TabPage4.Text = "Levels"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Label17)
        Me.TabPage5.Controls.Add(Me.ChkMicMute)
        Me.TabPage5.Controls.Add(Me.HScrMicLevel)
        Me.TabPage5.Controls.Add(Me.Label16)
        Me.TabPage5.Controls.Add(Me.PbMicX1)
        Me.TabPage5.Controls.Add(Me.Label15)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(392, 312)
        Me.TabPage5.TabIndex = 3
        Me.TabPage5.Text = "Mic"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'ChkDelay
        '
        Me.ChkDelay.AutoSize = True
        Me.ChkDelay.Location = New System.Drawing.Point(8, 8)
        Me.ChkDelay.Name = "ChkDelay"
        Me.ChkDelay.Size = New System.Drawing.Size(48, 17)
        Me.ChkDelay.TabIndex = 0
        Me.ChkDelay.Text = "Echo"
        Me.ChkDelay.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Delay (ms)"
        '
        'HScrDelayTime
        '
        Me.HScrDelayTime.LargeChange = 50
        Me.HScrDelayTime.Location = New System.Drawing.Point(118, 30)
        Me.HScrDelayTime.Maximum = 2049
        Me.HScrDelayTime.Minimum = 1
        Me.HScrDelayTime.Name = "HScrDelayTime"
        Me.HScrDelayTime.Size = New System.Drawing.Size(172, 17)
        Me.HScrDelayTime.SmallChange = 10
        Me.HScrDelayTime.TabIndex = 2
        Me.HScrDelayTime.Value = 320
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Echo mix (%)"
        '
        'HScrDelayMix
        '
        Me.HScrDelayMix.LargeChange = 10
        Me.HScrDelayMix.Location = New System.Drawing.Point(118, 50)
        Me.HScrDelayMix.Maximum = 109
        Me.HScrDelayMix.Minimum = 0
        Me.HScrDelayMix.Name = "HScrDelayMix"
        Me.HScrDelayMix.Size = New System.Drawing.Size(172, 17)
        Me.HScrDelayMix.SmallChange = 1
        Me.HScrDelayMix.TabIndex = 4
        Me.HScrDelayMix.Value = 40
        '
        'ChkReverb
        '
        Me.ChkReverb.AutoSize = True
        Me.ChkReverb.Location = New System.Drawing.Point(8, 76)
        Me.ChkReverb.Name = "ChkReverb"
        Me.ChkReverb.Size = New System.Drawing.Size(62, 17)
        Me.ChkReverb.TabIndex = 5
        Me.ChkReverb.Text = "Reverb"
        Me.ChkReverb.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 100)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Time (ms)"
        '
        'HScrReverbSize
        '
        Me.HScrReverbSize.LargeChange = 100
        Me.HScrReverbSize.Location = New System.Drawing.Point(118, 98)
        Me.HScrReverbSize.Maximum = 3099
        Me.HScrReverbSize.Minimum = 1
        Me.HScrReverbSize.Name = "HScrReverbSize"
        Me.HScrReverbSize.Size = New System.Drawing.Size(172, 17)
        Me.HScrReverbSize.SmallChange = 10
        Me.HScrReverbSize.TabIndex = 7
        Me.HScrReverbSize.Value = 1000
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Mix (dB)"
        '
        'HScrReverbMix
        '
        Me.HScrReverbMix.LargeChange = 10
        Me.HScrReverbMix.Location = New System.Drawing.Point(118, 118)
        Me.HScrReverbMix.Maximum = 9
        Me.HScrReverbMix.Minimum = -96
        Me.HScrReverbMix.Name = "HScrReverbMix"
        Me.HScrReverbMix.Size = New System.Drawing.Size(172, 17)
        Me.HScrReverbMix.SmallChange = 1
        Me.HScrReverbMix.TabIndex = 9
        '
        'ChkBassReduction
        '
        Me.ChkBassReduction.AutoSize = True
        Me.ChkBassReduction.Location = New System.Drawing.Point(8, 144)
        Me.ChkBassReduction.Name = "ChkBassReduction"
        Me.ChkBassReduction.Size = New System.Drawing.Size(118, 17)
        Me.ChkBassReduction.TabIndex = 10
        Me.ChkBassReduction.Text = "Bass reduction"
        Me.ChkBassReduction.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 168)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(58, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Gain (dB)"
        '
        'HScrBassIntensity
        '
        Me.HScrBassIntensity.LargeChange = 5
        Me.HScrBassIntensity.Location = New System.Drawing.Point(118, 166)
        Me.HScrBassIntensity.Maximum = 19
        Me.HScrBassIntensity.Minimum = -15
        Me.HScrBassIntensity.Name = "HScrBassIntensity"
        Me.HScrBassIntensity.Size = New System.Drawing.Size(172, 17)
        Me.HScrBassIntensity.SmallChange = 1
        Me.HScrBassIntensity.TabIndex = 12
        Me.HScrBassIntensity.Value = -6
        '
        'ChkEQ
        '
        Me.ChkEQ.AutoSize = True
        Me.ChkEQ.Location = New System.Drawing.Point(8, 192)
        Me.ChkEQ.Name = "ChkEQ"
        Me.ChkEQ.Size = New System.Drawing.Size(76, 17)
        Me.ChkEQ.TabIndex = 13
        Me.ChkEQ.Text = "Voice EQ"
        Me.ChkEQ.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 217)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Preset"
        '
        'ComboEQPreset
        '
        Me.ComboEQPreset.FormattingEnabled = True
        Me.ComboEQPreset.Location = New System.Drawing.Point(118, 213)
        Me.ComboEQPreset.Name = "ComboEQPreset"
        Me.ComboEQPreset.Size = New System.Drawing.Size(172, 21)
        Me.ComboEQPreset.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 242)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Intensity"
        '
        'HScrEQIntensity
        '
        Me.HScrEQIntensity.LargeChange = 2
        Me.HScrEQIntensity.Location = New System.Drawing.Point(118, 240)
        Me.HScrEQIntensity.Maximum = 13
        Me.HScrEQIntensity.Minimum = 0
        Me.HScrEQIntensity.Name = "HScrEQIntensity"
        Me.HScrEQIntensity.Size = New System.Drawing.Size(172, 17)
        Me.HScrEQIntensity.SmallChange = 1
        Me.HScrEQIntensity.TabIndex = 17
        Me.HScrEQIntensity.Value = 6
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RadioButton7)
        Me.GroupBox6.Controls.Add(Me.RadioButton6)
        Me.GroupBox6.Controls.Add(Me.RadioButton5)
        Me.GroupBox6.Controls.Add(Me.RadioButton4)
        Me.GroupBox6.Controls.Add(Me.RadioButton3)
        Me.GroupBox6.Controls.Add(Me.RadioButton2)
        Me.GroupBox6.Controls.Add(Me.RadioButton1)
        Me.GroupBox6.Location = New System.Drawing.Point(298, 6)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(88, 196)
        Me.GroupBox6.TabIndex = 18
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Voice gain"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(10, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Tag = "12"
        Me.RadioButton1.Text = "+12 dB"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(10, 44)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Tag = "9"
        Me.RadioButton2.Text = "+9 dB"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(10, 68)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Tag = "6"
        Me.RadioButton3.Text = "+6 dB"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(10, 92)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Tag = "3"
        Me.RadioButton4.Text = "+3 dB"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(10, 116)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Tag = "0"
        Me.RadioButton5.Text = "0 dB"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(10, 140)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton6.TabIndex = 5
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.Tag = "-3"
        Me.RadioButton6.Text = "-3 dB"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(10, 164)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(56, 17)
        Me.RadioButton7.TabIndex = 6
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.Tag = "-6"
        Me.RadioButton7.Text = "-6 dB"
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ComboMusicEQ)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(376, 50)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Music EQ preset"
        '
        'ComboMusicEQ
        '
        Me.ComboMusicEQ.FormattingEnabled = True
        Me.ComboMusicEQ.Location = New System.Drawing.Point(10, 19)
        Me.ComboMusicEQ.Name = "ComboMusicEQ"
        Me.ComboMusicEQ.Size = New System.Drawing.Size(240, 21)
        Me.ComboMusicEQ.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(82, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Voice removal"
        '
        'HScrVoiceRemoval
        '
        Me.HScrVoiceRemoval.LargeChange = 10
        Me.HScrVoiceRemoval.Location = New System.Drawing.Point(118, 64)
        Me.HScrVoiceRemoval.Maximum = 109
        Me.HScrVoiceRemoval.Minimum = 0
        Me.HScrVoiceRemoval.Name = "HScrVoiceRemoval"
        Me.HScrVoiceRemoval.Size = New System.Drawing.Size(266, 17)
        Me.HScrVoiceRemoval.SmallChange = 1
        Me.HScrVoiceRemoval.TabIndex = 2
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 96)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(58, 13)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "Tempo (%)"
        '
        'HScrollTempo
        '
        Me.HScrollTempo.LargeChange = 10
        Me.HScrollTempo.Location = New System.Drawing.Point(118, 94)
        Me.HScrollTempo.Maximum = 59
        Me.HScrollTempo.Minimum = -50
        Me.HScrollTempo.Name = "HScrollTempo"
        Me.HScrollTempo.Size = New System.Drawing.Size(190, 17)
        Me.HScrollTempo.SmallChange = 1
        Me.HScrollTempo.TabIndex = 4
        '
        'btnResetTempo
        '
        Me.btnResetTempo.Location = New System.Drawing.Point(314, 91)
        Me.btnResetTempo.Name = "btnResetTempo"
        Me.btnResetTempo.Size = New System.Drawing.Size(70, 23)
        Me.btnResetTempo.TabIndex = 5
        Me.btnResetTempo.Text = "Reset"
        Me.btnResetTempo.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnResetTempo, "Reset tempo")
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 126)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(106, 13)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = "Pitch (semitones)"
        '
        'HScrollPitch
        '
        Me.HScrollPitch.LargeChange = 10
        Me.HScrollPitch.Location = New System.Drawing.Point(118, 124)
        Me.HScrollPitch.Maximum = 129
        Me.HScrollPitch.Minimum = -120
        Me.HScrollPitch.Name = "HScrollPitch"
        Me.HScrollPitch.Size = New System.Drawing.Size(190, 17)
        Me.HScrollPitch.SmallChange = 1
        Me.HScrollPitch.TabIndex = 7
        '
        'btnResetPitch
        '
        Me.btnResetPitch.Location = New System.Drawing.Point(314, 121)
        Me.btnResetPitch.Name = "btnResetPitch"
        Me.btnResetPitch.Size = New System.Drawing.Size(70, 23)
        Me.btnResetPitch.TabIndex = 8
        Me.btnResetPitch.Text = "Reset"
        Me.btnResetPitch.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnResetPitch, "Reset pitch")
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(8, 156)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(46, 13)
        Me.Label30.TabIndex = 9
        Me.Label30.Text = "Balance"
        '
        'hscrollBalance
        '
        Me.hscrollBalance.LargeChange = 10
        Me.hscrollBalance.Location = New System.Drawing.Point(118, 154)
        Me.hscrollBalance.Maximum = 109
        Me.hscrollBalance.Minimum = -100
        Me.hscrollBalance.Name = "hscrollBalance"
        Me.hscrollBalance.Size = New System.Drawing.Size(190, 17)
        Me.hscrollBalance.SmallChange = 1
        Me.hscrollBalance.TabIndex = 10
        '
        'btnResetBalance
        '
        Me.btnResetBalance.Location = New System.Drawing.Point(314, 151)
        Me.btnResetBalance.Name = "btnResetBalance"
        Me.btnResetBalance.Size = New System.Drawing.Size(70, 23)
        Me.btnResetBalance.TabIndex = 11
        Me.btnResetBalance.Text = "Reset"
        Me.btnResetBalance.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnResetBalance, "Reset balance to center")
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(196, 176)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(40, 13)
        Me.Label31.TabIndex = 12
        Me.Label31.Text = "Center"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CheckBox7)
        Me.GroupBox4.Controls.Add(Me.CheckBox6)
        Me.GroupBox4.Controls.Add(Me.VScrVoiceLevel)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.VScrMusicLevel)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(176, 290)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Mix levels"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(14, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(34, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Music"
        '
        'VScrMusicLevel
        '
        Me.VScrMusicLevel.LargeChange = 10
        Me.VScrMusicLevel.Location = New System.Drawing.Point(22, 40)
        Me.VScrMusicLevel.Maximum = 109
        Me.VScrMusicLevel.Minimum = 0
        Me.VScrMusicLevel.Name = "VScrMusicLevel"
        Me.VScrMusicLevel.Size = New System.Drawing.Size(17, 180)
        Me.VScrMusicLevel.SmallChange = 1
        Me.VScrMusicLevel.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(66, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(28, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "100%"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(72, 206)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(16, 13)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "0%"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(118, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(34, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Voice"
        '
        'VScrVoiceLevel
        '
        Me.VScrVoiceLevel.LargeChange = 10
        Me.VScrVoiceLevel.Location = New System.Drawing.Point(126, 40)
        Me.VScrVoiceLevel.Maximum = 109
        Me.VScrVoiceLevel.Minimum = 0
        Me.VScrVoiceLevel.Name = "VScrVoiceLevel"
        Me.VScrVoiceLevel.Size = New System.Drawing.Size(17, 180)
        Me.VScrVoiceLevel.SmallChange = 1
        Me.VScrVoiceLevel.TabIndex = 5
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(12, 232)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(90, 17)
        Me.CheckBox6.TabIndex = 6
        Me.CheckBox6.Text = "Solo voice"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(12, 258)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(90, 17)
        Me.CheckBox7.TabIndex = 7
        Me.CheckBox7.Text = "Solo music"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(196, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(76, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Music output"
        '
        'VuMeterMusic
        '
        Me.VuMeterMusic.BackColor = System.Drawing.Color.Black
        Me.VuMeterMusic.BarShapeWidth = 2
        Me.VuMeterMusic.BarWidth = 3
        Me.VuMeterMusic.BorderColor = System.Drawing.Color.DimGray
        Me.VuMeterMusic.Color1 = System.Drawing.Color.LimeGreen
        Me.VuMeterMusic.Color2 = System.Drawing.Color.Red
        Me.VuMeterMusic.EmptyBarColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.VuMeterMusic.Location = New System.Drawing.Point(196, 38)
        Me.VuMeterMusic.MaxValue = 32767
        Me.VuMeterMusic.Name = "VuMeterMusic"
        Me.VuMeterMusic.ShowEmptyBars = True
        Me.VuMeterMusic.Size = New System.Drawing.Size(186, 18)
        Me.VuMeterMusic.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.VuMeterMusic, "Music output level")
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(196, 66)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(76, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "Voice output"
        '
        'VuMeterVoice
        '
        Me.VuMeterVoice.BackColor = System.Drawing.Color.Black
        Me.VuMeterVoice.BarShapeWidth = 2
        Me.VuMeterVoice.BarWidth = 3
        Me.VuMeterVoice.BorderColor = System.Drawing.Color.DimGray
        Me.VuMeterVoice.Color1 = System.Drawing.Color.LimeGreen
        Me.VuMeterVoice.Color2 = System.Drawing.Color.Red
        Me.VuMeterVoice.EmptyBarColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.VuMeterVoice.Location = New System.Drawing.Point(196, 84)
        Me.VuMeterVoice.MaxValue = 32767
        Me.VuMeterVoice.Name = "VuMeterVoice"
        Me.VuMeterVoice.ShowEmptyBars = True
        Me.VuMeterVoice.Size = New System.Drawing.Size(186, 18)
        Me.VuMeterVoice.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.VuMeterVoice, "Voice output level")
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Silver
        Me.PictureBox3.Location = New System.Drawing.Point(196, 112)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(186, 1)
        Me.PictureBox3.TabIndex = 5
        Me.PictureBox3.TabStop = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(244, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Sound card microphone (Windows XP mixer)"
        '
        'PbMicX1
        '
        Me.PbMicX1.Location = New System.Drawing.Point(8, 30)
        Me.PbMicX1.Name = "PbMicX1"
        Me.PbMicX1.Size = New System.Drawing.Size(68, 73)
        Me.PbMicX1.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(88, 34)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(64, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Mic volume"
        '
        'HScrMicLevel
        '
        Me.HScrMicLevel.LargeChange = 6553
        Me.HScrMicLevel.Location = New System.Drawing.Point(88, 52)
        Me.HScrMicLevel.Maximum = 72087
        Me.HScrMicLevel.Minimum = 0
        Me.HScrMicLevel.Name = "HScrMicLevel"
        Me.HScrMicLevel.Size = New System.Drawing.Size(292, 17)
        Me.HScrMicLevel.SmallChange = 655
        Me.HScrMicLevel.TabIndex = 3
        '
        'ChkMicMute
        '
        Me.ChkMicMute.AutoSize = True
        Me.ChkMicMute.Location = New System.Drawing.Point(88, 78)
        Me.ChkMicMute.Name = "ChkMicMute"
        Me.ChkMicMute.Size = New System.Drawing.Size(125, 17)
        Me.ChkMicMute.TabIndex = 4
        Me.ChkMicMute.Text = "Mute microphone"
        Me.ChkMicMute.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 114)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(358, 13)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "Sets the input level of the system mixer's microphone line."
        '
        'TabControl3
        '
        Me.TabControl3.Controls.Add(Me.TabEQ)
        Me.TabControl3.Controls.Add(Me.tabStem)
        Me.TabControl3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl3.Location = New System.Drawing.Point(408, 318)
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.SelectedIndex = 0
        Me.TabControl3.Size = New System.Drawing.Size(280, 338)
        Me.TabControl3.TabIndex = 18
        '
        'TabEQ
        '
        Me.TabEQ.Controls.Add(Me.btnEQPreset)
        Me.TabEQ.Controls.Add(Me.Label29)
        Me.TabEQ.Controls.Add(Me.TrkGain)
        Me.TabEQ.Controls.Add(Me.Label28)
        Me.TabEQ.Controls.Add(Me.trkEQ5)
        Me.TabEQ.Controls.Add(Me.Label27)
        Me.TabEQ.Controls.Add(Me.trkEQ4)
        Me.TabEQ.Controls.Add(Me.Label26)
        Me.TabEQ.Controls.Add(Me.trkEQ3)
        Me.TabEQ.Controls.Add(Me.Label25)
        Me.TabEQ.Controls.Add(Me.trkEQ2)
        Me.TabEQ.Controls.Add(Me.Label24)
        Me.TabEQ.Controls.Add(Me.trkEQ1)
        Me.TabEQ.Location = New System.Drawing.Point(4, 22)
        Me.TabEQ.Name = "TabEQ"
        Me.TabEQ.Padding = New System.Windows.Forms.Padding(3)
        Me.TabEQ.Size = New System.Drawing.Size(272, 312)
        Me.TabEQ.TabIndex = 0
        Me.TabEQ.Text = "EQ"
        Me.TabEQ.UseVisualStyleBackColor = True
        '
        'tabStem
        '
        Me.tabStem.Controls.Add(Me.chkStemOtherR)
        Me.tabStem.Controls.Add(Me.chkStemOtherL)
        Me.tabStem.Controls.Add(Me.Label36)
        Me.tabStem.Controls.Add(Me.lblStem4)
        Me.tabStem.Controls.Add(Me.trkInstOther)
        Me.tabStem.Controls.Add(Me.lblStem3)
        Me.tabStem.Controls.Add(Me.trkInstBass)
        Me.tabStem.Controls.Add(Me.lblStem2)
        Me.tabStem.Controls.Add(Me.trkInstDrums)
        Me.tabStem.Controls.Add(Me.lblStem1)
        Me.tabStem.Controls.Add(Me.trkInstVoice)
        Me.tabStem.Controls.Add(Me.lblmlError)
        Me.tabStem.Controls.Add(Me.chkEnableStemSeparation)
        Me.tabStem.Location = New System.Drawing.Point(4, 22)
        Me.tabStem.Name = "tabStem"
        Me.tabStem.Padding = New System.Windows.Forms.Padding(3)
        Me.tabStem.Size = New System.Drawing.Size(272, 312)
        Me.tabStem.TabIndex = 1
        Me.tabStem.Text = "Stems"
        Me.tabStem.UseVisualStyleBackColor = True
        '
        'trkEQ1
        '
        Me.trkEQ1.AutoSize = False
        Me.trkEQ1.LargeChange = 3
        Me.trkEQ1.Location = New System.Drawing.Point(6, 8)
        Me.trkEQ1.Maximum = 12
        Me.trkEQ1.Minimum = -12
        Me.trkEQ1.Name = "trkEQ1"
        Me.trkEQ1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkEQ1.Size = New System.Drawing.Size(40, 210)
        Me.trkEQ1.TabIndex = 0
        Me.trkEQ1.Tag = "0"
        Me.trkEQ1.TickFrequency = 3
        Me.ToolTip1.SetToolTip(Me.trkEQ1, "Right-click to reset")
        '
        'Label24
        '
        Me.Label24.AutoSize = False
        Me.Label24.Location = New System.Drawing.Point(4, 222)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(44, 16)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "80 Hz"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trkEQ2
        '
        Me.trkEQ2.AutoSize = False
        Me.trkEQ2.LargeChange = 3
        Me.trkEQ2.Location = New System.Drawing.Point(50, 8)
        Me.trkEQ2.Maximum = 12
        Me.trkEQ2.Minimum = -12
        Me.trkEQ2.Name = "trkEQ2"
        Me.trkEQ2.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkEQ2.Size = New System.Drawing.Size(40, 210)
        Me.trkEQ2.TabIndex = 2
        Me.trkEQ2.Tag = "1"
        Me.trkEQ2.TickFrequency = 3
        Me.ToolTip1.SetToolTip(Me.trkEQ2, "Right-click to reset")
        '
        'Label25
        '
        Me.Label25.AutoSize = False
        Me.Label25.Location = New System.Drawing.Point(48, 222)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(44, 16)
        Me.Label25.TabIndex = 3
        Me.Label25.Text = "150 Hz"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trkEQ3
        '
        Me.trkEQ3.AutoSize = False
        Me.trkEQ3.LargeChange = 3
        Me.trkEQ3.Location = New System.Drawing.Point(94, 8)
        Me.trkEQ3.Maximum = 12
        Me.trkEQ3.Minimum = -12
        Me.trkEQ3.Name = "trkEQ3"
        Me.trkEQ3.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkEQ3.Size = New System.Drawing.Size(40, 210)
        Me.trkEQ3.TabIndex = 4
        Me.trkEQ3.Tag = "2"
        Me.trkEQ3.TickFrequency = 3
        Me.ToolTip1.SetToolTip(Me.trkEQ3, "Right-click to reset")
        '
        'Label26
        '
        Me.Label26.AutoSize = False
        Me.Label26.Location = New System.Drawing.Point(92, 222)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(44, 16)
        Me.Label26.TabIndex = 5
        Me.Label26.Text = "800 Hz"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trkEQ4
        '
        Me.trkEQ4.AutoSize = False
        Me.trkEQ4.LargeChange = 3
        Me.trkEQ4.Location = New System.Drawing.Point(138, 8)
        Me.trkEQ4.Maximum = 12
        Me.trkEQ4.Minimum = -12
        Me.trkEQ4.Name = "trkEQ4"
        Me.trkEQ4.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkEQ4.Size = New System.Drawing.Size(40, 210)
        Me.trkEQ4.TabIndex = 6
        Me.trkEQ4.Tag = "3"
        Me.trkEQ4.TickFrequency = 3
        Me.ToolTip1.SetToolTip(Me.trkEQ4, "Right-click to reset")
        '
        'Label27
        '
        Me.Label27.AutoSize = False
        Me.Label27.Location = New System.Drawing.Point(136, 222)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(44, 16)
        Me.Label27.TabIndex = 7
        Me.Label27.Text = "2 kHz"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trkEQ5
        '
        Me.trkEQ5.AutoSize = False
        Me.trkEQ5.LargeChange = 3
        Me.trkEQ5.Location = New System.Drawing.Point(182, 8)
        Me.trkEQ5.Maximum = 12
        Me.trkEQ5.Minimum = -12
        Me.trkEQ5.Name = "trkEQ5"
        Me.trkEQ5.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkEQ5.Size = New System.Drawing.Size(40, 210)
        Me.trkEQ5.TabIndex = 8
        Me.trkEQ5.Tag = "4"
        Me.trkEQ5.TickFrequency = 3
        Me.ToolTip1.SetToolTip(Me.trkEQ5, "Right-click to reset")
        '
        'Label28
        '
        Me.Label28.AutoSize = False
        Me.Label28.Location = New System.Drawing.Point(180, 222)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(44, 16)
        Me.Label28.TabIndex = 9
        Me.Label28.Text = "8 kHz"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TrkGain
        '
        Me.TrkGain.AutoSize = False
        Me.TrkGain.LargeChange = 3
        Me.TrkGain.Location = New System.Drawing.Point(226, 8)
        Me.TrkGain.Maximum = 12
        Me.TrkGain.Minimum = -12
        Me.TrkGain.Name = "TrkGain"
        Me.TrkGain.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TrkGain.Size = New System.Drawing.Size(40, 210)
        Me.TrkGain.TabIndex = 10
        Me.TrkGain.TickFrequency = 3
        Me.ToolTip1.SetToolTip(Me.TrkGain, "Music gain (dB), right-click to reset")
        '
        'Label29
        '
        Me.Label29.AutoSize = False
        Me.Label29.Location = New System.Drawing.Point(224, 222)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(44, 16)
        Me.Label29.TabIndex = 11
        Me.Label29.Text = "Gain"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnEQPreset
        '
        Me.btnEQPreset.Location = New System.Drawing.Point(6, 246)
        Me.btnEQPreset.Name = "btnEQPreset"
        Me.btnEQPreset.Size = New System.Drawing.Size(110, 23)
        Me.btnEQPreset.TabIndex = 12
        Me.btnEQPreset.Text = "EQ presets..."
        Me.btnEQPreset.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnEQPreset, "Load or save an EQ preset")
        '
        'chkEnableStemSeparation
        '
        Me.chkEnableStemSeparation.AutoSize = True
        Me.chkEnableStemSeparation.Location = New System.Drawing.Point(6, 6)
        Me.chkEnableStemSeparation.Name = "chkEnableStemSeparation"
        Me.chkEnableStemSeparation.Size = New System.Drawing.Size(118, 17)
        Me.chkEnableStemSeparation.TabIndex = 0
        Me.chkEnableStemSeparation.Text = "Separate stems"
        Me.chkEnableStemSeparation.UseVisualStyleBackColor = True
        '
        'lblmlError
        '
        Me.lblmlError.AutoSize = False
        Me.lblmlError.ForeColor = System.Drawing.Color.Red
        Me.lblmlError.Location = New System.Drawing.Point(6, 26)
        Me.lblmlError.Name = "lblmlError"
        Me.lblmlError.Size = New System.Drawing.Size(250, 28)
        Me.lblmlError.TabIndex = 1
        Me.lblmlError.Text = "Stem separation model not loaded"
        Me.lblmlError.Visible = False
        '
        'trkInstVoice
        '
        Me.trkInstVoice.AutoSize = False
        Me.trkInstVoice.LargeChange = 10
        Me.trkInstVoice.Location = New System.Drawing.Point(12, 58)
        Me.trkInstVoice.Maximum = 100
        Me.trkInstVoice.Minimum = 0
        Me.trkInstVoice.Name = "trkInstVoice"
        Me.trkInstVoice.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkInstVoice.Size = New System.Drawing.Size(44, 160)
        Me.trkInstVoice.TabIndex = 2
        Me.trkInstVoice.Tag = "0"
        Me.trkInstVoice.TickFrequency = 10
        Me.trkInstVoice.Value = 100
        '
        'lblStem1
        '
        Me.lblStem1.AutoSize = False
        Me.lblStem1.Location = New System.Drawing.Point(6, 220)
        Me.lblStem1.Name = "lblStem1"
        Me.lblStem1.Size = New System.Drawing.Size(56, 16)
        Me.lblStem1.TabIndex = 3
        Me.lblStem1.Text = "Voice"
        Me.lblStem1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trkInstDrums
        '
        Me.trkInstDrums.AutoSize = False
        Me.trkInstDrums.LargeChange = 10
        Me.trkInstDrums.Location = New System.Drawing.Point(72, 58)
        Me.trkInstDrums.Maximum = 100
        Me.trkInstDrums.Minimum = 0
        Me.trkInstDrums.Name = "trkInstDrums"
        Me.trkInstDrums.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkInstDrums.Size = New System.Drawing.Size(44, 160)
        Me.trkInstDrums.TabIndex = 4
        Me.trkInstDrums.Tag = "1"
        Me.trkInstDrums.TickFrequency = 10
        Me.trkInstDrums.Value = 100
        '
        'lblStem2
        '
        Me.lblStem2.AutoSize = False
        Me.lblStem2.Location = New System.Drawing.Point(66, 220)
        Me.lblStem2.Name = "lblStem2"
        Me.lblStem2.Size = New System.Drawing.Size(56, 16)
        Me.lblStem2.TabIndex = 5
        Me.lblStem2.Text = "Drums"
        Me.lblStem2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trkInstBass
        '
        Me.trkInstBass.AutoSize = False
        Me.trkInstBass.LargeChange = 10
        Me.trkInstBass.Location = New System.Drawing.Point(132, 58)
        Me.trkInstBass.Maximum = 100
        Me.trkInstBass.Minimum = 0
        Me.trkInstBass.Name = "trkInstBass"
        Me.trkInstBass.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkInstBass.Size = New System.Drawing.Size(44, 160)
        Me.trkInstBass.TabIndex = 6
        Me.trkInstBass.Tag = "2"
        Me.trkInstBass.TickFrequency = 10
        Me.trkInstBass.Value = 100
        '
        'lblStem3
        '
        Me.lblStem3.AutoSize = False
        Me.lblStem3.Location = New System.Drawing.Point(126, 220)
        Me.lblStem3.Name = "lblStem3"
        Me.lblStem3.Size = New System.Drawing.Size(56, 16)
        Me.lblStem3.TabIndex = 7
        Me.lblStem3.Text = "Bass"
        Me.lblStem3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'trkInstOther
        '
        Me.trkInstOther.AutoSize = False
        Me.trkInstOther.LargeChange = 10
        Me.trkInstOther.Location = New System.Drawing.Point(192, 58)
        Me.trkInstOther.Maximum = 100
        Me.trkInstOther.Minimum = 0
        Me.trkInstOther.Name = "trkInstOther"
        Me.trkInstOther.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkInstOther.Size = New System.Drawing.Size(44, 160)
        Me.trkInstOther.TabIndex = 8
        Me.trkInstOther.Tag = "3"
        Me.trkInstOther.TickFrequency = 10
        Me.trkInstOther.Value = 100
        '
        'lblStem4
        '
        Me.lblStem4.AutoSize = False
        Me.lblStem4.Location = New System.Drawing.Point(186, 220)
        Me.lblStem4.Name = "lblStem4"
        Me.lblStem4.Size = New System.Drawing.Size(56, 16)
        Me.lblStem4.TabIndex = 9
        Me.lblStem4.Text = "Other"
        Me.lblStem4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(6, 248)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(88, 13)
        Me.Label36.TabIndex = 10
        Me.Label36.Text = "Other stem to:"
        '
        'chkStemOtherL
        '
        Me.chkStemOtherL.AutoSize = True
        Me.chkStemOtherL.Checked = True
        Me.chkStemOtherL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStemOtherL.Location = New System.Drawing.Point(96, 246)
        Me.chkStemOtherL.Name = "chkStemOtherL"
        Me.chkStemOtherL.Size = New System.Drawing.Size(48, 17)
        Me.chkStemOtherL.TabIndex = 11
        Me.chkStemOtherL.Text = "Left"
        Me.chkStemOtherL.UseVisualStyleBackColor = True
        '
        'chkStemOtherR
        '
        Me.chkStemOtherR.AutoSize = True
        Me.chkStemOtherR.Checked = True
        Me.chkStemOtherR.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStemOtherR.Location = New System.Drawing.Point(156, 246)
        Me.chkStemOtherR.Name = "chkStemOtherR"
        Me.chkStemOtherR.Size = New System.Drawing.Size(55, 17)
        Me.chkStemOtherR.TabIndex = 12
        Me.chkStemOtherR.Text = "Right"
        Me.chkStemOtherR.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(694, 322)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(50, 13)
        Me.Label23.TabIndex = 19
        Me.Label23.Text = "Playlist"
        '
        'btnOpen
        '
        Me.btnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpen.Location = New System.Drawing.Point(752, 316)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(96, 23)
        Me.btnOpen.TabIndex = 20
        Me.btnOpen.Text = "Add files..."
        Me.btnOpen.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnOpen, "Add audio files to the playlist")
        '
        'btnShowLibrary
        '
        Me.btnShowLibrary.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowLibrary.Location = New System.Drawing.Point(854, 316)
        Me.btnShowLibrary.Name = "btnShowLibrary"
        Me.btnShowLibrary.Size = New System.Drawing.Size(102, 23)
        Me.btnShowLibrary.TabIndex = 21
        Me.btnShowLibrary.Text = "Library..."
        Me.btnShowLibrary.UseVisualStyleBackColor = True
        Me.ToolTip1.SetToolTip(Me.btnShowLibrary, "Show the audio library")
        '
        'CtrlPlaylist1
        '
        Me.CtrlPlaylist1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtrlPlaylist1.Location = New System.Drawing.Point(694, 344)
        Me.CtrlPlaylist1.Name = "CtrlPlaylist1"
        Me.CtrlPlaylist1.Size = New System.Drawing.Size(262, 312)
        Me.CtrlPlaylist1.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.CtrlPlaylist1, "Playlist: double-click a song to play it")
        '
        'frmPlayer
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(960, 660)
        Me.DoubleBuffered = True
        Me.Controls.Add(Me.CtrlPlaylist1)
        Me.Controls.Add(Me.btnShowLibrary)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.TabControl3)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.HScrollBar1)
        Me.Controls.Add(Me.PictureBoxRecMap)
        Me.Controls.Add(Me.WaveformViewer1)
        Me.Controls.Add(Me.CtrlGradientFrame1)
        Me.Controls.Add(Me.picRepeat)
        Me.Controls.Add(Me.lblRepeat)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.lblLength)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.TimeDisplay)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnOptions)
        Me.Controls.Add(Me.btnTopMost)
        Me.Controls.Add(Me.lblhelp)
        Me.Controls.Add(Me.lblAppTitle)
        Me.Controls.Add(Me.ToolStrip1)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(976, 699)
        Me.Name = "frmPlayer"
        Me.Text = "JamApp"
        Me.mnuHelp.ResumeLayout(False)
        Me.mnuEQPreset.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRepeat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CtrlGradientFrame1.ResumeLayout(False)
        CType(Me.TrkBarVolume, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxRecMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl3.ResumeLayout(False)
        Me.TabEQ.ResumeLayout(False)
        Me.TabEQ.PerformLayout()
        Me.tabStem.ResumeLayout(False)
        Me.tabStem.PerformLayout()
        CType(Me.trkEQ1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkEQ2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkEQ3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkEQ4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkEQ5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrkGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkInstVoice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkInstDrums, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkInstBass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkInstOther, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BtnRec As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents TimeDisplay As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ChkDelay As System.Windows.Forms.CheckBox
    Friend WithEvents ComboEQPreset As System.Windows.Forms.ComboBox
    Friend WithEvents HScrBassIntensity As System.Windows.Forms.HScrollBar
    Friend WithEvents ChkBassReduction As System.Windows.Forms.CheckBox
    Friend WithEvents HScrReverbMix As System.Windows.Forms.HScrollBar
    Friend WithEvents HScrReverbSize As System.Windows.Forms.HScrollBar
    Friend WithEvents ChkEQ As System.Windows.Forms.CheckBox
    Friend WithEvents ChkReverb As System.Windows.Forms.CheckBox
    Friend WithEvents HScrDelayMix As System.Windows.Forms.HScrollBar
    Friend WithEvents HScrDelayTime As System.Windows.Forms.HScrollBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents VScrMusicLevel As System.Windows.Forms.VScrollBar
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents HScrVoiceRemoval As System.Windows.Forms.HScrollBar
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents VScrVoiceLevel As System.Windows.Forms.VScrollBar
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ComboMusicEQ As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents TimerPlayback As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HScrEQIntensity As System.Windows.Forms.HScrollBar
    Friend WithEvents lblAppTitle As Label
    Friend WithEvents btnOpen As Button
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents ToolStripButton2 As ToolStripButton
    Friend WithEvents ToolStripButton3 As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripButton6 As ToolStripButton
    Friend WithEvents ToolStripButton7 As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripDropDownButton1 As ToolStripDropDownButton
    Friend WithEvents SettingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton2 As ToolStripDropDownButton
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSplitButton1 As ToolStripSplitButton
    Friend WithEvents SaveAsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ShowLibraryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ComboGlobalPresets As ToolStripComboBox
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents ToolStripSplitButton2 As ToolStripSplitButton
    Friend WithEvents SaveAsNewPresetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents VuMeterMusic As VUMeter_UserCtrl
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents VuMeterVoice As VUMeter_UserCtrl
    Friend WithEvents TimerRMSLevel As Timer
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton7 As RadioButton
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents TrkBarVolume As TrackBar
    Friend WithEvents PictureBoxRecMap As PictureBox
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents PbMicX1 As pbMicX
    Friend WithEvents Label15 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents ChkMicMute As CheckBox
    Friend WithEvents Label16 As Label
    Friend WithEvents HScrMicLevel As HScrollBar
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents ProjectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ClearRecordedDataToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TimerWelcome As Timer
    Friend WithEvents WaveformViewer1 As waveformViewer
    Friend WithEvents HScrollPitch As HScrollBar
    Friend WithEvents HScrollTempo As HScrollBar
    Friend WithEvents Label19 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CtrlGradientFrame1 As JamApp.ctrlGradientFrame
    Friend WithEvents flatBtnPLAY As JamApp.ctrlFlatButton
    Friend WithEvents flatBtnREWIND As JamApp.ctrlFlatButton
    Friend WithEvents flatBtnBACK As JamApp.ctrlFlatButton
    Friend WithEvents flatBtnFORWARD As JamApp.ctrlFlatButton
    Friend WithEvents flatBtnNEXT As JamApp.ctrlFlatButton
    Friend WithEvents flatBtnSTOP As JamApp.ctrlFlatButton
    Friend WithEvents lblLength As System.Windows.Forms.Label
    Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
    Friend WithEvents TabEQ As System.Windows.Forms.TabPage
    Friend WithEvents CtrlPlaylist1 As JamApp.ctrlPlaylist
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents btnShowLibrary As System.Windows.Forms.Button
    Friend WithEvents trkEQ1 As System.Windows.Forms.TrackBar
    Friend WithEvents trkEQ5 As System.Windows.Forms.TrackBar
    Friend WithEvents trkEQ4 As System.Windows.Forms.TrackBar
    Friend WithEvents trkEQ3 As System.Windows.Forms.TrackBar
    Friend WithEvents trkEQ2 As System.Windows.Forms.TrackBar
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents TrkGain As System.Windows.Forms.TrackBar
    Friend WithEvents btnEQPreset As System.Windows.Forms.Button
    Friend WithEvents mnuEQPreset As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSavePreset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SavePresetDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblRepeat As System.Windows.Forms.Label
    Friend WithEvents picRepeat As System.Windows.Forms.PictureBox
    Friend WithEvents hscrollBalance As System.Windows.Forms.HScrollBar
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents btnResetPitch As System.Windows.Forms.Button
    Friend WithEvents btnResetBalance As System.Windows.Forms.Button
    Friend WithEvents btnResetTempo As System.Windows.Forms.Button
    Friend WithEvents btnOptions As System.Windows.Forms.Button
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents lblhelp As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuHelp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuHelp1 As System.Windows.Forms.ToolStripMenuItem
End Class
