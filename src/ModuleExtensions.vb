Imports System.Runtime.CompilerServices

Imports System.Windows.Forms

''' <summary>
''' Extension methods that look up directory nodes by full path in a TreeNodeCollection.
''' </summary>
Module ModuleExtensions

    ''' <summary>
    ''' Checks, if the specified collection has a Child, that includes the specified Directory
    ''' </summary>
    ''' <param name="TreeNodeColl">TreeNodeCollection that may contain a ImgTreeNode with specified Directory</param>
    ''' <param name="DirectoryName">FullName of Directory to check in TreeNodeColl</param>
    ''' <returns>True if TreeNodeColl contains the directory</returns>
    ''' <remarks></remarks>
    <Extension()> _
    Public Function ContainsDirectoryNode(ByRef TreeNodeColl As System.Windows.Forms.TreeNodeCollection, ByVal DirectoryName As String) As Boolean
        Dim booDirExists As Boolean = False
        Dim sDirName As String

        ' Both sides are uppercased, so paths that differ only in letter case match. DirectoryName
        ' must not be Nothing.
        sDirName = DirectoryName.ToUpper
        ' A collection that is Nothing or empty returns False without iterating.
        If Not TreeNodeColl Is Nothing AndAlso TreeNodeColl.Count > 0 Then
            ' Only direct children are searched, not deeper levels.
            For Each oChild As TreeNode In TreeNodeColl
                Dim oChildNode As ImgTreeNode = TryCast(oChild, ImgTreeNode)

                ' Children that are not ImgTreeNode are skipped rather than compared.
                If Not oChildNode Is Nothing Then
                    If oChildNode.pDirFullName.ToUpper = sDirName Then
                        'same Direcory
                        booDirExists = True
                        Exit For
                    End If
                Else
                    Debug.Print("")
                End If
            Next
        End If

        Return booDirExists
    End Function ' ContainsDirectoryNode

    ''' <summary>
    ''' Gets the ImgTreeNode that has the specified Fullname
    ''' </summary>
    ''' <param name="TreeNodeColl">TreeNodeCollection</param>
    ''' <param name="DirectoryName">Directoryname to search for</param>
    ''' <returns>ImgTreeNode or Nothing if Directory not found</returns>
    ''' <remarks>only first level</remarks>
    <Extension()> _
    Public Function getDirectoryNode(ByRef TreeNodeColl As System.Windows.Forms.TreeNodeCollection, ByVal DirectoryName As String) As ImgTreeNode
        Dim oChildNode As ImgTreeNode = Nothing
        Dim sDirName As String

        sDirName = DirectoryName.ToUpper
        If Not TreeNodeColl Is Nothing AndAlso TreeNodeColl.Count > 0 Then
            ' The loop casts every child to ImgTreeNode, so the collection must hold only
            ' ImgTreeNodes. Unlike ContainsDirectoryNode, a plain TreeNode makes this throw
            ' instead of being skipped.
            For Each oNode As ImgTreeNode In TreeNodeColl
                If oNode.pDirFullName.ToUpper = sDirName Then
                    'same Direcory
                    oChildNode = oNode
                    Exit For
                End If
            Next
        End If

        ' Nothing when the collection is Nothing, empty or has no match.
        Return oChildNode
    End Function ' getDirectoryNode

End Module
