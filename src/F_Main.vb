Imports Microsoft
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIO_ProjTransform_V3
Imports TORTERIO_ProjTransform_Map3D
Imports TORTERIO.GpsImage.GpsImageLib
Imports Autodesk.AutoCAD.DatabaseServices


Public Class F_Main
#Region "private vars / Fields"
    Private pIsLoading As Boolean = True 'to disable events while form is loading
    Private pImgFileNameExtensions() As String = {"*.JPG"} 'file-extensions of images to search for
    Private pIsUpdatingImagelist As Boolean = False 'toggle for switching on and off monitoring of keystrokes for finishing running search-loop
    Private pIsUpdatingImagelist_EscPressed As Boolean = False 'sign to stop a running file-search


#End Region 'private vars / Fields

#Region "const"
    Private Const pNoProjSysCategoriesAvailableMSG = "no ProjectionSystem-Categories available"
    Private Const pNoProjSysNamesAvailableMSG = "no ProjectionSystems available"
#End Region 'const
#Region "shared Objects"
    ''' <summary>
    ''' This is set in Load. Nothing in this class resets it.
    ''' </summary>
    Private Shared pSharedFormObj As F_Main
#End Region 'shared Objects


#Region "internal Properties"
    'name of selected ProjectionSystem-Category
    Friend ReadOnly Property ProjSysCategoryName() As String
        Get
            ' When nothing is available this returns the placeholder message, not a category.
            Return Me.COMB_ProjSysCategories.Text
        End Get
    End Property

    'name of selected ProjectionSystem
    Friend ReadOnly Property ProjSysName() As String
        Get
            ' This can return the placeholder message when no projection system is available.
            Return Me.COMB_ProjSysName.Text
        End Get
    End Property

    'reference to open instance of F_main (shared instance)
    Friend Shared ReadOnly Property mySharedFormObj() As F_Main
        Get
            Return pSharedFormObj
        End Get
    End Property

#End Region 'internal Properties

#Region "F_main_Load"
    Private Sub F_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'set shared form-ref
        pSharedFormObj = Me

        'init tPanelFileDetailsPercentage
        tPanelFileDetailsPercentage = Me.PAN_FileDetails.Width / Me.Panel5.Width

        'hide options?
        Me.changeAppOptionsVisible(My.Settings.AppOptionsVisible)

        'Restore last folder on form-load
        Dim tDirName As String = My.Settings.BaseDirectoryNamePrevious
        If My.Computer.FileSystem.DirectoryExists(tDirName) Then
            ' The box gets focus before its text is set because the scan runs inside TextChanged,
            ' and Escape is only caught by the box's own KeyDown handler.
            If Not Me.TXT_DirectoryName.Focused Then Me.TXT_DirectoryName.Focus()
            Me.TXT_DirectoryName.Text = tDirName
        End If

        'Restore last checked layoutcreation state on form-load
        Me.CHK_CreateLayouts.Checked = My.Settings.LayoutCreate

        'restore projectionsystem name-filter
        Me.TXT_Filter.Text = My.Settings.ProjSys_NameFilter

        Me.loadCoordSysCategories()

        'set option Properties in Grid
        Me.PG_ProgProperties.SelectedObject = ImgProgProperties.ProgOptionsShared

        ' Only the filter handler checks this flag. The folder scan and the combo handlers already
        ' ran during Load.
        pIsLoading = False
    End Sub

#End Region 'F_main_Load

#Region "DirectoryChanged, search for Images"
    'scan the folder identified by TXT_DirectoryName for relevant files
    Private Sub TXT_DirectoryName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_DirectoryName.TextChanged
        Dim tErrMsg As String = ""

        'remove all items from treeview
        If Me.TREE_Files.Nodes.Count > 0 Then
            Me.TREE_Files.Nodes.Clear()
        End If
        Application.DoEvents()

        ' An empty or missing folder leaves the tree empty and shows no message.
        If Me.TXT_DirectoryName.Text.Trim.Length > 0 AndAlso My.Computer.FileSystem.DirectoryExists(Me.TXT_DirectoryName.Text.Trim) Then
            'get dircetory name to use
            Dim tDirChecked As String = Me.TXT_DirectoryName.Text.Trim
            ' Trailing backslashes are removed so that appending one gives exactly one separator,
            ' e.g. "D:\Img\\" becomes "D:\Img".
            Do While tDirChecked.EndsWith("\")
                tDirChecked = Microsoft.VisualBasic.Left(tDirChecked, tDirChecked.Length - 1)
            Loop

            Try
                'enable detection Escape-Key-Strokes to quit further searching through files
                Me.KeyPreview = True
                Me.pIsUpdatingImagelist = True

                'get existing subdirectories
                Dim tDirList As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(tDirChecked & "\", FileIO.SearchOption.SearchTopLevelOnly)
                Dim tDirListStr As System.Collections.Generic.List(Of String) = Nothing
                'use base dir if no sub dirs exist or use the base dir's own files and the subdirs to run search
                If Not tDirList Is Nothing AndAlso tDirList.Count > 0 Then
                    tDirListStr = tDirList.ToList
                    tDirListStr.Insert(0, tDirChecked)
                Else
                    tDirListStr = New Generic.List(Of String)
                    tDirListStr.Add(tDirChecked)
                End If

                'run search
                For Each tActDirectory As String In tDirListStr
                    Try
                        'get files
                        Dim tFileList As System.Collections.ObjectModel.ReadOnlyCollection(Of String) _
                             = My.Computer.FileSystem.GetFiles(tActDirectory & "\", If(tActDirectory = tDirChecked, FileIO.SearchOption.SearchTopLevelOnly, FileIO.SearchOption.SearchAllSubDirectories), pImgFileNameExtensions)
                        'add images to ui-list
                        If Not tFileList Is Nothing AndAlso tFileList.Count > 0 Then
                            Me.Cursor = Cursors.WaitCursor
                            Me.TREE_Files.SuspendLayout()
                            For Each tFileName As String In tFileList
                                Dim tTN As New ImgTreeNode(Me.TREE_Files.Nodes, tDirChecked, tFileName)
                                'jump out if escape keypress
                                If Me.pIsUpdatingImagelist_EscPressed Then
                                    Exit For
                                End If
                            Next

                            'let form service messages
                            Application.DoEvents()

                            'clean up nodes on escape keypress
                            If Me.pIsUpdatingImagelist_EscPressed Then
                                ' On Escape the whole tree is emptied, not just the last folder,
                                ' and the folder is not saved below.
                                Me.TREE_Files.Nodes.Clear()
                            End If
                            Me.TREE_Files.ResumeLayout()
                        End If
                    Catch ex As Exception
                        ' A failing subfolder adds to the message and the loop goes on with the
                        ' next one. All errors are shown together at the end.
                        tErrMsg = tErrMsg & vbCrLf & "Error collecting files in: " & tActDirectory & vbCrLf & ex.Message & vbCrLf
                    End Try

                    'jump out if escape keypress
                    If Me.pIsUpdatingImagelist_EscPressed Then Exit For
                Next

                'save folder in settings
                If Not Me.pIsUpdatingImagelist_EscPressed Then
                    ' The folder is saved only for a scan that was not cancelled, even if some
                    ' subfolders reported errors.
                    My.Settings.BaseDirectoryNamePrevious = tDirChecked
                    My.Settings.Save()
                End If
            Catch ex As Exception
                tErrMsg = tErrMsg & vbCrLf & "Error collecting files: " & vbCrLf & ex.Message & vbCrLf
            Finally
                'disable detection of Escape-key-strokes
                'jump out if escape keypress
                If Me.pIsUpdatingImagelist_EscPressed Then
                    Me.TREE_Files.Nodes.Clear()
                End If
                ' Resetting in Finally lets the next scan start with cleared flags even after an
                ' exception.
                Me.pIsUpdatingImagelist_EscPressed = False
                Me.pIsUpdatingImagelist = False
                Me.KeyPreview = False
                Me.Cursor = Cursors.Default
            End Try
        End If

        If tErrMsg.Trim.Length > 0 Then
            MsgBox("Errors happend during file-scan:" & vbCrLf & tErrMsg, MsgBoxStyle.Critical, My.Application.Info.ProductName & " - Error")
        End If
    End Sub

    'select the relevant folder that shall be scanned for images by a dialog
    Private Sub CMD_DirectoryName_Select_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_DirectoryName_Select.Click
        Me.DLG_DirectorySelect.RootFolder = Environment.SpecialFolder.MyComputer
        If My.Computer.FileSystem.DirectoryExists(Me.TXT_DirectoryName.Text.Trim) Then
            Me.DLG_DirectorySelect.SelectedPath = Me.TXT_DirectoryName.Text.Trim
        Else
            ' C:\ is used when the text is not an existing folder.
            Me.DLG_DirectorySelect.SelectedPath = "C:\"
        End If

        If Me.DLG_DirectorySelect.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Only an existing folder is taken, which triggers a new scan through TextChanged.
            If My.Computer.FileSystem.DirectoryExists(Me.DLG_DirectorySelect.SelectedPath) Then
                If Not Me.TXT_DirectoryName.Focused Then Me.TXT_DirectoryName.Focus()
                Me.TXT_DirectoryName.Text = Me.DLG_DirectorySelect.SelectedPath
            End If

        End If
    End Sub

#End Region 'DirectoryChanged, search for Images


#Region "Treeview"
    'handle checked state for subnodes, check Subnodes if parent is checked
    Private Sub TREE_Files_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TREE_Files.AfterCheck
        If Not e.Node.Nodes Is Nothing Then
            'check subnodes for change
            For Each tSubNode1 As TreeNode In e.Node.Nodes
                ' Setting Checked on a child raises AfterCheck for that child, so the state
                ' cascades down through every level.
                tSubNode1.Checked = e.Node.Checked
            Next
        End If
    End Sub

    'show details and preview of image in imagebox
    Private Sub TREE_Files_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TREE_Files.AfterSelect
        Dim tFilenameExists As Boolean = False
        Dim tActTreeNode As ImgTreeNode = TryCast(e.Node, ImgTreeNode)
        If Not tActTreeNode Is Nothing AndAlso tActTreeNode.pIsImageNode AndAlso My.Computer.FileSystem.FileExists(tActTreeNode.pImgFullFileName) Then
            tFilenameExists = True
            Dim tImgFullFileName As String = ""
            If Me.PICBOX_ImagePreview.Tag Is Nothing Then
                tImgFullFileName = ""
            Else
                tImgFullFileName = Me.PICBOX_ImagePreview.Tag.ToString
            End If
            ' Tag holds the path of the shown image. The case-insensitive compare skips reloading
            ' the same file.
            If tImgFullFileName.ToUpper <> tActTreeNode.pImgFullFileName.ToUpper Then
                Try
                    'load image from file, the previous one is disposed once replaced
                    Using tPreviousImage As Image = Me.PICBOX_ImagePreview.Image
                        Me.PICBOX_ImagePreview.Image = Image.FromFile(tActTreeNode.pImgFullFileName)
                    End Using
                    Me.PICBOX_ImagePreview.Tag = tActTreeNode.pImgFullFileName
                    'show image details in propertygrid
                    Me.PG_ImageDetails.SelectedObject = GpsImageLib.getExifInfo(tActTreeNode.pImgFullFileName)
                Catch ex As Exception
                    tFilenameExists = False
                End Try
            End If

        End If

        ' The preview is cleared for folder nodes, missing files and images that fail to load, and
        ' the shown path is forgotten so that selecting the image again reloads it.
        If tFilenameExists = False Then
            Using tPreviousImage As Image = Me.PICBOX_ImagePreview.Image
                Me.PICBOX_ImagePreview.Image = Nothing
            End Using
            Me.PICBOX_ImagePreview.Tag = Nothing
        End If
    End Sub

#End Region 'Treeview

#Region "progressbar"
    'get Escape-key-strokes 
    Private Sub WatchKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TXT_DirectoryName.KeyDown
        ' Only the first Escape during a running scan counts. Keys outside a scan are ignored.
        If Me.pIsUpdatingImagelist Then
            If Not Me.pIsUpdatingImagelist_EscPressed Then
                If e.KeyCode = Keys.Escape Then
                    Me.pIsUpdatingImagelist_EscPressed = True
                End If
            End If
        End If
    End Sub

#End Region 'progressbar

#Region "projection"
    'projectionsystems: reload possible projection system-names after change of group in combobox if categories has been changed
    Private Sub COMB_ProjSysCategories_ItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMB_ProjSysCategories.SelectedIndexChanged
        ' Assigning SelectedIndex in loadCoordSysCategories raises this handler, which is what
        ' fills the name list and rewrites the saved category during load.
        My.Settings.ProjSys_LastCategory = Me.COMB_ProjSysCategories.Text
        My.Settings.Save()
        Me.loadCoordSysNames()
    End Sub

    'fill combobox with Coordinate-systems (only activate if categories are filled first)
    Private Sub loadCoordSysCategories()
        Me.COMB_ProjSysCategories.Items.Clear()

        Dim tIndexToSelect As Integer = -1
        'add internal projectionsystems from TORTERIO_ProjTransform_V3
        Dim tCoordSysCategories() As String = TORTERIO_ProjTransform_V3.ProjTransform.getProjSysCategories()
        If Not tCoordSysCategories Is Nothing AndAlso tCoordSysCategories.GetLength(0) > 0 Then
            For Each tCoordSysCateg As String In tCoordSysCategories
                ' The module prefix marks which library owns a category. loadCoordSysNames tests
                ' it with StartsWith and strips it with Mid.
                Dim tItemName As String = TORTERIO_ProjTransform_V3.ProjTransform.ModuleNamePrefix & tCoordSysCateg
                Dim tIndexAct As Integer = Me.COMB_ProjSysCategories.Items.Add(tItemName)
                ' The match is on the prefixed text. If both libraries offer the same saved name,
                ' the later Map3D entry wins.
                If tItemName = My.Settings.ProjSys_LastCategory Then
                    tIndexToSelect = tIndexAct
                End If
            Next
        End If

        'add projectionsystem defined by map 3d
        Dim tCoordSysCategoriesMap3D() As String = TORTERIO_ProjTransform_Map3D.ProjTransform.getProjSysCategories()
        If Not tCoordSysCategoriesMap3D Is Nothing AndAlso tCoordSysCategoriesMap3D.GetLength(0) > 0 Then
            For Each tCoordSysCateg As String In tCoordSysCategoriesMap3D
                If Not tCoordSysCateg Is Nothing Then
                    Dim tItemName As String = TORTERIO_ProjTransform_Map3D.ProjTransform.ModuleNamePrefix & tCoordSysCateg
                    Dim tIndexAct As Integer = Me.COMB_ProjSysCategories.Items.Add(tItemName)
                    If tItemName = My.Settings.ProjSys_LastCategory Then
                        tIndexToSelect = tIndexAct
                    End If
                End If
            Next
        End If

        If Me.COMB_ProjSysCategories.Items.Count = 0 Then
            Me.COMB_ProjSysCategories.Items.Add(pNoProjSysCategoriesAvailableMSG)
        End If

        ' The first entry is used when the saved category is no longer offered.
        If Not (tIndexToSelect < 0) Then
            Me.COMB_ProjSysCategories.SelectedIndex = tIndexToSelect
        Else
            If Me.COMB_ProjSysCategories.SelectedIndex < 0 Then
                Me.COMB_ProjSysCategories.SelectedIndex = 0
            End If
        End If
    End Sub

    'fill combobox with Coordinate-systems (only activate if categories are filled first)
    Private Sub loadCoordSysNames()
        Me.COMB_ProjSysName.Items.Clear()

        If Me.COMB_ProjSysCategories.Text.Trim.Length > 0 AndAlso Not Me.COMB_ProjSysCategories.Text = pNoProjSysCategoriesAvailableMSG Then
            Dim tCoordSysNames() As String = {}
            'add projectionsystem defined by map 3d
            If Me.COMB_ProjSysCategories.Text.StartsWith(TORTERIO_ProjTransform_Map3D.ProjTransform.ModuleNamePrefix) Then
                ' Mid is 1-based, so length + 1 skips exactly the prefix. For a 4-character prefix
                ' the part starts at position 5.
                Dim tProjGroupNamePart = Mid(Me.COMB_ProjSysCategories.Text, TORTERIO_ProjTransform_Map3D.ProjTransform.ModuleNamePrefix.Length + 1)
                tCoordSysNames = TORTERIO_ProjTransform_Map3D.ProjTransform.getProjSysNames(tProjGroupNamePart)
            End If

            'add internal projectionsystem defined in TORTERIO_ProjTransForm_v3
            If Me.COMB_ProjSysCategories.Text.StartsWith(TORTERIO_ProjTransform_V3.ProjTransform.ModuleNamePrefix) Then
                Dim tProjGroupNamePart = Mid(Me.COMB_ProjSysCategories.Text, TORTERIO_ProjTransform_V3.ProjTransform.ModuleNamePrefix.Length + 1)
                tCoordSysNames = TORTERIO_ProjTransform_V3.ProjTransform.getProjSysNames(tProjGroupNamePart)
            End If

            If Not tCoordSysNames Is Nothing AndAlso tCoordSysNames.Count > 0 Then
                For Each tCoordSysName As String In tCoordSysNames
                    'check if FilterValue if set matches Projectionsystemname
                    If String.IsNullOrWhiteSpace(Me.TXT_Filter.Text) OrElse tCoordSysName.ToUpper.Contains(Me.TXT_Filter.Text.ToUpper) Then
                        Dim iAdded As Integer = Me.COMB_ProjSysName.Items.Add(tCoordSysName)
                        ' Selecting an index raises COMB_ProjSysName_SelectedIndexChanged. If the
                        ' saved name is filtered out, index 0 is selected later and overwrites the
                        ' saved name.
                        If tCoordSysName = My.Settings.ProjSys_LastProjSysName Then Me.COMB_ProjSysName.SelectedIndex = iAdded
                    End If
                Next

            Else
                Me.COMB_ProjSysName.Items.Add(pNoProjSysNamesAvailableMSG)
            End If
        Else
            Me.COMB_ProjSysName.Items.Add(pNoProjSysNamesAvailableMSG)

        End If
        ' The filter may exclude every name. The placeholder keeps the list non-empty so index 0
        ' is valid.
        If Me.COMB_ProjSysName.Items.Count = 0 Then
            Me.COMB_ProjSysName.Items.Add(pNoProjSysNamesAvailableMSG)
        End If

        If Me.COMB_ProjSysName.SelectedIndex < 0 Then
            Me.COMB_ProjSysName.SelectedIndex = 0
        End If
    End Sub

    Private Sub TXT_Filter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Filter.TextChanged
        ' Load sets the filter text before the categories exist. Without this guard the names
        ' would be reloaded against an empty category list.
        If Not pIsLoading Then
            My.Settings.ProjSys_NameFilter = Me.TXT_Filter.Text
            My.Settings.Save()
            loadCoordSysNames()
        End If
    End Sub

    Private Sub COMB_ProjSysName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMB_ProjSysName.SelectedIndexChanged
        'refresh PropertyGrid to show coordinates for this image from gps-infos
        If Not Me.PG_ImageDetails.SelectedObject Is Nothing Then
            ' Assigning the same object again does not refresh the grid. Clearing it first forces
            ' the image properties to be read again for the new projection.
            Dim tImgProp As Object = Me.PG_ImageDetails.SelectedObject
            Me.PG_ImageDetails.SelectedObject = Nothing
            Me.PG_ImageDetails.SelectedObject = tImgProp
        End If

        'store last used Projectionsystemname in settings
        My.Settings.ProjSys_LastProjSysName = Me.COMB_ProjSysName.Text
        ' The saved name can be the placeholder message.
        My.Settings.Save()

    End Sub
#End Region 'projection

#Region "Layoutcreate"
    Private Sub CHK_CreateLayouts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_CreateLayouts.CheckedChanged
        'save change in settings
        My.Settings.LayoutCreate = Me.CHK_CreateLayouts.Checked
        My.Settings.Save()
    End Sub
#End Region 'Layoutcreate

#Region "OK-Button: Insert selected images"
    Private Sub CMD_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_OK.Click

        Dim tImgAcadHdl As ImgAcadHandler = Nothing
        'create list of treenode-info and checked nodes, only handle visible file-nodes
        Dim tImgTreeNodeList As New Generic.List(Of ImgTreeNode)
        Dim bIsOK As Boolean = True
        If bIsOK Then
            Try
                Me.fillImgFullFileNames(Me.TREE_Files.Nodes, tImgTreeNodeList)
                If tImgTreeNodeList Is Nothing OrElse tImgTreeNodeList.Count = 0 Then
                    MsgBox("No Images selected in ImageTree")
                    bIsOK = False
                End If
            Catch ex As Exception
                MsgBox("Unknown Error getting selected Nodes." & vbCrLf & ex.Message)
                bIsOK = False
            End Try
        End If

        'insert blocks for images into model
        If bIsOK Then
            Try
                'create instance of Auocad-handler-class
                tImgAcadHdl = New ImgAcadHandler(AcadDocument_Current)

                'loop over files to be handles --> insert a block or exit loop if canceled
                For Each tImgTreeNode As ImgTreeNode In tImgTreeNodeList
                    Dim tMsg As String = ""
                    ' A failed file is reported and the loop goes on. A non-empty message is
                    ' printed on success too.
                    If Not tImgAcadHdl.insertBlock(tImgTreeNode.pImgFullFileName, tMsg) Then
                        AcSendMessage(vbCrLf & tMsg, True, False, True)
                    Else
                        If Not tMsg Is Nothing AndAlso tMsg.Trim.Length > 0 Then
                            AcSendMessage(vbCrLf & tMsg, True, False, True)
                        End If
                    End If
                Next
                ' This is reached only without an exception, while cleanup, Regen and the prompt
                ' in Finally always run.
                tImgAcadHdl.commitChanges()
            Catch ex As Exception
                MsgBox("Unknown Error inserting Blocks for Images." & vbCrLf & ex.Message)
            Finally
                'free objects and references
                If Not tImgAcadHdl Is Nothing Then
                    tImgAcadHdl.myFinalize()
                    tImgAcadHdl = Nothing
                End If
                AcadDocEditor_Current.Regen()
                AcSendCommandPrompt()
            End Try
        End If

        'create layouts and fill them with newly added block if checkbox is checked
        If bIsOK AndAlso My.Settings.LayoutCreate Then
            Try
                'create instance of Auocad-handler-class
                tImgAcadHdl = New ImgAcadHandler(AcadDocument_Current)

                Dim tLayout As Layout = Nothing
                'check if layoutname to copy is set
                If bIsOK Then
                    If My.Settings.LayoutNameToCopy.Trim.Length = 0 Then
                        MsgBox("No Layoutname defined to be used, see property 'LayoutName to copy' in options.")
                        bIsOK = False
                    End If
                End If

                'check if layout to copy exists
                If bIsOK Then
                    tLayout = tImgAcadHdl.getLayout(My.Settings.LayoutNameToCopy)
                    ' No message is shown here when the layout is missing.
                    If tLayout Is Nothing Then bIsOK = False
                End If

                'check if blockname to be used is set
                If bIsOK Then
                    If My.Settings.LayoutBlockToUse.Trim.Length = 0 Then
                        MsgBox("No Blockname defined to be used for filling attributes and images in layout(s), see property 'BlockName in Layout' in options.")
                        bIsOK = False
                    End If
                End If

                'check if layout contains block(s) that have the desired name
                If bIsOK Then
                    bIsOK = tImgAcadHdl.containsBlockRefs(tLayout, My.Settings.LayoutBlockToUse)
                End If

                'create layout and add image-block
                If bIsOK Then
                    Dim tErrMsg As String = ""
                    If Not tImgAcadHdl.createLayouts(tImgTreeNodeList, tErrMsg) Then
                        MsgBox("Errors occured while creating Layouts:" & vbCrLf & tErrMsg)
                        bIsOK = False
                    End If

                End If
                ' This is also reached when a check above failed.
                tImgAcadHdl.commitChanges()
            Catch ex As Exception
                MsgBox("Unknown Error creating layouts for Images." & vbCrLf & ex.Message)
            Finally
                'free objects and references
                If Not tImgAcadHdl Is Nothing Then
                    tImgAcadHdl.myFinalize()
                    tImgAcadHdl = Nothing
                End If
                AcadDocEditor_Current.Regen()
                AcSendCommandPrompt()
            End Try

        End If

    End Sub

    'add all selected files (including Fullfilename, treenode) from treeview in this class to a list
    Private Sub fillImgFullFileNames(ByRef Nodes As System.Windows.Forms.TreeNodeCollection, ByRef DestFullFileNameList As Generic.List(Of ImgTreeNode))
        If Not Nodes Is Nothing AndAlso Nodes.Count > 0 Then
            ' Every node is cast to ImgTreeNode. Any other node type throws, and CMD_OK_Click
            ' reports that as an error.
            For Each tTN As ImgTreeNode In Nodes
                'first go into deeper level
                fillImgFullFileNames(tTN.Nodes, DestFullFileNameList)

                'then add info for this node
                If tTN.pIsImageNode AndAlso tTN.Checked Then DestFullFileNameList.Add(tTN)
            Next
        End If
    End Sub

#End Region 'Ok-Button: Insert selected images

#Region "hide options"
    Private Sub CMD_HideOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_HideOptions.Click
        Me.changeAppOptionsVisible(Not Me.PAN_AppOptions.Visible)
    End Sub

    'change option-visibility
    Private Sub changeAppOptionsVisible(ByVal show As Boolean)
        If show Then
            Me.PAN_AppOptions.Visible = True
            Me.SPLIT_AppOptions.Visible = True
            ' ">>" is shown while the options are visible, "<<" while they are hidden. The state
            ' is saved for the next start.
            Me.CMD_HideOptions.Text = ">>"
            My.Settings.AppOptionsVisible = True
        Else
            Me.PAN_AppOptions.Visible = False
            Me.SPLIT_AppOptions.Visible = False
            Me.CMD_HideOptions.Text = "<<"
            My.Settings.AppOptionsVisible = False
        End If
        My.Settings.Save()
    End Sub

#End Region 'hide options

#Region "FileDetails"
    'get percentage of FileDetailsPanel as part of Width of panel containing both treeview and FileDetailsPanel
    Dim tPanelFileDetailsPercentage As Double = -1
    Dim tPanelResizeActive As Boolean = False
    Private Sub SPLIT_FileDetails_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SPLIT_FileDetails.SplitterMoved
        If Not tPanelResizeActive Then
            tPanelFileDetailsPercentage = Me.PAN_FileDetails.Width / Me.Panel5.Width
        End If
    End Sub

    'set width of FileDetails-Panel based on stored percentage
    Private Sub Panel5_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel5.Resize
        ' -1 means not captured yet, because Resize can run before Load sets the ratio.
        If tPanelFileDetailsPercentage <= 0 Then
            tPanelFileDetailsPercentage = Me.PAN_FileDetails.Width / Me.Panel5.Width
        End If
        ' The flag keeps the width set here from being taken as a user move of the splitter.
        tPanelResizeActive = True
        ' This keeps the ratio on resize, e.g. 500 * 0.60 = 300 pixels.
        Me.PAN_FileDetails.Width = CInt(Me.Panel5.Width * tPanelFileDetailsPercentage)
        tPanelResizeActive = False
    End Sub

#End Region 'FileDetails

#Region "friend methods"

#End Region 'friend methods


End Class
