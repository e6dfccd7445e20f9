' Stores the user options for placing GPS image blocks and images in a drawing, and persists them.
' There are two parallel groups: the A members apply when the camera rotation is usable, and the B
' members apply when it is unknown or invalid. A final Layout group holds two names. Each public
' property reads straight from My.Settings and writes back with an immediate Save. No instance
' holds its own state, so the shared default instance and any other instance always show the same
' values. The System.ComponentModel attributes control how the options appear in a property grid,
' and the Friend Vector3d properties combine three stored doubles into an AutoCAD geometry vector.
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Instances have no fields of their own, so creating a second instance gives no separate option
''' set; every getter and setter goes through the application-wide settings object.
''' </summary>
Friend Class ImgProgProperties

    ' default 
    Friend Shared ProgOptionsShared As New ImgProgProperties


#Region " 'A': Block-Properties - Camera Rotation OK" '067.1.0 add SubCategory to options for Camera-Block-Properties source-code-name ends with A or B!

#Region " 'A': Block-Properties - Camera Rotation OK: Visible Options"

    ''' <summary>
    ''' The setter trims the value before checking and storing it. For example, "  CamBlock  " is
    ''' stored as "CamBlock". An empty or whitespace-only value is rejected, and the previous block
    ''' name stays in effect.
    ''' </summary>
    <System.ComponentModel.DisplayName("BlockName")> _
    <System.ComponentModel.Category("Block-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Name of Block to be used for representing the GPS-Position/Rotation/..." & vbCrLf & _
                                                  "This Block has to be found in drawing or in search path of AutoCAD support folders")> _
    Public Property BlockName_A As String
        Get
            ' Each read goes to the settings object with no caching, so a change made through any
            ' instance is seen here at once.
            Return My.Settings.ImgBlock_BlockName_A
        End Get
        Set(value As String)
            ' The check runs on the trimmed text, so a value of three spaces has length 0 and
            ' falls to the rejection branch.
            If value.Trim.Length > 0 Then
                My.Settings.ImgBlock_BlockName_A = value.Trim
                ' Saving inside the setter means every accepted edit in the grid is written out
                ' right away, not when the dialog closes.
                My.Settings.Save()
            Else
                ' Only a message is shown; no exception is raised and the setting is left
                ' untouched, so the grid keeps showing the old name.
                MsgBox("Blockname not valid!")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The layer name may be a template containing &lt;&lt;NAME&gt;&gt; markers, as the description
    ''' explains. This property stores the template text verbatim after trimming and does no
    ''' substitution itself.
    ''' </summary>
    <System.ComponentModel.DisplayName("LayerName")> _
      <System.ComponentModel.Category("Block-Properties - Camera Rotation OK")> _
      <System.ComponentModel.Description("Name of Layer to be used for the GPS-Image-Block." & vbCrLf & _
                                         "If that Layer does not exist it will be created with default properties." & vbCrLf & _
                                         "The layername may contain values from EXIF-infos, e.g. that layername GPS<<DATETIME>> will have the prefix 'GPS' and get the content of the imageproperty 'DATETIME' so the layername might look like that: 'GPS2013-01-01 12-15', valid property names can be seen under the image-preview.")> _
      Public Property LayerName_A As String
        Get
            Return My.Settings.ImgBlock_LayerName_A
        End Get
        Set(value As String)
            ' The same trim-then-check rule as for the block name applies, so "GPS<<DATETIME>>" is
            ' kept as typed while "   " is refused.
            If value.Trim.Length > 0 Then
                My.Settings.ImgBlock_LayerName_A = value.Trim
                My.Settings.Save()
            Else
                MsgBox("Layername not valid!")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Browsable(False) hides this offset from the property grid. The value persists but can only
    ''' change through code or the stored settings, not through the grid.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DisplayName("Move-Add X")> _
    <System.ComponentModel.Category("Block-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Relative Vector to be added to the insertion point of the ImageBlock (in local coordiantes)." & vbCrLf & _
                                       "This vector is added after the transforming the GPS-Point to the local projection system.")> _
    Public Property BlockMoveLocal_X_A As Double
        Get
            ' The settings key for the offsets is spelled without the underscore before the axis
            ' letter (BlockMoveLocalX_A). Keep that spelling if the keys are renamed.
            Return My.Settings.BlockMoveLocalX_A
        End Get
        Set(value As Double)
            ' No validation applies to the offsets: negative, zero and large values are all stored
            ' as given.
            My.Settings.BlockMoveLocalX_A = value
            My.Settings.Save()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DisplayName("Move-Add Y")> _
    <System.ComponentModel.Category("Block-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Relative Vector to be added to the insertion point of the ImageBlock (in local coordiantes)." & vbCrLf & _
                                       "This vector is added after the transforming the GPS-Point to the local projection system.")> _
    Public Property BlockMoveLocal_Y_A As Double
        Get
            Return My.Settings.BlockMoveLocalY_A
        End Get
        Set(value As Double)
            My.Settings.BlockMoveLocalY_A = value
            My.Settings.Save()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
     <System.ComponentModel.DisplayName("Move-Add Z")> _
     <System.ComponentModel.Category("Block-Properties - Camera Rotation OK")> _
     <System.ComponentModel.Description("Relative Vector to be added to the insertion point of the ImageBlock (in local coordiantes)." & vbCrLf & _
                                       "This vector is added after the transforming the GPS-Point to the local projection system.")> _
    Public Property BlockMoveLocal_Z_A As Double
        Get
            Return My.Settings.BlockMoveLocalZ_A
        End Get
        Set(value As Double)
            My.Settings.BlockMoveLocalZ_A = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' Builds the move vector from the three stored offsets on every read. With X=1.5, Y=-2 and Z=0
    ''' it returns Vector3d(1.5, -2, 0). Being Friend and having no attributes, it never appears in
    ''' the grid.
    ''' </summary>
    Friend ReadOnly Property BlockMoveAdd_A As Vector3d
        Get
            ' Each component reads the settings again, so the vector always reflects the latest
            ' saved values.
            Return New Vector3d(BlockMoveLocal_X_A, BlockMoveLocal_Y_A, BlockMoveLocal_Z_A)
        End Get
    End Property

    ''' <summary>
    ''' The extra block rotation is kept in degrees with no range check. Values such as 450 or -90
    ''' are stored unchanged, and any normalisation is left to the code that applies them.
    ''' </summary>
    <System.ComponentModel.DisplayName("Rotate-Add")> _
    <System.ComponentModel.Category("Block-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Relative Rotation to be added to the Rotation of the ImageBlock (based on 90°).")> _
    Public Property BlockRotateDegree_A As Double
        Get
            Return My.Settings.BlockRotateDegree_A
        End Get
        Set(value As Double)
            ' Assigning a rotation writes and saves it immediately, like every other option in
            ' this class.
            My.Settings.BlockRotateDegree_A = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' This flag decides whether an image is inserted together with the camera block for the A
    ''' case. It is independent of ImageInsert_B.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-Insert")> _
    <System.ComponentModel.Category("Image-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Insert Image with Camera-Block.")> _
    Public Property ImageInsert_A As Boolean
        Get
            Return My.Settings.ImageInsert_A
        End Get
        Set(value As Boolean)
            ' A Boolean needs no validation; both states are saved as chosen.
            My.Settings.ImageInsert_A = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' Unlike the block move offsets, the image offsets are browsable and so can be edited in the
    ''' grid. They are measured in the block's own coordinate system, not in world coordinates.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-Add X")> _
    <System.ComponentModel.Category("Image-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Relative Vector of Image to Block-Insertion (relative to block coordiante-system).")> _
    Public Property ImageRelToBlock_X_A As Double
        Get
            Return My.Settings.ImageRelToBlock_X_A
        End Get
        Set(value As Double)
            ' The image offsets are stored as given; zero on all three axes places the image at
            ' the block insertion point.
            My.Settings.ImageRelToBlock_X_A = value
            My.Settings.Save()
        End Set
    End Property

    <System.ComponentModel.DisplayName("Image-Add Y")> _
    <System.ComponentModel.Category("Image-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Relative Vector of Image to Block-Insertion (relative to block coordiante-system).")> _
    Public Property ImageRelToBlock_Y_A As Double
        Get
            Return My.Settings.ImageRelToBlock_Y_A
        End Get
        Set(value As Double)
            My.Settings.ImageRelToBlock_Y_A = value
            My.Settings.Save()
        End Set
    End Property

    <System.ComponentModel.DisplayName("Image-Add Z")> _
    <System.ComponentModel.Category("Image-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Relative Vector of Image to Block-Insertion (relative to block coordiante-system).")> _
    Public Property ImageRelToBlock_Z_A As Double
        Get
            Return My.Settings.ImageRelToBlock_Z_A
        End Get
        Set(value As Double)
            My.Settings.ImageRelToBlock_Z_A = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' Combines the three image offsets into one vector. With X=0, Y=10 and Z=0 it yields
    ''' Vector3d(0, 10, 0).
    ''' </summary>
    Friend ReadOnly Property ImageRelToBlock_A As Vector3d
        Get
            Return New Vector3d(ImageRelToBlock_X_A, ImageRelToBlock_Y_A, ImageRelToBlock_Z_A)
        End Get
    End Property

    ''' <summary>
    ''' The image rotation relative to the block is stored in degrees, with no range check, in the
    ''' same way as BlockRotateDegree_A.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-Rotate")> _
    <System.ComponentModel.Category("Image-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Relative Rotation of Image to Block-Insertion (relative to block rotation around Image-Insertion, based on 90°).")> _
    Public Property ImageRotateDegree_A As Double
        Get
            Return My.Settings.ImageRotateDegree_A
        End Get
        Set(value As Double)
            My.Settings.ImageRotateDegree_A = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' The image width is the only numeric A option with validation, and it must be strictly
    ''' greater than zero.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-Size (X)")> _
    <System.ComponentModel.Category("Image-Properties - Camera Rotation OK")> _
    <System.ComponentModel.Description("Size of the image (width).")> _
    Public Property ImageSize_A As Double
        Get
            Return My.Settings.ImageSize_A
        End Get
        Set(value As Double)
            ' A value of 2.5 passes and is saved. A value of 0.0 or -1 fails the test, and so does
            ' NaN, because NaN > 0 is False. On failure the message is shown and the old width
            ' stays.
            If value > 0 Then
                My.Settings.ImageSize_A = value
                My.Settings.Save()
            Else
                MsgBox("Image-Size (X) has to be > 0.0)")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This layer name is for the image itself, separate from the block layer in LayerName_A. It
    ''' follows the same template and trim rules.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-LayerName")> _
         <System.ComponentModel.Category("Image-Properties - Camera Rotation OK")> _
         <System.ComponentModel.Description("Name of Layer to be used for the GPS-Image." & vbCrLf & _
                                            "If that Layer does not exist it will be created with default properties." & vbCrLf & _
                                            "The layername may contain values from EXIF-infos, e.g. that layername GPS<<DATETIME>> will have the prefix 'GPS' and get the content of the imageproperty 'DATETIME' so the layername might look like that: 'GPS2013-01-01 12-15', valid property names can be seen under the image-preview.")> _
         Public Property Image_LayerName_A As String
        Get
            Return My.Settings.Image_LayerName_A
        End Get
        Set(value As String)
            ' An empty or blank image layer name is refused, so a stored name is never blank
            ' because of an edit made here.
            If value.Trim.Length > 0 Then
                My.Settings.Image_LayerName_A = value.Trim
                My.Settings.Save()
            Else
                MsgBox("Layername not valid!")
            End If
        End Set
    End Property

#End Region 'A

#End Region '067.1.0 add SubCategory to options for Camera-Block-Properties source-code-name ends with A or B!

#Region " 'B': Block-Properties - Camera Rotation unknown/invalid" '067.1.0 add SubCategory to options for Camera-Block-Properties source-code-name ends with A or B!

#Region " 'B': Block-Properties - Camera Rotation unknown/invalid: Visible Options"

    ''' <summary>
    ''' The B group repeats the A group member for member but uses its own settings keys. Editing a
    ''' B option never changes the matching A option, and the reverse is also true.
    ''' </summary>
    <System.ComponentModel.DisplayName("BlockName")> _
            <System.ComponentModel.Category("Block-Properties - Camera Rotation unknown/invalid")> _
            <System.ComponentModel.Description("Name of Block to be used for representing the GPS-Position/... WITHOUT Rotation if the GPS-Camera did not save the Image Direction" & vbCrLf & _
                                                          "This Block has to be found in drawing or in search path of AutoCAD support folders")> _
            Public Property BlockName_B As String
        Get
            Return My.Settings.ImgBlock_BlockName_B
        End Get
        Set(value As String)
            ' The same trim and non-empty rule applies as for BlockName_A, so the two block names
            ' are validated the same way.
            If value.Trim.Length > 0 Then
                My.Settings.ImgBlock_BlockName_B = value.Trim
                My.Settings.Save()
            Else
                MsgBox("Blockname not valid!")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The B block layer name can differ from the A one, which lets blocks without a known rotation
    ''' be placed on a separate layer.
    ''' </summary>
    <System.ComponentModel.DisplayName("LayerName")> _
              <System.ComponentModel.Category("Block-Properties - Camera Rotation unknown/invalid")> _
              <System.ComponentModel.Description("Name of Layer to be used for the GPS-Image-Block." & vbCrLf & _
                                                 "If that Layer does not exist it will be created with default properties." & vbCrLf & _
                                                 "The layername may contain values from EXIF-infos, e.g. that layername GPS<<DATETIME>> will have the prefix 'GPS' and get the content of the imageproperty 'DATETIME' so the layername might look like that: 'GPS2013-01-01 12-15', valid property names can be seen under the image-preview.")> _
              Public Property LayerName_B As String
        Get
            Return My.Settings.ImgBlock_LayerName_B
        End Get
        Set(value As String)
            ' The value is trimmed before the length test; a rejected value leaves
            ' ImgBlock_LayerName_B as it was.
            If value.Trim.Length > 0 Then
                My.Settings.ImgBlock_LayerName_B = value.Trim
                My.Settings.Save()
            Else
                MsgBox("Layername not valid!")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This offset is hidden from the grid like its A counterpart, so it keeps its stored value
    ''' unless code sets it.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DisplayName("Move-Add X")> _
    <System.ComponentModel.Category("Block-Properties - Camera Rotation unknown/invalid")> _
    <System.ComponentModel.Description("Relative Vector to be added to the insertion point of the ImageBlock (in local coordiantes)." & vbCrLf & _
                                       "This vector is added after the transforming the GPS-Point to the local projection system.")> _
    Public Property BlockMoveLocal_X_B As Double
        Get
            Return My.Settings.BlockMoveLocalX_B
        End Get
        Set(value As Double)
            My.Settings.BlockMoveLocalX_B = value
            My.Settings.Save()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
            <System.ComponentModel.DisplayName("Move-Add Y")> _
            <System.ComponentModel.Category("Block-Properties - Camera Rotation unknown/invalid")> _
            <System.ComponentModel.Description("Relative Vector to be added to the insertion point of the ImageBlock (in local coordiantes)." & vbCrLf & _
                                               "This vector is added after the transforming the GPS-Point to the local projection system.")> _
    Public Property BlockMoveLocal_Y_B As Double
        Get
            Return My.Settings.BlockMoveLocalY_B
        End Get
        Set(value As Double)
            My.Settings.BlockMoveLocalY_B = value
            My.Settings.Save()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
             <System.ComponentModel.DisplayName("Move-Add Z")> _
             <System.ComponentModel.Category("Block-Properties - Camera Rotation unknown/invalid")> _
             <System.ComponentModel.Description("Relative Vector to be added to the insertion point of the ImageBlock (in local coordiantes)." & vbCrLf & _
                                               "This vector is added after the transforming the GPS-Point to the local projection system.")> _
    Public Property BlockMoveLocal_Z_B As Double
        Get
            Return My.Settings.BlockMoveLocalZ_B
        End Get
        Set(value As Double)
            My.Settings.BlockMoveLocalZ_B = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' Builds the B move vector from the three B offsets on each read. For example, 0, 0 and 3 give
    ''' Vector3d(0, 0, 3).
    ''' </summary>
    Friend ReadOnly Property BlockMoveAdd_B As Vector3d
        Get
            Return New Vector3d(BlockMoveLocal_X_B, BlockMoveLocal_Y_B, BlockMoveLocal_Z_B)
        End Get
    End Property

    ''' <summary>
    ''' The B block rotation is stored in degrees with no range check. It is separate from
    ''' BlockRotateDegree_A, so the two cases can be rotated differently.
    ''' </summary>
    <System.ComponentModel.DisplayName("Rotate-Add")> _
    <System.ComponentModel.Category("Block-Properties - Camera Rotation unknown/invalid")> _
    <System.ComponentModel.Description("Relative Rotation to be added to the Rotation of the ImageBlock (based on 90°).")> _
    Public Property BlockRotateDegree_B As Double
        Get
            Return My.Settings.BlockRotateDegree_B
        End Get
        Set(value As Double)
            My.Settings.BlockRotateDegree_B = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' This flag controls whether an image accompanies the B camera block. It is separate from
    ''' ImageInsert_A, so images can be inserted for one case and not for the other.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-Insert")> _
            <System.ComponentModel.Category("Image-Properties - Camera Rotation unknown/invalid")> _
            <System.ComponentModel.Description("Insert Image with Camera-Block.")> _
            Public Property ImageInsert_B As Boolean
        Get
            Return My.Settings.ImageInsert_B
        End Get
        Set(value As Boolean)
            My.Settings.ImageInsert_B = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' The B image offsets are browsable and stored unchecked, mirroring ImageRelToBlock_X_A.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-Add X")> _
            <System.ComponentModel.Category("Image-Properties - Camera Rotation unknown/invalid")> _
            <System.ComponentModel.Description("Relative Vector of Image to Block-Insertion (relative to block coordiante-system).")> _
            Public Property ImageRelToBlock_X_B As Double
        Get
            Return My.Settings.ImageRelToBlock_X_B
        End Get
        Set(value As Double)
            My.Settings.ImageRelToBlock_X_B = value
            My.Settings.Save()
        End Set
    End Property

    <System.ComponentModel.DisplayName("Image-Add Y")> _
            <System.ComponentModel.Category("Image-Properties - Camera Rotation unknown/invalid")> _
            <System.ComponentModel.Description("Relative Vector of Image to Block-Insertion (relative to block coordiante-system).")> _
            Public Property ImageRelToBlock_Y_B As Double
        Get
            Return My.Settings.ImageRelToBlock_Y_B
        End Get
        Set(value As Double)
            My.Settings.ImageRelToBlock_Y_B = value
            My.Settings.Save()
        End Set
    End Property

    <System.ComponentModel.DisplayName("Image-Add Z")> _
            <System.ComponentModel.Category("Image-Properties - Camera Rotation unknown/invalid")> _
            <System.ComponentModel.Description("Relative Vector of Image to Block-Insertion (relative to block coordiante-system).")> _
            Public Property ImageRelToBlock_Z_B As Double
        Get
            Return My.Settings.ImageRelToBlock_Z_B
        End Get
        Set(value As Double)
            My.Settings.ImageRelToBlock_Z_B = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' Combines the B image offsets into one vector on every read, without caching.
    ''' </summary>
    Friend ReadOnly Property ImageRelToBlock_B As Vector3d
        Get
            Return New Vector3d(ImageRelToBlock_X_B, ImageRelToBlock_Y_B, ImageRelToBlock_Z_B)
        End Get
    End Property

    ''' <summary>
    ''' The B image rotation is stored in degrees with no range check.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-Rotate")> _
            <System.ComponentModel.Category("Image-Properties - Camera Rotation unknown/invalid")> _
            <System.ComponentModel.Description("Relative Rotation of Image to Block-Insertion (relative to block rotation around Image-Insertion, based on 90°).")> _
            Public Property ImageRotateDegree_B As Double
        Get
            Return My.Settings.ImageRotateDegree_B
        End Get
        Set(value As Double)
            My.Settings.ImageRotateDegree_B = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' The same strict positivity rule applies as for ImageSize_A: only values greater than zero
    ''' are saved, and zero, negative values and NaN show the message instead.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-Size (X)")> _
            <System.ComponentModel.Category("Image-Properties - Camera Rotation unknown/invalid")> _
            <System.ComponentModel.Description("Size of the image (width).")> _
            Public Property ImageSize_B As Double
        Get
            Return My.Settings.ImageSize_B
        End Get
        Set(value As Double)
            ' A rejected width never reaches Save, so the persisted B width cannot be made zero or
            ' negative through this property.
            If value > 0 Then
                My.Settings.ImageSize_B = value
                My.Settings.Save()
            Else
                MsgBox("Image-Size (X) has to be > 0.0)")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the image layer name template for the B case. It is trimmed and must not be blank,
    ''' like Image_LayerName_A.
    ''' </summary>
    <System.ComponentModel.DisplayName("Image-LayerName")> _
             <System.ComponentModel.Category("Image-Properties - Camera Rotation unknown/invalid")> _
             <System.ComponentModel.Description("Name of Layer to be used for the GPS-Image." & vbCrLf & _
                                                "If that Layer does not exist it will be created with default properties." & vbCrLf & _
                                                "The layername may contain values from EXIF-infos, e.g. that layername GPS<<DATETIME>> will have the prefix 'GPS' and get the content of the imageproperty 'DATETIME' so the layername might look like that: 'GPS2013-01-01 12-15', valid property names can be seen under the image-preview.")> _
             Public Property Image_LayerName_B As String
        Get
            Return My.Settings.Image_LayerName_B
        End Get
        Set(value As String)
            ' A blank value is refused with a message and the stored B image layer name is kept.
            If value.Trim.Length > 0 Then
                My.Settings.Image_LayerName_B = value.Trim
                My.Settings.Save()
            Else
                MsgBox("Layername not valid!")
            End If
        End Set
    End Property

#End Region 'B

#End Region '067.1.0 add SubCategory to options for Camera-Block-Properties source-code-name ends with A or B!


    ''' <summary>
    ''' Unlike the block and layer names, the layout name is neither trimmed nor checked. An empty
    ''' string or a name with surrounding spaces is saved exactly as given.
    ''' </summary>
    <System.ComponentModel.DisplayName("LayoutName to copy")> _
    <System.ComponentModel.Category("Layout")> _
    <System.ComponentModel.Description("Layoutname that should be used for preparing a high quality print of the image.")> _
    Public Property LayoutNameToCopy As String
        Get
            Return My.Settings.LayoutNameToCopy
        End Get
        Set(value As String)
            ' The value is stored and saved at once, with no message on any input.
            My.Settings.LayoutNameToCopy = value
            My.Settings.Save()
        End Set
    End Property

    ''' <summary>
    ''' The layout block name is also stored untrimmed and unchecked, so an empty value is accepted
    ''' and persisted.
    ''' </summary>
    <System.ComponentModel.DisplayName("BlockName in Layout")> _
    <System.ComponentModel.Category("Layout")> _
    <System.ComponentModel.Description("Blockname in Layout, that has to be filled with attributes and image.")> _
    Public Property LayoutBlockToUse As String
        Get
            Return My.Settings.LayoutBlockToUse
        End Get
        Set(value As String)
            ' Saving happens on every assignment, so each edit in the grid is persisted
            ' immediately.
            My.Settings.LayoutBlockToUse = value
            My.Settings.Save()
        End Set
    End Property


End Class
