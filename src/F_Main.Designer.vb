<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class F_Main
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_Main))
        Me.PAN_YesNoHelp = New System.Windows.Forms.Panel()
        Me.CHK_CreateLayouts = New System.Windows.Forms.CheckBox()
        Me.CMD_Help = New System.Windows.Forms.Button()
        Me.CMD_Cancel = New System.Windows.Forms.Button()
        Me.CMD_OK = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TXT_Filter = New System.Windows.Forms.TextBox()
        Me.CMD_HideOptions = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.COMB_ProjSysName = New System.Windows.Forms.ComboBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.COMB_ProjSysCategories = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.TREE_Files = New System.Windows.Forms.TreeView()
        Me.SPLIT_FileDetails = New System.Windows.Forms.Splitter()
        Me.PAN_FileDetails = New System.Windows.Forms.Panel()
        Me.PG_ImageDetails = New System.Windows.Forms.PropertyGrid()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.PICBOX_ImagePreview = New System.Windows.Forms.PictureBox()
        Me.CMD_DirectoryName_Select = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TXT_DirectoryName = New System.Windows.Forms.TextBox()
        Me.SPLIT_AppOptions = New System.Windows.Forms.Splitter()
        Me.PAN_AppOptions = New System.Windows.Forms.Panel()
        Me.PG_ProgProperties = New System.Windows.Forms.PropertyGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DLG_DirectorySelect = New System.Windows.Forms.FolderBrowserDialog()
        Me.TT_Main = New System.Windows.Forms.ToolTip(Me.components)
        Me.PAN_YesNoHelp.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.PAN_FileDetails.SuspendLayout()
        CType(Me.PICBOX_ImagePreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PAN_AppOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'PAN_YesNoHelp
        '
        Me.PAN_YesNoHelp.Controls.Add(Me.CHK_CreateLayouts)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Help)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_Cancel)
        Me.PAN_YesNoHelp.Controls.Add(Me.CMD_OK)
        Me.PAN_YesNoHelp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_YesNoHelp.Location = New System.Drawing.Point(0, 476)
        Me.PAN_YesNoHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.PAN_YesNoHelp.Name = "PAN_YesNoHelp"
        Me.PAN_YesNoHelp.Size = New System.Drawing.Size(742, 26)
        Me.PAN_YesNoHelp.TabIndex = 32
        '
        'CHK_CreateLayouts
        '
        Me.CHK_CreateLayouts.AutoSize = True
        Me.CHK_CreateLayouts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_CreateLayouts.Location = New System.Drawing.Point(127, 4)
        Me.CHK_CreateLayouts.Name = "CHK_CreateLayouts"
        Me.CHK_CreateLayouts.Size = New System.Drawing.Size(93, 17)
        Me.CHK_CreateLayouts.TabIndex = 3
        Me.CHK_CreateLayouts.Text = "create Layouts"
        Me.CHK_CreateLayouts.UseVisualStyleBackColor = True
        '
        'CMD_Help
        '
        Me.CMD_Help.Enabled = False
        Me.CMD_Help.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_Help.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Help.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Help.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_Help.Location = New System.Drawing.Point(2, 2)
        Me.CMD_Help.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_Help.Name = "CMD_Help"
        Me.CMD_Help.Size = New System.Drawing.Size(60, 22)
        Me.CMD_Help.TabIndex = 2
        Me.CMD_Help.Text = "Help"
        Me.CMD_Help.UseVisualStyleBackColor = True
        '
        'CMD_Cancel
        '
        Me.CMD_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CMD_Cancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_Cancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_Cancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_Cancel.Location = New System.Drawing.Point(63, 2)
        Me.CMD_Cancel.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_Cancel.Name = "CMD_Cancel"
        Me.CMD_Cancel.Size = New System.Drawing.Size(60, 22)
        Me.CMD_Cancel.TabIndex = 1
        Me.CMD_Cancel.Text = "Cancel"
        Me.CMD_Cancel.UseVisualStyleBackColor = True
        '
        'CMD_OK
        '
        Me.CMD_OK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CMD_OK.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_OK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_OK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_OK.Location = New System.Drawing.Point(224, 2)
        Me.CMD_OK.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_OK.Name = "CMD_OK"
        Me.CMD_OK.Size = New System.Drawing.Size(516, 22)
        Me.CMD_OK.TabIndex = 0
        Me.CMD_OK.Text = "I N S E R T"
        Me.TT_Main.SetToolTip(Me.CMD_OK, "Start inserting the images." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If ""create Layouts"" is checked then layouts will be crea" &
        "ted to show image-details and the image in bigger size.")
        Me.CMD_OK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 473)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(742, 3)
        Me.Panel1.TabIndex = 33
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.SPLIT_AppOptions)
        Me.Panel2.Controls.Add(Me.PAN_AppOptions)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(742, 473)
        Me.Panel2.TabIndex = 34
        '
        'Panel4
        '
        Me.Panel4.AutoScroll = True
        Me.Panel4.AutoScrollMinSize = New System.Drawing.Size(330, 0)
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.TXT_Filter)
        Me.Panel4.Controls.Add(Me.CMD_HideOptions)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.Panel8)
        Me.Panel4.Controls.Add(Me.Panel7)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Controls.Add(Me.CMD_DirectoryName_Select)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.TXT_DirectoryName)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(438, 473)
        Me.Panel4.TabIndex = 26
        '
        'TXT_Filter
        '
        Me.TXT_Filter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_Filter.Location = New System.Drawing.Point(220, 39)
        Me.TXT_Filter.Name = "TXT_Filter"
        Me.TXT_Filter.Size = New System.Drawing.Size(52, 20)
        Me.TXT_Filter.TabIndex = 31
        '
        'CMD_HideOptions
        '
        Me.CMD_HideOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_HideOptions.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.CMD_HideOptions.FlatAppearance.BorderSize = 0
        Me.CMD_HideOptions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_HideOptions.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.CMD_HideOptions.Location = New System.Drawing.Point(414, -3)
        Me.CMD_HideOptions.Name = "CMD_HideOptions"
        Me.CMD_HideOptions.Size = New System.Drawing.Size(28, 20)
        Me.CMD_HideOptions.TabIndex = 27
        Me.CMD_HideOptions.Text = ">>"
        Me.CMD_HideOptions.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.TT_Main.SetToolTip(Me.CMD_HideOptions, "hide/restore options")
        Me.CMD_HideOptions.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(436, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Files"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.COMB_ProjSysName)
        Me.Panel8.Location = New System.Drawing.Point(273, 39)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(137, 20)
        Me.Panel8.TabIndex = 30
        '
        'COMB_ProjSysName
        '
        Me.COMB_ProjSysName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_ProjSysName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_ProjSysName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_ProjSysName.FormattingEnabled = True
        Me.COMB_ProjSysName.Location = New System.Drawing.Point(0, 0)
        Me.COMB_ProjSysName.Name = "COMB_ProjSysName"
        Me.COMB_ProjSysName.Size = New System.Drawing.Size(137, 21)
        Me.COMB_ProjSysName.TabIndex = 0
        Me.TT_Main.SetToolTip(Me.COMB_ProjSysName, "Projectionsystem to use for transformation from LatLong to local coordinates")
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.COMB_ProjSysCategories)
        Me.Panel7.Location = New System.Drawing.Point(84, 39)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(135, 20)
        Me.Panel7.TabIndex = 29
        '
        'COMB_ProjSysCategories
        '
        Me.COMB_ProjSysCategories.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.COMB_ProjSysCategories.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.COMB_ProjSysCategories.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_ProjSysCategories.FormattingEnabled = True
        Me.COMB_ProjSysCategories.Location = New System.Drawing.Point(0, 0)
        Me.COMB_ProjSysCategories.Name = "COMB_ProjSysCategories"
        Me.COMB_ProjSysCategories.Size = New System.Drawing.Size(135, 21)
        Me.COMB_ProjSysCategories.TabIndex = 0
        Me.TT_Main.SetToolTip(Me.COMB_ProjSysCategories, "Projection: Group")
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(1, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Dest.Projection:"
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel5.Controls.Add(Me.Panel6)
        Me.Panel5.Controls.Add(Me.SPLIT_FileDetails)
        Me.Panel5.Controls.Add(Me.PAN_FileDetails)
        Me.Panel5.Location = New System.Drawing.Point(1, 60)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(433, 410)
        Me.Panel5.TabIndex = 27
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.TREE_Files)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.MinimumSize = New System.Drawing.Size(5, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(170, 410)
        Me.Panel6.TabIndex = 29
        '
        'TREE_Files
        '
        Me.TREE_Files.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TREE_Files.CheckBoxes = True
        Me.TREE_Files.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TREE_Files.Location = New System.Drawing.Point(0, 0)
        Me.TREE_Files.Name = "TREE_Files"
        Me.TREE_Files.Size = New System.Drawing.Size(170, 410)
        Me.TREE_Files.TabIndex = 25
        Me.TT_Main.SetToolTip(Me.TREE_Files, "List of images within the base folder." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Only checked items will be used for insertion " &
        "and layout-creation.")
        '
        'SPLIT_FileDetails
        '
        Me.SPLIT_FileDetails.Dock = System.Windows.Forms.DockStyle.Right
        Me.SPLIT_FileDetails.Location = New System.Drawing.Point(170, 0)
        Me.SPLIT_FileDetails.Name = "SPLIT_FileDetails"
        Me.SPLIT_FileDetails.Size = New System.Drawing.Size(3, 410)
        Me.SPLIT_FileDetails.TabIndex = 28
        Me.SPLIT_FileDetails.TabStop = False
        '
        'PAN_FileDetails
        '
        Me.PAN_FileDetails.Controls.Add(Me.PG_ImageDetails)
        Me.PAN_FileDetails.Controls.Add(Me.Splitter2)
        Me.PAN_FileDetails.Controls.Add(Me.PICBOX_ImagePreview)
        Me.PAN_FileDetails.Dock = System.Windows.Forms.DockStyle.Right
        Me.PAN_FileDetails.Location = New System.Drawing.Point(173, 0)
        Me.PAN_FileDetails.MinimumSize = New System.Drawing.Size(150, 0)
        Me.PAN_FileDetails.Name = "PAN_FileDetails"
        Me.PAN_FileDetails.Size = New System.Drawing.Size(260, 410)
        Me.PAN_FileDetails.TabIndex = 27
        '
        'PG_ImageDetails
        '
        Me.PG_ImageDetails.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PG_ImageDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PG_ImageDetails.Location = New System.Drawing.Point(0, 170)
        Me.PG_ImageDetails.Name = "PG_ImageDetails"
        Me.PG_ImageDetails.Size = New System.Drawing.Size(260, 240)
        Me.PG_ImageDetails.TabIndex = 28
        Me.PG_ImageDetails.ToolbarVisible = False
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 166)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(260, 4)
        Me.Splitter2.TabIndex = 27
        Me.Splitter2.TabStop = False
        '
        'PICBOX_ImagePreview
        '
        Me.PICBOX_ImagePreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PICBOX_ImagePreview.Dock = System.Windows.Forms.DockStyle.Top
        Me.PICBOX_ImagePreview.Location = New System.Drawing.Point(0, 0)
        Me.PICBOX_ImagePreview.Name = "PICBOX_ImagePreview"
        Me.PICBOX_ImagePreview.Size = New System.Drawing.Size(260, 166)
        Me.PICBOX_ImagePreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PICBOX_ImagePreview.TabIndex = 26
        Me.PICBOX_ImagePreview.TabStop = False
        '
        'CMD_DirectoryName_Select
        '
        Me.CMD_DirectoryName_Select.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_DirectoryName_Select.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_DirectoryName_Select.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_DirectoryName_Select.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_DirectoryName_Select.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_DirectoryName_Select.Image = CType(resources.GetObject("CMD_DirectoryName_Select.Image"), System.Drawing.Image)
        Me.CMD_DirectoryName_Select.Location = New System.Drawing.Point(411, 18)
        Me.CMD_DirectoryName_Select.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_DirectoryName_Select.Name = "CMD_DirectoryName_Select"
        Me.CMD_DirectoryName_Select.Size = New System.Drawing.Size(24, 20)
        Me.CMD_DirectoryName_Select.TabIndex = 24
        Me.CMD_DirectoryName_Select.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(1, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Folder:"
        '
        'TXT_DirectoryName
        '
        Me.TXT_DirectoryName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_DirectoryName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_DirectoryName.Location = New System.Drawing.Point(54, 18)
        Me.TXT_DirectoryName.Name = "TXT_DirectoryName"
        Me.TXT_DirectoryName.Size = New System.Drawing.Size(356, 20)
        Me.TXT_DirectoryName.TabIndex = 4
        Me.TT_Main.SetToolTip(Me.TXT_DirectoryName, "Base-folder for search start (searching for images).")
        '
        'SPLIT_AppOptions
        '
        Me.SPLIT_AppOptions.Dock = System.Windows.Forms.DockStyle.Right
        Me.SPLIT_AppOptions.Location = New System.Drawing.Point(438, 0)
        Me.SPLIT_AppOptions.Name = "SPLIT_AppOptions"
        Me.SPLIT_AppOptions.Size = New System.Drawing.Size(3, 473)
        Me.SPLIT_AppOptions.TabIndex = 1
        Me.SPLIT_AppOptions.TabStop = False
        '
        'PAN_AppOptions
        '
        Me.PAN_AppOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_AppOptions.Controls.Add(Me.PG_ProgProperties)
        Me.PAN_AppOptions.Controls.Add(Me.Label1)
        Me.PAN_AppOptions.Dock = System.Windows.Forms.DockStyle.Right
        Me.PAN_AppOptions.Location = New System.Drawing.Point(441, 0)
        Me.PAN_AppOptions.Name = "PAN_AppOptions"
        Me.PAN_AppOptions.Size = New System.Drawing.Size(301, 473)
        Me.PAN_AppOptions.TabIndex = 0
        '
        'PG_ProgProperties
        '
        Me.PG_ProgProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PG_ProgProperties.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PG_ProgProperties.Location = New System.Drawing.Point(0, 17)
        Me.PG_ProgProperties.Name = "PG_ProgProperties"
        Me.PG_ProgProperties.Size = New System.Drawing.Size(299, 453)
        Me.PG_ProgProperties.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(299, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Options"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DLG_DirectorySelect
        '
        Me.DLG_DirectorySelect.ShowNewFolderButton = False
        '
        'F_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(742, 502)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PAN_YesNoHelp)
        Me.Name = "F_Main"
        Me.Text = "RalraTia"
        Me.PAN_YesNoHelp.ResumeLayout(False)
        Me.PAN_YesNoHelp.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.PAN_FileDetails.ResumeLayout(False)
        CType(Me.PICBOX_ImagePreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PAN_AppOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PAN_YesNoHelp As System.Windows.Forms.Panel
    Friend WithEvents CMD_Help As System.Windows.Forms.Button
    Friend WithEvents CMD_Cancel As System.Windows.Forms.Button
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CMD_DirectoryName_Select As System.Windows.Forms.Button
    Friend WithEvents TXT_DirectoryName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SPLIT_AppOptions As System.Windows.Forms.Splitter
    Friend WithEvents PAN_AppOptions As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TREE_Files As System.Windows.Forms.TreeView
    Friend WithEvents DLG_DirectorySelect As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Private WithEvents PICBOX_ImagePreview As System.Windows.Forms.PictureBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents SPLIT_FileDetails As System.Windows.Forms.Splitter
    Friend WithEvents PAN_FileDetails As System.Windows.Forms.Panel
    Friend WithEvents PG_ImageDetails As System.Windows.Forms.PropertyGrid
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents COMB_ProjSysName As System.Windows.Forms.ComboBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents COMB_ProjSysCategories As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PG_ProgProperties As System.Windows.Forms.PropertyGrid
    Friend WithEvents CHK_CreateLayouts As System.Windows.Forms.CheckBox
    Friend WithEvents TT_Main As System.Windows.Forms.ToolTip
    Friend WithEvents CMD_HideOptions As System.Windows.Forms.Button
    Friend WithEvents TXT_Filter As System.Windows.Forms.TextBox
End Class
