' Builds a Windows Forms tree of folders and photos. The single-argument constructor makes a
' folder node labelled with the last path segment. The three-argument constructor makes an image
' node: it reuses or creates a node for the base folder and for each intermediate folder, then
' adds itself as the leaf. Folder nodes keep their full path in pDirFullName, and image nodes keep
' their full file name in pImgFullFileName.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Friend Class ImgTreeNode
    Inherits TreeNode

    Friend pDirFullName As String = ""
    Friend pImgFullFileName As String = ""
    Friend pIsImageNode As Boolean = False

    Public Sub New(ByVal FullDirName As String)
        ' Mid is 1-based and LastIndexOf is 0-based, so +2 starts just after the last separator:
        ' "C:\Photos\Trip" gives "Trip". With no separator, LastIndexOf is -1 and the whole string
        ' is used.
        MyBase.New(Mid(FullDirName, FullDirName.LastIndexOf(IO.Path.DirectorySeparatorChar) + 2))
        pDirFullName = FullDirName
    End Sub

    Public Sub New(ByRef BaseNodes As TreeNodeCollection, ByVal BaseDirName As String, ByVal ImgFullFileName As String)
        ' ImgFullFileName must start with BaseDirName; dropping that prefix and the separator
        ' leaves the relative path. For base 'C:\Photos' (9 characters) and 'C:\Photos\A\x.jpg',
        ' Mid from 11 gives 'A\x.jpg', which splits into 'A' and 'x.jpg'.
        Dim ImgBaseName As String = Mid(ImgFullFileName, BaseDirName.Length + 2)

        Dim FolderParts() As String = ImgBaseName.Split(IO.Path.DirectorySeparatorChar)
        Dim CurNodeItems As TreeNodeCollection = BaseNodes
        Dim CurPath As String = BaseDirName
        Dim CurImgTreeNode As ImgTreeNode = Nothing

        If Not CurNodeItems.ContainsDirectoryNode(BaseDirName) Then
            Dim FolderSpaceTreeNode As New ImgTreeNode(BaseDirName)
            CurNodeItems.Add(FolderSpaceTreeNode)
            CurNodeItems = FolderSpaceTreeNode.Nodes
        Else
            CurImgTreeNode = CurNodeItems.getDirectoryNode(BaseDirName)
            CurNodeItems = CurImgTreeNode.Nodes
        End If

        For i = FolderParts.GetLowerBound(0) To FolderParts.GetUpperBound(0)
            Dim AktFoldername As String = FolderParts(i)
            ' CurPath grows by one segment per part, so folder lookups use full paths and the last
            ' pass rebuilds the full file name.
            CurPath &= IO.Path.DirectorySeparatorChar & AktFoldername

            If i = FolderParts.GetUpperBound(0) Then ' Filename
                Me.Text = AktFoldername
                pImgFullFileName = CurPath
                pIsImageNode = True
                CurNodeItems.Add(Me)
            Else ' Foldername
                If CurNodeItems.ContainsDirectoryNode(CurPath) Then
                    CurImgTreeNode = CurNodeItems.getDirectoryNode(CurPath)
                    CurNodeItems = CurImgTreeNode.Nodes
                Else
                    Dim FolderSpaceTreeNode As New ImgTreeNode(CurPath)
                    CurNodeItems.Add(FolderSpaceTreeNode)
                    CurNodeItems = FolderSpaceTreeNode.Nodes
                End If
            End If
        Next
    End Sub
End Class
