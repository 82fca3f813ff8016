<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewPrj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenPrj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewPrjFromPrj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepFile1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuClosePrj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepFile2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveModel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepPastPrj = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSepExit = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMultiWord = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewTitleById = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrj = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPrjConf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenSrc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepGen1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBld = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepGen2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuGenAndBld = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGenBldLd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCascade = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTileH = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTileV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepWin = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCloseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpOnline = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWebsite = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepHelp = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuVerInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsWinBar = New System.Windows.Forms.ToolStrip()
        Me.stsMain = New System.Windows.Forms.StatusStrip()
        Me.stsMsg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.mnuMain.SuspendLayout()
        Me.stsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuPrj, Me.mnuGen, Me.mnuTool, Me.mnuWindow, Me.mnuHelp})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(784, 24)
        Me.mnuMain.TabIndex = 0
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewPrj, Me.mnuOpenPrj, Me.mnuNewPrjFromPrj, Me.mnuSepFile1, Me.mnuClosePrj, Me.mnuSepFile2, Me.mnuSave, Me.mnuSaveModel, Me.mnuSaveAs, Me.mnuSepPastPrj, Me.mnuSepExit, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'mnuNewPrj
        '
        Me.mnuNewPrj.Name = "mnuNewPrj"
        Me.mnuNewPrj.Text = "&New Project"
        '
        'mnuOpenPrj
        '
        Me.mnuOpenPrj.Name = "mnuOpenPrj"
        Me.mnuOpenPrj.Text = "&Open Project"
        '
        'mnuNewPrjFromPrj
        '
        Me.mnuNewPrjFromPrj.Name = "mnuNewPrjFromPrj"
        Me.mnuNewPrjFromPrj.Text = "New Project From &Existing Project"
        '
        'mnuSepFile1
        '
        Me.mnuSepFile1.Name = "mnuSepFile1"
        '
        'mnuClosePrj
        '
        Me.mnuClosePrj.Name = "mnuClosePrj"
        Me.mnuClosePrj.Text = "&Close Project"
        '
        'mnuSepFile2
        '
        Me.mnuSepFile2.Name = "mnuSepFile2"
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Text = "&Save Project"
        '
        'mnuSaveModel
        '
        Me.mnuSaveModel.Name = "mnuSaveModel"
        Me.mnuSaveModel.Text = "&Save Model"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Text = "Save Project &As"
        '
        'mnuSepPastPrj
        '
        Me.mnuSepPastPrj.Name = "mnuSepPastPrj"
        '
        'mnuSepExit
        '
        Me.mnuSepExit.Name = "mnuSepExit"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "E&xit"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSearch, Me.mnuReplace})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuSearch
        '
        Me.mnuSearch.Name = "mnuSearch"
        Me.mnuSearch.Text = "Find"
        '
        'mnuReplace
        '
        Me.mnuReplace.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMultiWord})
        Me.mnuReplace.Name = "mnuReplace"
        Me.mnuReplace.Text = "Replace"
        '
        'mnuMultiWord
        '
        Me.mnuMultiWord.Name = "mnuMultiWord"
        Me.mnuMultiWord.Text = "Multi Word"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewTitleById})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Text = "&View"
        '
        'mnuViewTitleById
        '
        Me.mnuViewTitleById.Name = "mnuViewTitleById"
        Me.mnuViewTitleById.Text = "Display Model title by ID"
        '
        'mnuPrj
        '
        Me.mnuPrj.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrjConf})
        Me.mnuPrj.Name = "mnuPrj"
        Me.mnuPrj.Text = "Project"
        '
        'mnuPrjConf
        '
        Me.mnuPrjConf.Name = "mnuPrjConf"
        Me.mnuPrjConf.Text = "Project Configuration"
        '
        'mnuGen
        '
        Me.mnuGen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGenSrc, Me.mnuSepGen1, Me.mnuBld, Me.mnuLd, Me.mnuSepGen2, Me.mnuGenAndBld, Me.mnuGenBldLd})
        Me.mnuGen.Name = "mnuGen"
        Me.mnuGen.Text = "Generate"
        '
        'mnuGenSrc
        '
        Me.mnuGenSrc.Name = "mnuGenSrc"
        Me.mnuGenSrc.Text = "Source"
        '
        'mnuSepGen1
        '
        Me.mnuSepGen1.Name = "mnuSepGen1"
        '
        'mnuBld
        '
        Me.mnuBld.Name = "mnuBld"
        Me.mnuBld.Text = "Build"
        '
        'mnuLd
        '
        Me.mnuLd.Name = "mnuLd"
        Me.mnuLd.Text = "Load"
        '
        'mnuSepGen2
        '
        Me.mnuSepGen2.Name = "mnuSepGen2"
        '
        'mnuGenAndBld
        '
        Me.mnuGenAndBld.Name = "mnuGenAndBld"
        Me.mnuGenAndBld.Text = "Generate -> Build"
        '
        'mnuGenBldLd
        '
        Me.mnuGenBldLd.Name = "mnuGenBldLd"
        Me.mnuGenBldLd.Text = "Generate -> Build -> Load"
        '
        'mnuTool
        '
        Me.mnuTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConf})
        Me.mnuTool.Name = "mnuTool"
        Me.mnuTool.Text = "&Tools"
        '
        'mnuConf
        '
        Me.mnuConf.Name = "mnuConf"
        Me.mnuConf.Text = "C&onfiguration"
        '
        'mnuWindow
        '
        Me.mnuWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCascade, Me.mnuTileH, Me.mnuTileV, Me.mnuSepWin, Me.mnuCloseAll})
        Me.mnuWindow.Name = "mnuWindow"
        Me.mnuWindow.Text = "&Window"
        '
        'mnuCascade
        '
        Me.mnuCascade.Name = "mnuCascade"
        Me.mnuCascade.Text = "Cascade Windows"
        '
        'mnuTileH
        '
        Me.mnuTileH.Name = "mnuTileH"
        Me.mnuTileH.Text = "Tile Horizontal"
        '
        'mnuTileV
        '
        Me.mnuTileV.Name = "mnuTileV"
        Me.mnuTileV.Text = "Tile Vertical"
        '
        'mnuSepWin
        '
        Me.mnuSepWin.Name = "mnuSepWin"
        '
        'mnuCloseAll
        '
        Me.mnuCloseAll.Name = "mnuCloseAll"
        Me.mnuCloseAll.Text = "Close All"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpOnline, Me.mnuWebsite, Me.mnuSepHelp, Me.mnuVerInfo})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpOnline
        '
        Me.mnuHelpOnline.Name = "mnuHelpOnline"
        Me.mnuHelpOnline.Text = "Online Help"
        '
        'mnuWebsite
        '
        Me.mnuWebsite.Name = "mnuWebsite"
        Me.mnuWebsite.Text = "Website"
        '
        'mnuSepHelp
        '
        Me.mnuSepHelp.Name = "mnuSepHelp"
        '
        'mnuVerInfo
        '
        Me.mnuVerInfo.Name = "mnuVerInfo"
        Me.mnuVerInfo.Text = "Version Information"
        '
        'tsWinBar
        '
        Me.tsWinBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsWinBar.Location = New System.Drawing.Point(0, 24)
        Me.tsWinBar.Name = "tsWinBar"
        Me.tsWinBar.Size = New System.Drawing.Size(784, 25)
        Me.tsWinBar.TabIndex = 1
        '
        'stsMain
        '
        Me.stsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stsMsg, Me.stsProgress})
        Me.stsMain.Location = New System.Drawing.Point(0, 539)
        Me.stsMain.Name = "stsMain"
        Me.stsMain.Size = New System.Drawing.Size(784, 22)
        Me.stsMain.TabIndex = 2
        '
        'stsMsg
        '
        Me.stsMsg.Name = "stsMsg"
        Me.stsMsg.Spring = True
        Me.stsMsg.Text = ""
        Me.stsMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stsProgress
        '
        Me.stsProgress.Name = "stsProgress"
        Me.stsProgress.Size = New System.Drawing.Size(200, 16)
        Me.stsProgress.Step = 1
        Me.stsProgress.Visible = False
        '
        'FMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.tsWinBar)
        Me.Controls.Add(Me.stsMain)
        Me.Controls.Add(Me.mnuMain)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "FMain"
        Me.Text = "FMain"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.stsMain.ResumeLayout(False)
        Me.stsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewPrj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenPrj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewPrjFromPrj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepFile1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuClosePrj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepFile2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveModel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepPastPrj As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSepExit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMultiWord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewTitleById As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrj As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPrjConf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenSrc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepGen1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBld As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepGen2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuGenAndBld As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGenBldLd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCascade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTileH As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTileV As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepWin As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCloseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpOnline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWebsite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepHelp As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuVerInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsWinBar As System.Windows.Forms.ToolStrip
    Friend WithEvents stsMain As System.Windows.Forms.StatusStrip
    Friend WithEvents stsMsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stsProgress As System.Windows.Forms.ToolStripProgressBar

End Class
