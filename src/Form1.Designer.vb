<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.btnAddFolders = New System.Windows.Forms.Button
    Me.btnAddFiles = New System.Windows.Forms.Button
    Me.btnClear = New System.Windows.Forms.Button
    Me.lvwDrawings = New System.Windows.Forms.ListView
    Me.chFilePath = New System.Windows.Forms.ColumnHeader
    Me.GroupBox2 = New System.Windows.Forms.GroupBox
    Me.btnBrowseImages = New System.Windows.Forms.Button
    Me.txtImagesFolder = New System.Windows.Forms.TextBox
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
    Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
    Me.GroupBox3 = New System.Windows.Forms.GroupBox
    Me.btnBrowseHTMLPath = New System.Windows.Forms.Button
    Me.txtHTMLFilePath = New System.Windows.Forms.TextBox
    Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
    Me.btnGenerate = New System.Windows.Forms.Button
    Me.GroupBox4 = New System.Windows.Forms.GroupBox
    Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
    Me.lblProgress = New System.Windows.Forms.Label
    Me.nudColumns = New System.Windows.Forms.NumericUpDown
    Me.Label1 = New System.Windows.Forms.Label
    Me.chkRelativePaths = New System.Windows.Forms.CheckBox
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    CType(Me.nudColumns, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.btnAddFolders)
    Me.GroupBox1.Controls.Add(Me.btnAddFiles)
    Me.GroupBox1.Controls.Add(Me.btnClear)
    Me.GroupBox1.Controls.Add(Me.lvwDrawings)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(381, 428)
    Me.GroupBox1.TabIndex = 1
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Drawings"
    '
    'btnAddFolders
    '
    Me.btnAddFolders.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnAddFolders.Location = New System.Drawing.Point(265, 77)
    Me.btnAddFolders.Name = "btnAddFolders"
    Me.btnAddFolders.Size = New System.Drawing.Size(110, 23)
    Me.btnAddFolders.TabIndex = 3
    Me.btnAddFolders.Text = "Add folder..."
    Me.btnAddFolders.UseVisualStyleBackColor = True
    '
    'btnAddFiles
    '
    Me.btnAddFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnAddFiles.Location = New System.Drawing.Point(265, 48)
    Me.btnAddFiles.Name = "btnAddFiles"
    Me.btnAddFiles.Size = New System.Drawing.Size(110, 23)
    Me.btnAddFiles.TabIndex = 2
    Me.btnAddFiles.Text = "Add files..."
    Me.btnAddFiles.UseVisualStyleBackColor = True
    '
    'btnClear
    '
    Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnClear.Location = New System.Drawing.Point(265, 19)
    Me.btnClear.Name = "btnClear"
    Me.btnClear.Size = New System.Drawing.Size(110, 23)
    Me.btnClear.TabIndex = 1
    Me.btnClear.Text = "Clear"
    Me.btnClear.UseVisualStyleBackColor = True
    '
    'lvwDrawings
    '
    Me.lvwDrawings.AllowDrop = True
    Me.lvwDrawings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lvwDrawings.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chFilePath})
    Me.lvwDrawings.GridLines = True
    Me.lvwDrawings.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
    Me.lvwDrawings.Location = New System.Drawing.Point(6, 19)
    Me.lvwDrawings.Name = "lvwDrawings"
    Me.lvwDrawings.Size = New System.Drawing.Size(253, 403)
    Me.lvwDrawings.TabIndex = 0
    Me.lvwDrawings.UseCompatibleStateImageBehavior = False
    Me.lvwDrawings.View = System.Windows.Forms.View.Details
    '
    'chFilePath
    '
    Me.chFilePath.Text = "DWG file"
    Me.chFilePath.Width = 1000
    '
    'GroupBox2
    '
    Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox2.Controls.Add(Me.btnBrowseImages)
    Me.GroupBox2.Controls.Add(Me.txtImagesFolder)
    Me.GroupBox2.Location = New System.Drawing.Point(399, 12)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(428, 71)
    Me.GroupBox2.TabIndex = 2
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Extracted previews"
    '
    'btnBrowseImages
    '
    Me.btnBrowseImages.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnBrowseImages.Location = New System.Drawing.Point(392, 43)
    Me.btnBrowseImages.Name = "btnBrowseImages"
    Me.btnBrowseImages.Size = New System.Drawing.Size(30, 23)
    Me.btnBrowseImages.TabIndex = 1
    Me.btnBrowseImages.Text = "..."
    Me.btnBrowseImages.UseVisualStyleBackColor = True
    '
    'txtImagesFolder
    '
    Me.txtImagesFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtImagesFolder.Location = New System.Drawing.Point(6, 45)
    Me.txtImagesFolder.Name = "txtImagesFolder"
    Me.txtImagesFolder.Size = New System.Drawing.Size(380, 20)
    Me.txtImagesFolder.TabIndex = 0
    '
    'OpenFileDialog1
    '
    Me.OpenFileDialog1.FileName = "OpenFileDialog1"
    '
    'GroupBox3
    '
    Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox3.Controls.Add(Me.chkRelativePaths)
    Me.GroupBox3.Controls.Add(Me.Label1)
    Me.GroupBox3.Controls.Add(Me.nudColumns)
    Me.GroupBox3.Controls.Add(Me.btnBrowseHTMLPath)
    Me.GroupBox3.Controls.Add(Me.txtHTMLFilePath)
    Me.GroupBox3.Location = New System.Drawing.Point(399, 89)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(428, 97)
    Me.GroupBox3.TabIndex = 3
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "HTML file"
    '
    'btnBrowseHTMLPath
    '
    Me.btnBrowseHTMLPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnBrowseHTMLPath.Location = New System.Drawing.Point(392, 69)
    Me.btnBrowseHTMLPath.Name = "btnBrowseHTMLPath"
    Me.btnBrowseHTMLPath.Size = New System.Drawing.Size(30, 23)
    Me.btnBrowseHTMLPath.TabIndex = 3
    Me.btnBrowseHTMLPath.Text = "..."
    Me.btnBrowseHTMLPath.UseVisualStyleBackColor = True
    '
    'txtHTMLFilePath
    '
    Me.txtHTMLFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtHTMLFilePath.Location = New System.Drawing.Point(6, 71)
    Me.txtHTMLFilePath.Name = "txtHTMLFilePath"
    Me.txtHTMLFilePath.Size = New System.Drawing.Size(380, 20)
    Me.txtHTMLFilePath.TabIndex = 2
    '
    'btnGenerate
    '
    Me.btnGenerate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnGenerate.Location = New System.Drawing.Point(636, 287)
    Me.btnGenerate.Name = "btnGenerate"
    Me.btnGenerate.Size = New System.Drawing.Size(191, 51)
    Me.btnGenerate.TabIndex = 4
    Me.btnGenerate.Text = "Generate HTML Catalogue"
    Me.btnGenerate.UseVisualStyleBackColor = True
    '
    'GroupBox4
    '
    Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox4.Controls.Add(Me.lblProgress)
    Me.GroupBox4.Controls.Add(Me.ProgressBar1)
    Me.GroupBox4.Location = New System.Drawing.Point(399, 193)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(428, 76)
    Me.GroupBox4.TabIndex = 5
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Progress"
    '
    'ProgressBar1
    '
    Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ProgressBar1.Location = New System.Drawing.Point(7, 47)
    Me.ProgressBar1.Name = "ProgressBar1"
    Me.ProgressBar1.Size = New System.Drawing.Size(415, 23)
    Me.ProgressBar1.TabIndex = 0
    '
    'lblProgress
    '
    Me.lblProgress.AutoSize = True
    Me.lblProgress.Location = New System.Drawing.Point(6, 31)
    Me.lblProgress.Name = "lblProgress"
    Me.lblProgress.Size = New System.Drawing.Size(26, 13)
    Me.lblProgress.TabIndex = 6
    Me.lblProgress.Text = "File:"
    '
    'nudColumns
    '
    Me.nudColumns.Location = New System.Drawing.Point(59, 45)
    Me.nudColumns.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
    Me.nudColumns.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.nudColumns.Name = "nudColumns"
    Me.nudColumns.Size = New System.Drawing.Size(50, 20)
    Me.nudColumns.TabIndex = 4
    Me.nudColumns.Value = New Decimal(New Integer() {3, 0, 0, 0})
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(6, 47)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(47, 13)
    Me.Label1.TabIndex = 5
    Me.Label1.Text = "Columns"
    '
    'chkRelativePaths
    '
    Me.chkRelativePaths.AutoSize = True
    Me.chkRelativePaths.Checked = True
    Me.chkRelativePaths.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkRelativePaths.Location = New System.Drawing.Point(9, 22)
    Me.chkRelativePaths.Name = "chkRelativePaths"
    Me.chkRelativePaths.Size = New System.Drawing.Size(111, 17)
    Me.chkRelativePaths.TabIndex = 6
    Me.chkRelativePaths.Text = "Use relative paths"
    Me.chkRelativePaths.UseVisualStyleBackColor = True
    '
    'Form1
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(839, 487)
    Me.Controls.Add(Me.GroupBox4)
    Me.Controls.Add(Me.btnGenerate)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Form1"
    Me.Text = "Form1"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    Me.GroupBox4.ResumeLayout(False)
    Me.GroupBox4.PerformLayout()
    CType(Me.nudColumns, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents btnAddFolders As System.Windows.Forms.Button
  Friend WithEvents btnAddFiles As System.Windows.Forms.Button
  Friend WithEvents btnClear As System.Windows.Forms.Button
  Friend WithEvents lvwDrawings As System.Windows.Forms.ListView
  Friend WithEvents chFilePath As System.Windows.Forms.ColumnHeader
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents btnBrowseImages As System.Windows.Forms.Button
  Friend WithEvents txtImagesFolder As System.Windows.Forms.TextBox
  Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
  Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
  Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents btnBrowseHTMLPath As System.Windows.Forms.Button
  Friend WithEvents txtHTMLFilePath As System.Windows.Forms.TextBox
  Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
  Friend WithEvents btnGenerate As System.Windows.Forms.Button
  Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
  Friend WithEvents lblProgress As System.Windows.Forms.Label
  Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
  Friend WithEvents nudColumns As System.Windows.Forms.NumericUpDown
  Friend WithEvents chkRelativePaths As System.Windows.Forms.CheckBox
  Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
