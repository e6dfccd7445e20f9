Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging

Namespace Global.TORTERIO.TORTERIOTools
    Public NotInheritable Class TORTERIOMessaging
        ''' <summary>
        ''' Which failures a helper reports on the command line; 0 reports none.
        ''' </summary>
        <Flags>
        Public Enum MsgTypes
            All = -1
        End Enum
    End Class
End Namespace

Namespace Global.TORTERIO.TORTERIOAcadConn

    ''' <summary>
    ''' The active drawing, its editor and the command line.
    ''' </summary>
    Public NotInheritable Class TORTERIOAcConn
        Public Shared ReadOnly Property AcadDocument_Current As Document
            Get
                Return Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            End Get
        End Property

        Public Shared ReadOnly Property AcadDocEditor_Current As Editor
            Get
                Return AcadDocument_Current.Editor
            End Get
        End Property

        ''' <summary>
        ''' Writes the text to the command line, shows it in a message box and prints it for
        ''' debugging, as the three flags say.
        ''' </summary>
        Public Shared Sub AcSendMessage(ByVal Message As String, ByVal ToCommandLine As Boolean, ByVal AsMessageBox As Boolean, ByVal ToDebug As Boolean)
            If ToCommandLine Then AcadDocEditor_Current.WriteMessage(Message)
            If AsMessageBox Then MsgBox(Message)
            If ToDebug Then Debug.Print(Message)
        End Sub

        Public Shared Sub AcSendCommandPrompt()
            AcadDocEditor_Current.PostCommandPrompt()
        End Sub

        Friend Shared Sub Report(ByVal Messages As MsgTypes, ByVal Message As String)
            If Messages <> 0 Then AcSendMessage(vbLf & Message, True, False, True)
        End Sub
    End Class

    Public NotInheritable Class TORTERIOAcTools
        Public Shared Function getObjectByObjectID(ByVal Tr As Transaction, ByVal Id As ObjectId, ByVal Mode As OpenMode) As DBObject
            Return Tr.GetObject(Id, Mode)
        End Function

        Public Shared Function getModelSpace(ByVal Tr As Transaction, ByVal Db As Database, ByVal Mode As OpenMode) As BlockTableRecord
            Dim Blocks As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            Return Tr.GetObject(Blocks(BlockTableRecord.ModelSpace), Mode)
        End Function

        ''' <summary>
        ''' Returns the id of the layer, creating it with the given colour, lineweight, plot and
        ''' on/off state when the drawing does not hold it; a null id on failure. Transparency and
        ''' linetype stay at the drawing's defaults, the only values the add-in passes.
        ''' </summary>
        Public Shared Function createLayer(ByVal Tr As Transaction, ByVal Db As Database, ByVal LayerName As String, ByVal ColorIndex As Short,
                                           ByVal LineWeightValue As Integer, ByVal TransparencyPercent As Integer, ByVal LineTypeName As String,
                                           ByVal IsPlottable As Boolean, ByVal IsOn As Boolean, ByVal Messages As MsgTypes) As ObjectId
            Try
                Dim Layers As LayerTable = Tr.GetObject(Db.LayerTableId, OpenMode.ForRead)
                If Layers.Has(LayerName) Then Return Layers(LayerName)
                Layers.UpgradeOpen()
                Dim Layer As New LayerTableRecord With {.Name = LayerName, .Color = Color.FromColorIndex(ColorMethod.ByAci, ColorIndex),
                                                        .LineWeight = LineWeightValue, .IsPlottable = IsPlottable, .IsOff = Not IsOn}
                Dim LayerId As ObjectId = Layers.Add(Layer)
                Tr.AddNewlyCreatedDBObject(Layer, True)
                Return LayerId
            Catch ex As Exception
                TORTERIOAcConn.Report(Messages, "Error creating layer '" & LayerName & "': " & ex.Message)
                Return ObjectId.Null
            End Try
        End Function

        ''' <summary>
        ''' The block's name when the drawing holds it, else the full name of BlockName.dwg in the
        ''' first of the folders (and then the support path, ACADPREFIX) that has it, else Nothing.
        ''' </summary>
        Public Shared Function BlockNameToFullName(ByVal Tr As Transaction, ByVal Doc As Document, ByVal BlockName As String,
                                                   ByVal SearchFolders() As String, ByVal SearchSupportPath As Boolean) As String
            Dim Blocks As BlockTable = Tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead)
            If Blocks.Has(BlockName) Then Return BlockName

            Dim Folders As New List(Of String)(SearchFolders)
            If SearchSupportPath Then Folders.AddRange(CStr(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("ACADPREFIX")).Split(";"c))
            For Each Folder As String In Folders.Where(Function(f) f.Trim.Length > 0)
                Dim FullName As String = IO.Path.Combine(Folder.Trim, BlockName & ".dwg")
                If IO.File.Exists(FullName) Then Return IO.Path.GetFullPath(FullName)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Inserts a reference to the block (a block of the drawing, or a drawing file that is
        ''' first brought in as a block named after the file) into Space on the layer, with an
        ''' attribute reference for each attribute definition when WithAttributes is set. Returns
        ''' the reference's id, a null id on failure.
        ''' </summary>
        Public Shared Function BlockRefInsert(ByVal Tr As Transaction, ByVal Space As BlockTableRecord, ByVal BlockFullName As String, ByVal InsPoint As Point3d,
                                              ByVal LayerId As ObjectId, ByVal BlockScale As Scale3d, ByVal Rotation As Double,
                                              ByVal WithAttributes As Boolean, ByVal Messages As MsgTypes) As ObjectId
            Try
                Dim Blocks As BlockTable = Tr.GetObject(Space.Database.BlockTableId, OpenMode.ForRead)
                Dim BlockId As ObjectId
                If Blocks.Has(BlockFullName) Then
                    BlockId = Blocks(BlockFullName)
                Else
                    Using SourceDb As New Database(False, True)
                        SourceDb.ReadDwgFile(BlockFullName, IO.FileShare.Read, True, "")
                        BlockId = Space.Database.Insert(IO.Path.GetFileNameWithoutExtension(BlockFullName), SourceDb, True)
                    End Using
                End If

                Dim BlRef As New BlockReference(InsPoint, BlockId) With {.LayerId = LayerId, .ScaleFactors = BlockScale, .Rotation = Rotation}
                Dim BlRefId As ObjectId = Space.AppendEntity(BlRef)
                Tr.AddNewlyCreatedDBObject(BlRef, True)

                If WithAttributes Then
                    Dim BlockDef As BlockTableRecord = Tr.GetObject(BlockId, OpenMode.ForRead)
                    Using ObjEnum = BlockDef.GetEnumerator
                        While ObjEnum.MoveNext
                            Dim AttDef As AttributeDefinition = TryCast(Tr.GetObject(ObjEnum.Current, OpenMode.ForRead), AttributeDefinition)
                            If AttDef IsNot Nothing AndAlso Not AttDef.Constant Then
                                Dim AttRef As New AttributeReference()
                                AttRef.SetAttributeFromBlock(AttDef, BlRef.BlockTransform)
                                BlRef.AttributeCollection.AppendAttribute(AttRef)
                                Tr.AddNewlyCreatedDBObject(AttRef, True)
                            End If
                        End While
                    End Using
                End If
                Return BlRefId
            Catch ex As Exception
                TORTERIOAcConn.Report(Messages, "Error inserting block '" & BlockFullName & "': " & ex.Message)
                Return ObjectId.Null
            End Try
        End Function
    End Class

    Public NotInheritable Class TORTERIOAcImage
        ''' <summary>
        ''' Inserts the photo into Space as a raster image at InsPoint, ImageWidth wide, as high as
        ''' the photo's proportions make it, turned by Rotation. The drawing's image dictionary
        ''' holds one image definition per photo file, keyed by its name (a second file of the same
        ''' name gets "name_1", and so on). Returns Nothing on failure.
        ''' </summary>
        Public Shared Function insertRasterImageRef(ByVal Tr As Transaction, ByVal Space As BlockTableRecord, ByVal LayerId As ObjectId, ByVal ImageFile As String,
                                                    ByVal InsPoint As Point3d, ByVal ImageWidth As Double, ByVal Rotation As Double) As RasterImage
            Try
                Dim DictId As ObjectId = RasterImageDef.GetImageDictionary(Space.Database)
                If DictId.IsNull Then DictId = RasterImageDef.CreateImageDictionary(Space.Database)
                Dim ImageDict As DBDictionary = Tr.GetObject(DictId, OpenMode.ForRead)
                Dim BaseName As String = IO.Path.GetFileNameWithoutExtension(ImageFile)
                Dim DefName As String = BaseName
                Dim ImageDef As RasterImageDef = Nothing
                Dim Suffix As Integer = 0
                While ImageDict.Contains(DefName)
                    ImageDef = Tr.GetObject(ImageDict.GetAt(DefName), OpenMode.ForRead)
                    If ImageDef.SourceFileName = ImageFile Then Exit While
                    ImageDef = Nothing
                    Suffix += 1
                    DefName = BaseName & "_" & Suffix
                End While
                If ImageDef Is Nothing Then
                    ImageDef = New RasterImageDef With {.SourceFileName = ImageFile}
                    ImageDef.Load()
                    ImageDict.UpgradeOpen()
                    ImageDict.SetAt(DefName, ImageDef)
                    Tr.AddNewlyCreatedDBObject(ImageDef, True)
                End If

                Dim ImageHeight As Double = ImageWidth * ImageDef.Size.Y / ImageDef.Size.X
                Dim RImg As New RasterImage With {.ImageDefId = ImageDef.ObjectId, .LayerId = LayerId,
                    .Orientation = New CoordinateSystem3d(InsPoint, New Vector3d(ImageWidth, 0, 0).RotateBy(Rotation, Vector3d.ZAxis),
                                                          New Vector3d(0, ImageHeight, 0).RotateBy(Rotation, Vector3d.ZAxis))}
                Space.AppendEntity(RImg)
                Tr.AddNewlyCreatedDBObject(RImg, True)
                Return RImg
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class

    Public NotInheritable Class TORTERIOAcLayout
        ''' <summary>
        ''' The layout of that name, Nothing when the drawing has none.
        ''' </summary>
        Public Shared Function getLayout(ByVal Tr As Transaction, ByVal Db As Database, ByVal LayoutName As String, ByVal Mode As OpenMode) As Layout
            Dim Layouts As DBDictionary = Tr.GetObject(Db.LayoutDictionaryId, OpenMode.ForRead)
            If Not Layouts.Contains(LayoutName) Then Return Nothing
            Return Tr.GetObject(Layouts.GetAt(LayoutName), Mode)
        End Function
    End Class

End Namespace
