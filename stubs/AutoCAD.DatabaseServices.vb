' Stand-in for AutoCAD's managed API, part Autodesk.AutoCAD.DatabaseServices: a plain in-memory
' drawing (block and layer tables, block definitions and references with attributes, raster
' images, dictionaries and layouts) with the members that the add-in calls. Nothing is read from
' or written to a DWG file, nothing is rendered, and changes take effect at once (a transaction
' that is not committed undoes nothing). Not Autodesk's code.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.Colors
    Public Enum ColorMethod
        ByAci = 195
    End Enum

    Public Class Color
        Public ReadOnly Property ColorIndex As Short

        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            ' Only the index is kept and the colour method argument is ignored, unlike AutoCAD,
            ' whose Color also records the method it was made with.
            Return New Color With {._ColorIndex = colorIndex}
        End Function
    End Class
End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
    End Enum

    Public Class RXClass
        Public ReadOnly Property DxfName As String

        Friend Sub New(dxfName As String)
            Me.DxfName = dxfName
        End Sub
    End Class

    ''' <summary>In this stand-in an id is the object itself; a null id has none.</summary>
    Public Structure ObjectId
        Friend ReadOnly Target As DBObject

        Friend Sub New(target As DBObject)
            Me.Target = target
        End Sub

        Public Shared ReadOnly Property Null As ObjectId

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Target Is Nothing
            End Get
        End Property

        Public ReadOnly Property IsValid As Boolean
            Get
                Return Target IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property IsErased As Boolean
            Get
                Return Target IsNot Nothing AndAlso Target.IsErased
            End Get
        End Property

        Public ReadOnly Property ObjectClass As RXClass
            Get
                Return New RXClass(Target.DxfName)
            End Get
        End Property

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Target Is b.Target
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Target IsNot b.Target
        End Operator
    End Structure

    Public Class ObjectIdCollection
        Inherits ObjectModel.Collection(Of ObjectId)
    End Class

    Public MustInherit Class DBObject
        Public ReadOnly Property Database As Database
        Public ReadOnly Property IsWriteEnabled As Boolean
        ''' <summary>Nothing erases objects in this stand-in.</summary>
        Public ReadOnly Property IsErased As Boolean

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Database Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property

        Public Sub UpgradeOpen()
            _IsWriteEnabled = True
        End Sub

        Friend MustOverride ReadOnly Property DxfName As String

        ''' <summary>Puts the object into the drawing (Nothing: takes it out) and gives it its id.</summary>
        Friend Function Attach(db As Database) As ObjectId
            _Database = db
            Return ObjectId
        End Function
    End Class

    Public MustInherit Class Entity
        Inherits DBObject
        Public Property LayerId As ObjectId
        ''' <summary>The id of the block table record that the entity was appended to; null before.</summary>
        Public Property BlockId As ObjectId
            Get
                Return pBlockId
            End Get
            Friend Set(value As ObjectId)
                pBlockId = value
            End Set
        End Property
        Private pBlockId As ObjectId

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim points As Point3d() = ExtentPoints()
                If points.Length = 0 Then Throw New InvalidOperationException("The entity has no extents.")
                Return Extents3d.Around(points)
            End Get
        End Property

        Friend Overridable Function ExtentPoints() As Point3d()
            Return {}
        End Function

        ''' <summary>A copy that is not in any drawing yet.</summary>
        Friend Overridable Function Copy() As Entity
            Dim clone As Entity = CType(MemberwiseClone(), Entity)
            clone.Attach(Nothing)
            clone.BlockId = ObjectId.Null
            Return clone
        End Function
    End Class

    Public Class Line
        Inherits Entity
        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d

        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            StartPoint = pointer1 : EndPoint = pointer2
        End Sub

        Friend Overrides ReadOnly Property DxfName As String = "LINE"

        Friend Overrides Function ExtentPoints() As Point3d()
            Return {StartPoint, EndPoint}
        End Function
    End Class

    Public MustInherit Class DBText
        Inherits Entity
        Public Property TextString As String = ""
        Public Property Position As Point3d
    End Class

    Public Class AttributeDefinition
        Inherits DBText
        Public Property Tag As String = ""
        Public Property Constant As Boolean
        Friend Overrides ReadOnly Property DxfName As String = "ATTDEF"
    End Class

    Public Class AttributeReference
        Inherits DBText
        Public Property Tag As String = ""
        Friend Overrides ReadOnly Property DxfName As String = "ATTRIB"

        ''' <summary>
        ''' Copies only the tag, the text and the transformed position. AutoCAD's
        ''' SetAttributeFromBlock also takes the definition's other text properties, such as height,
        ''' rotation and text style.
        ''' </summary>
        Public Sub SetAttributeFromBlock(attDef As AttributeDefinition, blockTransform As Matrix3d)
            Tag = attDef.Tag
            TextString = attDef.TextString
            Position = attDef.Position.TransformBy(blockTransform)
        End Sub
    End Class

    Public Class AttributeCollection
        Implements IEnumerable(Of ObjectId)
        Private ReadOnly pOwner As BlockReference
        Private ReadOnly pItems As New List(Of ObjectId)

        Friend Sub New(owner As BlockReference)
            pOwner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property

        Public Function AppendAttribute(attributeToAdd As AttributeReference) As ObjectId
            attributeToAdd.LayerId = pOwner.LayerId
            pItems.Add(attributeToAdd.Attach(pOwner.Database))
            Return attributeToAdd.ObjectId
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return pItems.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class BlockReference
        Inherits Entity
        Public Property Position As Point3d
        Public Property Rotation As Double
        Public Property ScaleFactors As New Scale3d(1, 1, 1)
        Private pAttributes As AttributeCollection

        ''' <summary>The id of the block definition that this reference shows.</summary>
        Public ReadOnly Property BlockTableRecord As ObjectId

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position
            _BlockTableRecord = blockTableRecord
            pAttributes = New AttributeCollection(Me)
        End Sub

        Friend Overrides ReadOnly Property DxfName As String = "INSERT"

        Public ReadOnly Property Name As String
            Get
                Return CType(BlockTableRecord.Target, BlockTableRecord).Name
            End Get
        End Property

        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return pAttributes
            End Get
        End Property

        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Return New Matrix3d(Position, Rotation, ScaleFactors)
            End Get
        End Property

        Friend Overrides Function ExtentPoints() As Point3d()
            Dim definition As BlockTableRecord = CType(BlockTableRecord.Target, BlockTableRecord)
            Return definition.Entities.SelectMany(Function(e) e.ExtentPoints()).Select(Function(p) p.TransformBy(BlockTransform)).ToArray()
        End Function

        ''' <summary>A copy with copies of the attributes, for a drawing or layout that is copied.</summary>
        Friend Overrides Function Copy() As Entity
            Dim clone As BlockReference = CType(MyBase.Copy(), BlockReference)
            clone.pAttributes = New AttributeCollection(clone)
            Return clone
        End Function
    End Class

    Public Class RasterImage
        Inherits Entity
        Public Property ImageDefId As ObjectId
        Public Property Orientation As CoordinateSystem3d
        Friend Overrides ReadOnly Property DxfName As String = "IMAGE"

        Friend Overrides Function ExtentPoints() As Point3d()
            Dim o As Point3d = Orientation.Origin
            Return {o, o + Orientation.Xaxis, o + Orientation.Yaxis, o + Orientation.Xaxis + Orientation.Yaxis}
        End Function
    End Class

    Public Class RasterImageDef
        Inherits DBObject
        Public Property SourceFileName As String = ""
        ''' <summary>The picture's size in pixels, known once it is loaded.</summary>
        Public ReadOnly Property Size As Vector2d
        Friend Overrides ReadOnly Property DxfName As String = "IMAGEDEF"
        Private Const ImageDictionaryName As String = "ACAD_IMAGE_DICT"

        Public Sub Load()
            Using picture As System.Drawing.Image = System.Drawing.Image.FromFile(SourceFileName)
                _Size = New Vector2d(picture.Width, picture.Height)
            End Using
        End Sub

        Public Shared Function GetImageDictionary(database As Database) As ObjectId
            Dim named As DBDictionary = CType(database.NamedObjectsDictionaryId.Target, DBDictionary)
            Return If(named.Contains(ImageDictionaryName), named.GetAt(ImageDictionaryName), ObjectId.Null)
        End Function

        Public Shared Function CreateImageDictionary(database As Database) As ObjectId
            Return CType(database.NamedObjectsDictionaryId.Target, DBDictionary).SetAt(ImageDictionaryName, New DBDictionary())
        End Function
    End Class

    Public Structure DBDictionaryEntry
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As ObjectId

        Friend Sub New(key As String, value As ObjectId)
            Me.Key = key : Me.Value = value
        End Sub
    End Structure

    ''' <summary>Walks a snapshot of a dictionary's or a block's contents.</summary>
    Public MustInherit Class SnapshotEnumerator(Of T)
        Implements IEnumerator(Of T)
        Private ReadOnly pItems As IEnumerator(Of T)

        Friend Sub New(items As IEnumerable(Of T))
            pItems = items.ToList().GetEnumerator()
        End Sub

        Public ReadOnly Property Current As T Implements IEnumerator(Of T).Current
            Get
                Return pItems.Current
            End Get
        End Property

        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            Return pItems.MoveNext()
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            pItems.Reset()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DbDictionaryEnumerator
        Inherits SnapshotEnumerator(Of DBDictionaryEntry)
        Friend Sub New(items As IEnumerable(Of DBDictionaryEntry))
            MyBase.New(items)
        End Sub
    End Class

    Public Class BlockTableRecordEnumerator
        Inherits SnapshotEnumerator(Of ObjectId)
        Friend Sub New(items As IEnumerable(Of ObjectId))
            MyBase.New(items)
        End Sub
    End Class

    Public Class DBDictionary
        Inherits DBObject
        Private ReadOnly pEntries As New SortedDictionary(Of String, DBDictionaryEntry)(StringComparer.OrdinalIgnoreCase)
        Friend Overrides ReadOnly Property DxfName As String = "DICTIONARY"

        Public ReadOnly Property Count As Integer
            Get
                Return pEntries.Count
            End Get
        End Property

        Public Function Contains(entryName As String) As Boolean
            Return pEntries.ContainsKey(entryName)
        End Function

        Public Function GetAt(entryName As String) As ObjectId
            Return pEntries(entryName).Value
        End Function

        Public Function SetAt(searchKey As String, newValue As DBObject) As ObjectId
            pEntries(searchKey) = New DBDictionaryEntry(searchKey, newValue.Attach(Database))
            Return newValue.ObjectId
        End Function

        Public Function GetEnumerator() As DbDictionaryEnumerator
            Return New DbDictionaryEnumerator(pEntries.Values)
        End Function
    End Class

    Public Class Layout
        Inherits DBObject
        Public Property LayoutName As String = ""
        Public Property BlockTableRecordId As ObjectId
        Friend Overrides ReadOnly Property DxfName As String = "LAYOUT"
    End Class

    ''' <summary>Works on the drawing of the active document, as AutoCAD's works on the working one.</summary>
    Public Class LayoutManager
        Public Shared ReadOnly Property Current As LayoutManager
            Get
                Return New LayoutManager()
            End Get
        End Property

        ''' <summary>A new layout with a new paper space that holds copies of the source's entities.</summary>
        Public Sub CopyLayout(copyname As String, newname As String)
            Dim db As Database = ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Dim layouts As DBDictionary = CType(db.LayoutDictionaryId.Target, DBDictionary)
            If layouts.Contains(newname) Then Throw New ArgumentException("Layout '" & newname & "' exists already.")
            Dim source As Layout = CType(layouts.GetAt(copyname).Target, Layout)
            Dim space As New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace & layouts.Count}
            CType(db.BlockTableId.Target, BlockTable).Add(space)
            space.AppendCopiesOf(CType(source.BlockTableRecordId.Target, BlockTableRecord))
            layouts.SetAt(newname, New Layout With {.LayoutName = newname, .BlockTableRecordId = space.ObjectId})
        End Sub
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String = ""
    End Class

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Private ReadOnly pRecords As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

        Public Function Has(key As String) As Boolean
            Return pRecords.ContainsKey(key)
        End Function

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Return pRecords(key)
            End Get
        End Property

        ''' <summary>
        ''' Adds the record without checking that the table is open for write. AutoCAD refuses to
        ''' add to a symbol table opened only for read. Code run against this stub must still call
        ''' UpgradeOpen first, as createLayer does.
        ''' </summary>
        Public Function Add(value As SymbolTableRecord) As ObjectId
            pRecords.Add(value.Name, value.Attach(Database))
            Return value.ObjectId
        End Function
    End Class

    Public Class BlockTable
        Inherits SymbolTable
        Friend Overrides ReadOnly Property DxfName As String = "BLOCK_TABLE"
    End Class

    Public Class LayerTable
        Inherits SymbolTable
        Friend Overrides ReadOnly Property DxfName As String = "LAYER_TABLE"
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Public Property IsPlottable As Boolean = True
        Public Property IsOff As Boolean
        Friend Overrides ReadOnly Property DxfName As String = "LAYER"
    End Class

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Public Shared ReadOnly ModelSpace As String = "*Model_Space"
        Public Shared ReadOnly PaperSpace As String = "*Paper_Space"
        Friend ReadOnly Entities As New List(Of Entity)
        Friend Overrides ReadOnly Property DxfName As String = "BLOCK_RECORD"

        ''' <summary>Adds the entity; one without a layer goes on layer "0".</summary>
        Public Function AppendEntity(entity As Entity) As ObjectId
            ' No write-open check is made on the block either, while AutoCAD needs the block table
            ' record open for write before an entity can be appended.
            If entity.LayerId.IsNull Then entity.LayerId = CType(Database.LayerTableId.Target, LayerTable)("0")
            Entities.Add(entity)
            entity.BlockId = ObjectId
            Return entity.Attach(Database)
        End Function

        Public Function GetEnumerator() As BlockTableRecordEnumerator
            Return New BlockTableRecordEnumerator(Entities.Select(Function(e) e.ObjectId))
        End Function

        ''' <summary>Appends copies of another block's entities, block references with their attributes.</summary>
        Friend Sub AppendCopiesOf(source As BlockTableRecord)
            For Each original As Entity In source.Entities
                Dim copy As Entity = original.Copy()
                If original.Database IsNot Database Then copy.LayerId = ObjectId.Null
                AppendEntity(copy)
                Dim reference As BlockReference = TryCast(original, BlockReference)
                If reference IsNot Nothing Then
                    For Each attId As ObjectId In reference.AttributeCollection
                        DirectCast(copy, BlockReference).AttributeCollection.AppendAttribute(CType(CType(attId.Target, Entity).Copy(), AttributeReference))
                    Next
                End If
            Next
        End Sub
    End Class

    Public Class Database
        Implements IDisposable
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
        Public ReadOnly Property LayoutDictionaryId As ObjectId
        Public ReadOnly Property TransactionManager As New TransactionManager()

        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            If buildDefaultDrawing Then BuildEmptyDrawing()
        End Sub

        ''' <summary>A drawing with layer "0", model space, and the layouts "Model" and "Layout1".</summary>
        Private Sub BuildEmptyDrawing()
            Dim blocks As New BlockTable()
            Dim layers As New LayerTable()
            Dim named As New DBDictionary()
            _BlockTableId = blocks.Attach(Me)
            _LayerTableId = layers.Attach(Me)
            _NamedObjectsDictionaryId = named.Attach(Me)
            layers.Add(New LayerTableRecord With {.Name = "0"})
            Dim layouts As New DBDictionary()
            _LayoutDictionaryId = named.SetAt("ACAD_LAYOUT", layouts)
            layouts.SetAt("Model", New Layout With {.LayoutName = "Model", .BlockTableRecordId = blocks.Add(New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace})})
            layouts.SetAt("Layout1", New Layout With {.LayoutName = "Layout1", .BlockTableRecordId = blocks.Add(New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace})})
        End Sub

        ''' <summary>Reads no DWG content: an existing file gives an empty drawing.</summary>
        Public Sub ReadDwgFile(fileName As String, fileSharing As IO.FileShare, allowCPConversion As Boolean, password As String)
            If Not IO.File.Exists(fileName) Then Throw New IO.FileNotFoundException("Drawing not found", fileName)
            BuildEmptyDrawing()
        End Sub

        ''' <summary>Makes the model space of another drawing a block of this one.</summary>
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            Dim blocks As BlockTable = CType(BlockTableId.Target, BlockTable)
            If blocks.Has(blockName) Then Return blocks(blockName)
            Dim block As New BlockTableRecord With {.Name = blockName}
            blocks.Add(block)
            block.AppendCopiesOf(CType(CType(dataBase.BlockTableId.Target, BlockTable)(BlockTableRecord.ModelSpace).Target, BlockTableRecord))
            Return block.ObjectId
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class TransactionManager
        Public Function StartTransaction() As Transaction
            Return New Transaction()
        End Function
    End Class

    Public Class Transaction
        Implements IDisposable
        Public ReadOnly Property IsDisposed As Boolean

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            If IsDisposed Then Throw New ObjectDisposedException("Transaction")
            If id.IsNull Then Throw New ArgumentException("The object is not in the drawing.")
            If mode = OpenMode.ForWrite Then id.Target.UpgradeOpen()
            Return id.Target
        End Function

        ''' <summary>
        ''' Empty body. AutoCAD registers the new object with the transaction so that it is closed
        ''' when the transaction ends; here the object is already part of the drawing once it has
        ''' been appended or added.
        ''' </summary>
        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
        End Sub

        Public Sub Commit()
            If IsDisposed Then Throw New ObjectDisposedException("Transaction")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _IsDisposed = True
        End Sub
    End Class

End Namespace
