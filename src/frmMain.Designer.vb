<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.mnuMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miAddLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.miRemoveLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.miCopyFromNeutralLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.miTranslateWithGoogle = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnApplyToResX = New System.Windows.Forms.Button()
        Me.btnLoadProjectXML = New System.Windows.Forms.Button()
        Me.btnSaveProjectXML = New System.Windows.Forms.Button()
        Me.tvStructure = New System.Windows.Forms.TreeView()
        Me.ilTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dgvTranslationGrid = New System.Windows.Forms.DataGridView()
        Me.colKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNeutralValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnReload = New System.Windows.Forms.Button()
        Me.btnOpenProjectRoot = New System.Windows.Forms.Button()
        Me.lblProjectRootPath = New System.Windows.Forms.Label()
        Me.dlgSelectFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.dlgOpenProjectXML = New System.Windows.Forms.OpenFileDialog()
        Me.mnuMenu.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvTranslationGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuMenu
        '
        Me.mnuMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miAddLanguage, Me.miRemoveLanguage, Me.miCopyFromNeutralLanguage, Me.miTranslateWithGoogle})
        Me.mnuMenu.Name = "mnuMenu"
        Me.mnuMenu.Size = New System.Drawing.Size(224, 92)
        '
        'miAddLanguage
        '
        Me.miAddLanguage.Name = "miAddLanguage"
        Me.miAddLanguage.Size = New System.Drawing.Size(223, 22)
        Me.miAddLanguage.Text = "Add Language"
        '
        'miRemoveLanguage
        '
        Me.miRemoveLanguage.Name = "miRemoveLanguage"
        Me.miRemoveLanguage.Size = New System.Drawing.Size(223, 22)
        Me.miRemoveLanguage.Text = "Remove Language"
        '
        'miCopyFromNeutralLanguage
        '
        Me.miCopyFromNeutralLanguage.Name = "miCopyFromNeutralLanguage"
        Me.miCopyFromNeutralLanguage.Size = New System.Drawing.Size(223, 22)
        Me.miCopyFromNeutralLanguage.Text = "Copy from neutral language"
        '
        'miTranslateWithGoogle
        '
        Me.miTranslateWithGoogle.Name = "miTranslateWithGoogle"
        Me.miTranslateWithGoogle.Size = New System.Drawing.Size(223, 22)
        Me.miTranslateWithGoogle.Text = "Translate with Google"
        '
        'btnApplyToResX
        '
        Me.btnApplyToResX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyToResX.Enabled = False
        Me.btnApplyToResX.Location = New System.Drawing.Point(718, 470)
        Me.btnApplyToResX.Name = "btnApplyToResX"
        Me.btnApplyToResX.Size = New System.Drawing.Size(114, 23)
        Me.btnApplyToResX.TabIndex = 4
        Me.btnApplyToResX.Text = "Apply Changes"
        Me.btnApplyToResX.UseVisualStyleBackColor = True
        '
        'btnLoadProjectXML
        '
        Me.btnLoadProjectXML.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLoadProjectXML.Location = New System.Drawing.Point(12, 470)
        Me.btnLoadProjectXML.Name = "btnLoadProjectXML"
        Me.btnLoadProjectXML.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadProjectXML.TabIndex = 5
        Me.btnLoadProjectXML.Text = "Load"
        Me.btnLoadProjectXML.UseVisualStyleBackColor = True
        '
        'btnSaveProjectXML
        '
        Me.btnSaveProjectXML.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSaveProjectXML.Location = New System.Drawing.Point(93, 470)
        Me.btnSaveProjectXML.Name = "btnSaveProjectXML"
        Me.btnSaveProjectXML.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveProjectXML.TabIndex = 6
        Me.btnSaveProjectXML.Text = "Save"
        Me.btnSaveProjectXML.UseVisualStyleBackColor = True
        '
        'tvStructure
        '
        Me.tvStructure.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvStructure.FullRowSelect = True
        Me.tvStructure.HideSelection = False
        Me.tvStructure.ImageIndex = 2
        Me.tvStructure.ImageList = Me.ilTreeView
        Me.tvStructure.Location = New System.Drawing.Point(0, 0)
        Me.tvStructure.Name = "tvStructure"
        Me.tvStructure.SelectedImageIndex = 1
        Me.tvStructure.Size = New System.Drawing.Size(273, 403)
        Me.tvStructure.TabIndex = 8
        '
        'ilTreeView
        '
        Me.ilTreeView.ImageStream = CType(resources.GetObject("ilTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilTreeView.TransparentColor = System.Drawing.Color.Transparent
        Me.ilTreeView.Images.SetKeyName(0, "folder_closed.png")
        Me.ilTreeView.Images.SetKeyName(1, "folder_opened.png")
        Me.ilTreeView.Images.SetKeyName(2, "ResX.png")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 61)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvStructure)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvTranslationGrid)
        Me.SplitContainer1.Size = New System.Drawing.Size(820, 403)
        Me.SplitContainer1.SplitterDistance = 273
        Me.SplitContainer1.TabIndex = 9
        '
        'dgvTranslationGrid
        '
        Me.dgvTranslationGrid.AllowUserToAddRows = False
        Me.dgvTranslationGrid.AllowUserToDeleteRows = False
        Me.dgvTranslationGrid.AllowUserToOrderColumns = True
        Me.dgvTranslationGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTranslationGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colKey, Me.colNeutralValue})
        Me.dgvTranslationGrid.ContextMenuStrip = Me.mnuMenu
        Me.dgvTranslationGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvTranslationGrid.Location = New System.Drawing.Point(0, 0)
        Me.dgvTranslationGrid.Name = "dgvTranslationGrid"
        Me.dgvTranslationGrid.RowHeadersVisible = False
        Me.dgvTranslationGrid.Size = New System.Drawing.Size(543, 403)
        Me.dgvTranslationGrid.TabIndex = 0
        '
        'colKey
        '
        Me.colKey.Frozen = True
        Me.colKey.HeaderText = "Key"
        Me.colKey.Name = "colKey"
        Me.colKey.ReadOnly = True
        '
        'colNeutralValue
        '
        Me.colNeutralValue.Frozen = True
        Me.colNeutralValue.HeaderText = "Neutral Language"
        Me.colNeutralValue.Name = "colNeutralValue"
        Me.colNeutralValue.ReadOnly = True
        '
        'btnReload
        '
        Me.btnReload.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReload.Image = My.Resources.Resources.refresh
        Me.btnReload.Location = New System.Drawing.Point(809, 35)
        Me.btnReload.Name = "btnReload"
        Me.btnReload.Size = New System.Drawing.Size(23, 23)
        Me.btnReload.TabIndex = 7
        Me.btnReload.UseVisualStyleBackColor = True
        '
        'btnOpenProjectRoot
        '
        Me.btnOpenProjectRoot.Image = My.Resources.Resources.folder_opened
        Me.btnOpenProjectRoot.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOpenProjectRoot.Location = New System.Drawing.Point(12, 12)
        Me.btnOpenProjectRoot.Name = "btnOpenProjectRoot"
        Me.btnOpenProjectRoot.Size = New System.Drawing.Size(154, 23)
        Me.btnOpenProjectRoot.TabIndex = 0
        Me.btnOpenProjectRoot.Text = "Select Project Root"
        Me.btnOpenProjectRoot.UseVisualStyleBackColor = True
        '
        'lblProjectRootPath
        '
        Me.lblProjectRootPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProjectRootPath.BackColor = System.Drawing.SystemColors.Window
        Me.lblProjectRootPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProjectRootPath.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "LastProjectRootPath", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.lblProjectRootPath.Location = New System.Drawing.Point(12, 38)
        Me.lblProjectRootPath.Name = "lblProjectRootPath"
        Me.lblProjectRootPath.Size = New System.Drawing.Size(791, 20)
        Me.lblProjectRootPath.TabIndex = 1
        Me.lblProjectRootPath.Text = My.MySettings.Default.LastProjectRootPath
        Me.lblProjectRootPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dlgSelectFolder
        '
        Me.dlgSelectFolder.Description = "Select Project Root"
        Me.dlgSelectFolder.SelectedPath = My.MySettings.Default.LastProjectRootPath
        Me.dlgSelectFolder.ShowNewFolderButton = False
        '
        'dlgOpenProjectXML
        '
        Me.dlgOpenProjectXML.DefaultExt = "xml"
        Me.dlgOpenProjectXML.FileName = My.MySettings.Default.LastProjectXML_File
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(844, 505)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.btnReload)
        Me.Controls.Add(Me.btnSaveProjectXML)
        Me.Controls.Add(Me.btnLoadProjectXML)
        Me.Controls.Add(Me.btnApplyToResX)
        Me.Controls.Add(Me.lblProjectRootPath)
        Me.Controls.Add(Me.btnOpenProjectRoot)
        Me.Name = "frmMain"
        Me.Text = "ResX-Translator"
        Me.mnuMenu.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvTranslationGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOpenProjectRoot As System.Windows.Forms.Button
    Friend WithEvents lblProjectRootPath As System.Windows.Forms.Label
    Friend WithEvents mnuMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miAddLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miRemoveLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnApplyToResX As System.Windows.Forms.Button
    Friend WithEvents btnLoadProjectXML As System.Windows.Forms.Button
    Friend WithEvents btnSaveProjectXML As System.Windows.Forms.Button
    Friend WithEvents dlgSelectFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnReload As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvTranslationGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ilTreeView As System.Windows.Forms.ImageList
    Friend WithEvents colKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNeutralValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents miCopyFromNeutralLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miTranslateWithGoogle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tvStructure As System.Windows.Forms.TreeView

    Friend WithEvents dlgOpenProjectXML As System.Windows.Forms.OpenFileDialog
End Class
