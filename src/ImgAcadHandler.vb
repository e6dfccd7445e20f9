' Wraps one open AutoCAD drawing for a photo import. The constructor locks the document, starts a
' single transaction and opens model space for writing, and every later method works inside that
' one transaction. insertBlock reads a photo's EXIF GPS data and places a symbol block in model
' space, optionally with the raster image beside it. createLayouts copies a template layout as
' often as needed and puts one selected photo at each matching block reference on the copies.
' Callers call commitChanges to keep the edits and then myFinalize, which disposes the transaction
' before it releases the document lock.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Reflection

Friend Class ImgAcadHandler

    Private pAcadDoc As Document = Nothing
    Private pAcadDocLock As DocumentLock = Nothing
    Private pTrAct As Transaction = Nothing
    Private pModSp As BlockTableRecord = Nothing
    Private pLayoutMgr As LayoutManager = Nothing
    ''' <summary>
    ''' Cache of layout names, keyed by the upper-cased name with the original spelling as value, so
    ''' lookups ignore case. getLayoutNames fills it once, and createLayouts adds each layout it
    ''' creates so later name checks see that layout.
    ''' </summary>
    Private pLayoutNames As SortedList(Of String, String) = Nothing


    ''' <summary>
    ''' Order matters: the document is locked before the transaction starts, and model space is
    ''' opened for write once so insertBlock can append to it. Any failure is rethrown as one
    ''' generic exception, and whatever was obtained before the failure stays in the fields for
    ''' myFinalize to release.
    ''' </summary>
    Friend Sub New(ByRef AcadDoc As Document)
        pAcadDoc = AcadDoc
        Try
            pAcadDocLock = pAcadDoc.LockDocument
            pTrAct = pAcadDoc.TransactionManager.StartTransaction
            pModSp = TORTERIOAcadConn.TORTERIOAcTools.getModelSpace(pTrAct, pAcadDoc.Database, OpenMode.ForWrite)
            pLayoutMgr = LayoutManager.Current
        Catch myException As Exception
            Throw New Exception("Error activating AcadDrawing-Handler")
        End Try

    End Sub


    Friend Sub myFinalize()
        If pLayoutNames IsNot Nothing Then
            pLayoutMgr = Nothing
        End If

        Try
            If pLayoutMgr IsNot Nothing Then
                pLayoutMgr = Nothing
            End If
        Catch myException As Exception
            Throw New Exception("Error releasing LayoutManager", myException)
        End Try

        ' Disposing a transaction that was not committed aborts it, so edits survive only if
        ' commitChanges ran first. The transaction is disposed before the lock below is released.
        Try
            If pTrAct IsNot Nothing Then
                If Not pTrAct.IsDisposed Then
                    pTrAct.Dispose()
                End If
                pTrAct = Nothing
            End If

        Catch myException As Exception
            Throw New Exception("Error disposing TransAction", myException)
        End Try

        ' Released last because the lock has to cover the whole lifetime of the transaction.
        Try
            If pAcadDocLock IsNot Nothing Then
                pAcadDocLock.Dispose()
                pAcadDocLock = Nothing
            End If
        Catch myException As Exception
            Throw New Exception("Error unlocking Drawing", myException)
        End Try

    End Sub

    ''' <summary>
    ''' Commits every change made through this handler's single transaction. It throws if the
    ''' transaction is missing or already disposed, for example after myFinalize.
    ''' </summary>
    Friend Sub commitChanges()
        If pTrAct Is Nothing OrElse pTrAct.IsDisposed Then
            Throw New Exception("No Transaction present.")
        End If

        Try
            pTrAct.Commit()
        Catch myException As Exception
            Throw New Exception("Error commiting drawing-changes.")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the block was placed. RetErrStr can be set even on success: when the photo
    ''' has no image direction it holds a warning. On failure it holds the reason. The A option set
    ''' applies when the photo has a direction and the B set applies otherwise.
    ''' </summary>
    Friend Function insertBlock(ByVal ImgFullFileName As String, ByRef RetErrStr As String) As Boolean
        Dim retB As Boolean = True
        Dim ImageExifInfo As GpsImageLib.GpsImageExifInfo = Nothing
        Dim BlockRotation As Double = 0
        Dim CurProgBlockName As String = ImgProgProperties.ProgOptionsShared.BlockName_A
        Dim CurProgLayerName As String = ImgProgProperties.ProgOptionsShared.LayerName_A
        ' Converts configured degrees to radians, e.g. 45 degrees gives 45 * pi / 180 = 0.785.
        Dim CurProgRotationRad As Double = ImgProgProperties.ProgOptionsShared.BlockRotateDegree_A * Math.PI / 180
        Dim CurInsertImage As Boolean = ImgProgProperties.ProgOptionsShared.ImageInsert_A
        Dim CurProgImgLayerName As String = ImgProgProperties.ProgOptionsShared.Image_LayerName_A
        Dim CurProgImgSizeX As Double = ImgProgProperties.ProgOptionsShared.ImageSize_A
        Dim CurProgImgRelativeToBlock As Vector3d = ImgProgProperties.ProgOptionsShared.ImageRelToBlock_A
        Dim CurProgImgRotationRad As Double = ImgProgProperties.ProgOptionsShared.ImageRotateDegree_A * Math.PI / 180
        Dim InsPoint3d As Point3d

        If retB Then
            Try
                ImageExifInfo = GpsImageLib.getExifInfo(ImgFullFileName)
                ' Without a projection system name, longitude is used as X and latitude as Y,
                ' still in degrees.
                If F_Main.mySharedFormObj.ProjSysName.Trim.Length > 0 Then
                    ' With a projection system set, the library converts the EXIF position and
                    ' fills InsPoint3d by reference. A False result leads to the
                    ' missing-coordinates message.
                    retB = ImageExifInfo.getProjectedInsPnt(InsPoint3d, RetErrStr)
                Else
                    InsPoint3d = New Autodesk.AutoCAD.Geometry.Point3d(ImageExifInfo.GPSLongitudeDec, ImageExifInfo.GPSLatitudeDec, 0)
                End If

                If retB Then
                    ' A missing direction, or one whose text is NaN, switches every option to the
                    ' B set. BlockRotation stays 0, so the block gets only the configured B
                    ' rotation.
                    If ImageExifInfo.GPSImgDirection Is Nothing OrElse ImageExifInfo.GPSImgDirection.ToString.ToUpper = "NAN" Then
                        RetErrStr = $"Warning: no GPSImageDirection available (Image: {ImgFullFileName}), Block will be inserted with Rotation=0"
                        CurProgBlockName = ImgProgProperties.ProgOptionsShared.BlockName_B
                        CurProgLayerName = ImgProgProperties.ProgOptionsShared.LayerName_B
                        CurProgRotationRad = ImgProgProperties.ProgOptionsShared.BlockRotateDegree_B * Math.PI / 180
                        InsPoint3d += ImgProgProperties.ProgOptionsShared.BlockMoveAdd_B
                        CurInsertImage = ImgProgProperties.ProgOptionsShared.ImageInsert_B
                        CurProgImgLayerName = ImgProgProperties.ProgOptionsShared.Image_LayerName_B
                        CurProgImgSizeX = ImgProgProperties.ProgOptionsShared.ImageSize_B
                        CurProgImgRotationRad = ImgProgProperties.ProgOptionsShared.ImageRotateDegree_B * Math.PI / 180
                        CurProgImgRelativeToBlock = ImgProgProperties.ProgOptionsShared.ImageRelToBlock_B
                    Else
                        InsPoint3d += ImgProgProperties.ProgOptionsShared.BlockMoveAdd_A
                        Select Case ImageExifInfo.GPSImgDirectionRef
                            Case "True direction"
                                ' The EXIF direction is a compass bearing measured clockwise from
                                ' north, while AutoCAD angles run counterclockwise from the X
                                ' axis, hence 90 minus the bearing. A bearing of 0 (north) gives
                                ' 90 degrees = pi/2, and 90 (east) gives 0. Commas are replaced
                                ' because Val reads only a dot as the decimal separator.
                                BlockRotation = (-Val(ImageExifInfo.GPSImgDirection.Replace(",", ".")) + 90) / 180 * Math.PI
                            Case "Magnetic direction"
                                BlockRotation = (-Val(ImageExifInfo.GPSImgDirection.Replace(",", ".")) + 90) / 180 * Math.PI
                            Case "reserved"
                                RetErrStr = $"Error: unknown GPSImageDirectionRef: 'reserved' (Image: {ImgFullFileName})"
                                retB = False
                            Case Else
                                RetErrStr = $"Error: unknown GPSImageDirectionRef: '{ImageExifInfo.GPSImgDirectionRef}' (Image: {ImgFullFileName})"
                                retB = False
                        End Select
                    End If

                Else
                    RetErrStr = $"Image does not have valid GPS-coordinates in EXIF-Details (Image: {ImgFullFileName})!" & vbNewLine
                    retB = False
                End If

            Catch myException As Exception
                RetErrStr = $"Unknown Error while evaluating the EXIF-Details (Image: {ImgFullFileName})!" & vbNewLine & myException.Message
                retB = False
            Finally
            End Try
        End If

        If retB Then
            Try
                Dim BrScale As Double = 1
                ' Each <<PropertyName>> placeholder in the configured layer name is replaced with
                ' that EXIF property's value. Characters not allowed in layer names then become
                ' underscores.
                Dim CurLayerName As String = getValidLayername(objPropertyToString(CurProgLayerName, ImageExifInfo))
                Dim CurLayerID As ObjectId = TORTERIOAcadConn.TORTERIOAcTools.createLayer(pTrAct, pModSp.Database, CurLayerName, 7, -1, 0, "", True, True, 0)
                ' Resolves the block name to a definition, also searching a Symbols folder three
                ' levels above the application directory. Nothing or blank means the block was not
                ' found.
                Dim CurBlockFitFullname As String = TORTERIOAcadConn.TORTERIOAcTools.BlockNameToFullName(pTrAct, pAcadDoc, CurProgBlockName, {My.Application.Info.DirectoryPath & "\..\..\..\Symbols\RalraTia"}, True)

                If CurBlockFitFullname IsNot Nothing AndAlso CurBlockFitFullname.Trim.Length > 0 Then
                    ' Scale is fixed at 1. The final rotation is the bearing-derived angle plus
                    ' the configured extra, e.g. a bearing of 90 with an extra 10 degrees gives 0
                    ' + 0.175 rad.
                    Dim BrID As ObjectId = TORTERIOAcadConn.TORTERIOAcTools.BlockRefInsert(pTrAct, pModSp, CurBlockFitFullname, InsPoint3d, CurLayerID, _
                                                                                 New Scale3d(BrScale, BrScale, BrScale), _
                                                                                 BlockRotation + CurProgRotationRad, True, TORTERIOTools.TORTERIOMessaging.MsgTypes.All)

                    If BrID.IsValid Then
                        Dim BlRef As BlockReference = pTrAct.GetObject(BrID, OpenMode.ForRead)
                        ' Attributes whose tags match EXIF property names receive those values.
                        ' Whether any tag matched does not change the result.
                        If fillAttRefValuesFromImgInfo(BlRef, ImageExifInfo) Then
                        Else
                        End If

                        If CurInsertImage Then
                            Dim CurImgLayerName As String = getValidLayername(objPropertyToString(CurProgImgLayerName, ImageExifInfo))
                            Dim CurImgLayerID As ObjectId = TORTERIOAcadConn.TORTERIOAcTools.createLayer(pTrAct, pModSp.Database, CurImgLayerName, 7, -1, 0, "", True, True, 0)
                            ' The configured offset is rotated with the block so the image keeps
                            ' its place relative to the symbol, e.g. offset (10,0,0) with block
                            ' rotation pi/2 becomes (0,10,0).
                            Dim ImgOffset As Vector3d = CurProgImgRelativeToBlock.RotateBy(BlRef.Rotation, Vector3d.ZAxis)
                            Dim ImgInsPoint3d As Point3d = BlRef.Position + ImgOffset
                            Dim RImg As RasterImage = TORTERIOAcadConn.TORTERIOAcImage.insertRasterImageRef(pTrAct, pModSp, CurImgLayerID, ImgFullFileName, _
                                                                                                  ImgInsPoint3d, CurProgImgSizeX, BlRef.Rotation + CurProgImgRotationRad)
                        End If

                    Else
                        RetErrStr = $"Block '{CurProgBlockName}' insertion failed (Image: {ImgFullFileName})"
                        retB = False
                    End If

                Else
                    RetErrStr = $"Blockname '{CurProgBlockName}' not found (Image: {ImgFullFileName})"
                    retB = False
                End If

            Catch myException As Exception
                RetErrStr = $"Unknown Error while evaluating the EXIF-Details (Image: {ImgFullFileName})!" & vbNewLine & myException.Message
                retB = False
            End Try
        End If

        Return retB
    End Function

    ''' <summary>
    ''' Reads the layout dictionary only on the first call and returns the cache afterwards. If an
    ''' exception occurs, the list keeps the entries added before it, and no later call retries
    ''' because the field is no longer Nothing.
    ''' </summary>
    Friend Function getLayoutNames() As SortedList(Of String, String)
        If pLayoutNames Is Nothing Then
            Try
                pLayoutNames = New SortedList(Of String, String)
                Dim AcLayoutdict As DBDictionary = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(pTrAct, pAcadDoc.Database.LayoutDictionaryId, OpenMode.ForRead)
                Using AcLayoutdictEnum As DbDictionaryEnumerator = AcLayoutdict.GetEnumerator
                    While AcLayoutdictEnum.MoveNext
                        Dim LayoutName As DBDictionaryEntry = AcLayoutdictEnum.Current
                        pLayoutNames.Add(LayoutName.Key.ToUpper, LayoutName.Key)
                    End While
                End Using
            Catch ex As Exception
            End Try
        End If
        Return pLayoutNames
    End Function

    Friend Function existsLayout(ByVal Layoutname As String) As Boolean
        Return getLayoutNames.ContainsKey(Layoutname.ToUpper)
    End Function

    ''' <summary>
    ''' Returns Nothing when the lookup throws.
    ''' </summary>
    Friend Function getLayout(ByVal LayoutName As String) As Layout
        Dim retLayout As Layout = Nothing
        Try
            retLayout = TORTERIOAcadConn.TORTERIOAcLayout.getLayout(pTrAct, pAcadDoc.Database, LayoutName, OpenMode.ForRead)
        Catch ex As Exception

        End Try
        Return retLayout
    End Function

    ''' <summary>
    ''' Only entities whose DXF class is INSERT are opened. Names are compared ignoring case, and
    ''' the scan stops at the first match. An exception gives False.
    ''' </summary>
    Friend Function containsBlockRefs(ByRef Layout As Layout, ByVal BlockRefName As String) As Boolean
        Dim retB As Boolean = False
        Try
            Dim AcBlockTRec As BlockTableRecord = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(pTrAct, Layout.BlockTableRecordId, OpenMode.ForRead)
            Using ObjEnum = AcBlockTRec.GetEnumerator
                While ObjEnum.MoveNext
                    Dim CurEnumItemID As ObjectId = ObjEnum.Current
                    If CurEnumItemID.ObjectClass.DxfName = "INSERT" Then
                        Dim CurBRef As BlockReference = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(pTrAct, CurEnumItemID, OpenMode.ForRead)
                        If CurBRef.Name.ToUpper = BlockRefName.ToUpper Then
                            retB = True
                            Exit While
                        End If
                    End If
                End While
            End Using

        Catch ex As Exception

        End Try
        Return retB
    End Function

    ''' <summary>
    ''' Collects the ids of every valid, non-erased reference to the named block, in the record's
    ''' enumeration order. On an exception it returns the ids found up to that point, and an empty
    ''' collection means none.
    ''' </summary>
    Friend Function getBlockRefIDs(ByRef Layout As Layout, ByVal BlockRefName As String) As ObjectIdCollection
        Dim CurBlockRefIDs As New ObjectIdCollection
        Try
            Dim AcBlockTRec As BlockTableRecord = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(pTrAct, Layout.BlockTableRecordId, OpenMode.ForRead)
            Using ObjEnum = AcBlockTRec.GetEnumerator
                While ObjEnum.MoveNext
                    Dim CurEnumItemID As ObjectId = ObjEnum.Current
                    If CurEnumItemID.IsValid AndAlso Not CurEnumItemID.IsErased _
                                AndAlso CurEnumItemID.ObjectClass.DxfName = "INSERT" Then
                        Dim CurBRef As BlockReference = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(pTrAct, CurEnumItemID, OpenMode.ForRead)
                        If CurBRef.Name.ToUpper = BlockRefName.ToUpper Then
                            CurBlockRefIDs.Add(CurEnumItemID)
                        End If
                    End If
                End While
            End Using

        Catch ex As Exception

        End Try
        Return CurBlockRefIDs
    End Function

    ''' <summary>
    ''' Places one selected image at each layout block reference and copies the template layout
    ''' again whenever the current copy's references are used up. With 3 references in the template
    ''' and 5 images, copy _01 takes images 1-3 and copy _02 takes images 4-5. Only an exception
    ''' makes it return False; other problems are appended to RetErrStr.
    ''' </summary>
    Friend Function createLayouts(ByRef ImgTreeNodesSelected As List(Of ImgTreeNode), ByRef RetErrStr As String) As Boolean
        Dim retB As Boolean = True
        Try
            Dim CurSourceLayout As Layout = Nothing
            Dim CurBlockRefsToUse As ObjectIdCollection = Nothing
            Dim NewLayoutbrefCount As Integer = 0
            Dim AddedLayoutCount As Integer = 0

            While AddedLayoutCount < ImgTreeNodesSelected.Count
                If CurSourceLayout Is Nothing Then
                    Dim CurNewLayoutName As String = ""
                    Dim GoodNewLayoutnameFound As Boolean = False
                    ' Layoutname generieren
                    For i = 1 To 1000
                        ' Suffixes use two digits (_01, _02, ...) and grow past 99 to _100. The
                        ' first name not yet used is taken.
                        CurNewLayoutName = My.Settings.LayoutNameToCopy & "_" & Format(i, "00")
                        If Not existsLayout(CurNewLayoutName) Then
                            GoodNewLayoutnameFound = True
                            Exit For
                        End If
                    Next
                    If GoodNewLayoutnameFound Then
                        pLayoutMgr.CopyLayout(My.Settings.LayoutNameToCopy, CurNewLayoutName)
                        CurSourceLayout = getLayout(CurNewLayoutName)
                        CurBlockRefsToUse = getBlockRefIDs(CurSourceLayout, My.Settings.LayoutBlockToUse)
                        NewLayoutbrefCount = 0
                        ' Registered in the cache so the next name search skips this name.
                        ' existsLayout above has already filled the cache.
                        pLayoutNames.Add(CurNewLayoutName.ToUpper, CurNewLayoutName)
                    End If
                End If
                ' This test fails when all 1000 names are taken or when the copy holds none of the
                ' configured block. Either way the loop ends with a message.
                If CurSourceLayout IsNot Nothing AndAlso CurBlockRefsToUse IsNot Nothing AndAlso CurBlockRefsToUse.Count > 0 Then
                    ' AttRef des Blockes verarbeiten
                    Dim pBlRef As BlockReference = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(pTrAct, CurBlockRefsToUse(NewLayoutbrefCount), OpenMode.ForRead)
                    Dim CurImgTreeNode As ImgTreeNode = ImgTreeNodesSelected(AddedLayoutCount)
                    If Not assignDataToBlRef(pBlRef, CurImgTreeNode) Then
                        RetErrStr &= "Error assigning Image to Layout-Block ('" & CurImgTreeNode.pImgFullFileName & "')." & vbNewLine
                    End If

                    AddedLayoutCount += 1
                    NewLayoutbrefCount += 1
                    ' After the last reference of this copy is used, clearing the layout makes the
                    ' next pass create a fresh copy.
                    If NewLayoutbrefCount > CurBlockRefsToUse.Count - 1 Then
                        CurSourceLayout = Nothing
                    End If

                    If AddedLayoutCount > ImgTreeNodesSelected.Count - 1 Then
                        Exit While
                    End If
                Else
                    RetErrStr &= "Unknown Error creating a new Layout based on '" & My.Settings.LayoutNameToCopy & "'." & vbNewLine
                    Exit While
                End If
            End While

        Catch ex As Exception
            RetErrStr &= "Unknown Error creating Layouts and fill Blockreferences:" & vbNewLine & ex.Message & vbNewLine
            retB = False
        End Try
        Return retB
    End Function

    ''' <summary>
    ''' Writes EXIF values into the reference's attributes and adds the photo to the block table
    ''' record that owns the reference (its BlockId, e.g. the layout's paper space), at the
    ''' reference's position and rotation. Returns False
    ''' if the image could not be inserted or any step threw.
    ''' </summary>
    Private Function assignDataToBlRef(ByRef BlRef As BlockReference, ByRef ImgTreeNodeItem As ImgTreeNode) As Boolean
        Dim retB As Boolean = True
        Try
            '  Get All Exif-Info
            Dim BlGeomExtents As Extents3d = BlRef.GeometricExtents
            Dim ExifInfo As GpsImageLib.GpsImageExifInfo = GpsImageLib.getExifInfo(ImgTreeNodeItem.pImgFullFileName)

            If fillAttRefValuesFromImgInfo(BlRef, ExifInfo) Then
            End If


            ' Get Parameter for raster-image insertion
            Dim BrLayerID As ObjectId = BlRef.LayerId
            Dim InsPoint As Point3d = BlRef.Position
            ' The image width is taken from the block's width in X and passed as the size factor.
            Dim pixW As Double = Math.Abs(BlGeomExtents.MaxPoint.X - BlGeomExtents.MinPoint.X)
            Dim pixH As Double = Math.Abs(BlGeomExtents.MaxPoint.Y - BlRef.Position.Y)
            Dim ImgSizeFactor As Double = pixW


            ' BlockId is the record that owns the reference, here the layout's block table record.
            ' It is opened for write so the image can be appended there.
            Dim pBtRec As BlockTableRecord = TORTERIOAcadConn.TORTERIOAcTools.getObjectByObjectID(pTrAct, BlRef.BlockId, OpenMode.ForWrite)
            Dim RImg As RasterImage = TORTERIOAcadConn.TORTERIOAcImage.insertRasterImageRef(pTrAct, pBtRec, BrLayerID, ImgTreeNodeItem.pImgFullFileName, _
                                                                                  InsPoint, ImgSizeFactor, BlRef.Rotation)
            If RImg Is Nothing Then retB = False

        Catch myException As Exception
            retB = False
        End Try
        Return retB
    End Function

    ''' <summary>
    ''' Each attribute whose trimmed tag equals an EXIF property name, ignoring case, gets that
    ''' property's value as text; e.g. a tag GPSLatitudeDec receives the decimal latitude. Returns
    ''' True if at least one attribute was written. An exception ends the loop and returns the value
    ''' reached so far.
    ''' </summary>
    Private Function fillAttRefValuesFromImgInfo(ByRef BlRef As BlockReference, ByRef ExifInfo As GpsImageLib.GpsImageExifInfo) As Boolean
        Dim retB As Boolean = False

        Try
            If BlRef.AttributeCollection IsNot Nothing AndAlso BlRef.AttributeCollection.Count > 0 Then
                For Each pAttRefID As ObjectId In BlRef.AttributeCollection
                    Dim pAttRef As AttributeReference = pTrAct.GetObject(pAttRefID, OpenMode.ForRead)

                    'query reference to properties
                    Dim proptag As String = pAttRef.Tag.Trim.ToUpper 'see if this tag matches a tag of a property in propList
                    Dim propInfos() As PropertyInfo = ExifInfo.GetType.GetProperties()
                    Dim propMatch As PropertyInfo = Nothing

                    For Each propItem In propInfos
                        'assign the matching property
                        If propItem.Name.ToUpper = proptag Then
                            propMatch = propItem
                            Exit For
                        End If
                    Next
                    If propMatch IsNot Nothing Then
                        ' Attributes are opened for read and upgraded only when a value will be
                        ' written.
                        If Not pAttRef.IsWriteEnabled Then
                            pAttRef.UpgradeOpen()
                        End If

                        pAttRef.TextString = propMatch.GetValue(ExifInfo, Nothing).ToString
                        retB = True
                    End If

                Next
            End If

        Catch ex As Exception

        End Try


        Return retB

    End Function

    ''' <summary>
    ''' Trims the name, turns each character of the set below into an underscore and cuts the result
    ''' to 255 characters, e.g. 'A/B:C' becomes 'A_B_C'.
    ''' </summary>
    Private Function getValidLayername(ByVal LayerNameStr As String) As String
        Dim retLayerName As String = ""
        Dim tstr = LayerNameStr.Trim
        Dim tstrC = tstr.Length
        For i = 1 To tstrC
            If ("<>/\" & Chr(34) & "':;,?*|=´`").Contains(Mid(tstr, i, 1)) Then
                retLayerName &= "_"
            Else
                retLayerName &= Mid(tstr, i, 1)
            End If
        Next
        If retLayerName.Length > 255 Then
            retLayerName = Left(retLayerName, 255)
        End If

        Return retLayerName
    End Function

    ''' <summary>
    ''' Replaces each &lt;&lt;Name&gt;&gt; in SourceStr with the value of Obj's property of that
    ''' name, matched ignoring case. For 'P_&lt;&lt;GPSImgDirectionRef&gt;&gt;_x', splitting on
    ''' &lt;&lt; gives 'P_' and 'GPSImgDirectionRef&gt;&gt;_x', and splitting the second on &gt;&gt;
    ''' gives the name and '_x', so the result is 'P_' + value + '_x'. An unknown name yields
    ''' _Property_Name_notFound_, and a string lacking either marker is returned unchanged.
    ''' </summary>
    Private Function objPropertyToString(ByVal SourceStr As String, ByVal Obj As Object) As String
        Dim retStr As String = ""
        If SourceStr.Contains("<<") AndAlso SourceStr.Contains(">>") Then
            Dim pSplit1 As String() = Split(SourceStr, "<<")
            For Each SplitItem In pSplit1
                If SplitItem.Contains(">>") Then
                    Dim pSplit2 As String() = Split(SplitItem, ">>")
                    Dim propInfos() As PropertyInfo = Obj.GetType.GetProperties()

                    Dim propMatch As Boolean = False
                    For Each propItem In propInfos
                        'assign the matching property
                        If propItem.Name.ToUpper() = pSplit2(0).ToUpper Then
                            retStr &= propItem.GetValue(Obj, Nothing).ToString
                            propMatch = True
                            Exit For
                        End If
                    Next
                    If Not propMatch Then
                        retStr &= "_Property_" & pSplit2(0) & "_notFound_"
                    End If

                    retStr &= pSplit2(1)
                Else
                    retStr &= SplitItem
                End If
            Next
        Else
            retStr = SourceStr
        End If
        Return retStr

    End Function
End Class
