Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports System.Diagnostics
Imports System.ComponentModel
Imports System.Reflection
Imports Autodesk.AutoCAD.Geometry
Imports TORTERIO_ProjTransform_V3
Imports TORTERIO_ProjTransform_Map3D

''' <summary>
''' Holds shared helpers that read an image file's tags into a GpsImageExifInfo, plus the nested
''' types they need. The Friend getExifInfo(FileName) loads a detached copy through getImageObj and
''' hands it to the private overload. That overload walks the image's PropertyItems against the
''' cached ExifValueTypeCollection table, decodes each value into display text, and stores the text
''' by reflection into the GpsImageExifInfo property named in the table. The file names are then
''' added.
''' </summary>
Public Class GpsImageLib

    Private pFileName As String = ""
    Private pImage As Image = Nothing
    ' ----------------------------------------------------------------- *
    ' getImageObj ...
    ' ----------------------------------------------------------------- *
    Friend Shared Function getImageObj(ByVal FileName As String) As Image
        ' Loads the image and returns an in-memory copy the caller owns and must dispose. A
        ' missing file throws instead of returning Nothing.
        Dim RetVal As System.Drawing.Image = Nothing
        ' The path is checked first so that a missing file raises this class's own message naming
        ' the path, not an error from the image loader.
        If My.Computer.FileSystem.FileExists(FileName) Then
            ' Uses the embedded color management. The image is loaded by its path, because an
            ' image loaded from a stream has no PropertyItems under Mono's libgdiplus.
            Using mImage As System.Drawing.Image = System.Drawing.Image.FromFile(FileName, True)
                ' Image.FromFile keeps the file open for the life of the image. The clone is
                ' taken before the Using block releases the file, so the returned image outlives
                ' it.
                RetVal = CType(mImage.Clone(), Image)
            End Using
        Else
            ' A plain Exception is thrown, so a caller can only tell this case apart from others
            ' by catching Exception and reading the message.
            Throw New Exception("File '" & FileName & "' not found")
        End If

        ' RetVal cannot be Nothing here, because the only path that skips the clone throws.
        Return RetVal
    End Function
    ' ----------------------------------------------------------------- *
    ' getExifInfo ...
    ' ----------------------------------------------------------------- *
    Friend Shared Function getExifInfo(ByVal FileName As String) As GpsImageExifInfo
        ' Reads every known tag of the file into a new GpsImageExifInfo and adds the file
        ' names. It throws when the file does not exist.
        Dim RetVal As GpsImageExifInfo = Nothing
        ' The image is disposed when this block ends, after every tag has been turned into
        ' text.
        Using mImageObj As Image = getImageObj(FileName)
            ' The Image overload is picked by the argument type. It runs while mImageObj is still
            ' open, because PropertyItems is read from a live image.
            RetVal = getExifInfo(mImageObj)

            ' The file names are set after the tag loop. They have no tag IDs, so the loop
            ' never touches them.
            Dim mFI As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(FileName)
            ' Name is only the last path segment, for example photo.jpg, with the extension.
            RetVal.FileNameShort = mFI.Name
            ' FullName gives the absolute path, so a relative FileName is resolved against the
            ' current directory at the time of the call.
            RetVal.FileNameLong = mFI.FullName
        End Using

        ' The image copy has already been disposed here. The returned object holds only strings
        ' and numbers, so it does not keep the image alive.
        Return RetVal

    End Function
    ' ----------------------------------------------------------------- *
    ' getExifInfo ...
    ' ----------------------------------------------------------------- *
    Private Shared Function getExifInfo(ByRef ImgObj As Image) As GpsImageExifInfo
        ' Only tags listed in ExifValueTypeCollection are read, and all others are ignored.
        ' Properties without a matching tag keep Nothing, 0 or 0.0.
        Dim RetVal As New GpsImageExifInfo

        ' An image without property items yields an empty loop, and every property keeps its
        ' default. Tags are handled one by one with no state shared between them, so if two items
        ' map to the same property, the later one overwrites the earlier one.
        For Each mPropItem As PropertyItem In ImgObj.PropertyItems

            ' False reuses the cached table. True would rebuild it for every tag.
            If ExifValueTypeCollection(False).ContainsKey(mPropItem.Id) Then
                '----------------------------------------------------------------------

                Dim mExifItem As ExifItem = ExifValueTypeCollection(False).Item(mPropItem.Id)

                ' GetProperty matches the name case-sensitively, so every Name in
                ' ExifValueTypeCollection must equal a property name of GpsImageExifInfo
                ' exactly. With no match mRetInfo is Nothing, and the tag is dropped in the
                ' Catch below.
                Dim mRetInfo As PropertyInfo = GetType(GpsImageExifInfo).GetProperty(mExifItem.Name)
                ' mString is the single hand-off between the decoding Select below and the
                ' reflection store in the Try. Whatever text it holds at the end is what the
                ' property receives.
                Dim mString As String = ""

                ' The decoding below runs outside the Try. A Value array shorter than what a
                ' branch reads, for example fewer than eight bytes for a rational, throws out
                ' of this method and ends the whole read.
                Select Case mPropItem.Type
                    ' Byte tags reach here. Among the tags in the table, GPSVersionID and
                    ' GPSAltitudeRef are the ones the branches below single out.
                    Case 1 ' Byte
                        ' Any byte tag with exactly four bytes is shown as a version built
                        ' from its first two bytes: bytes 2, 2, 0, 0 give Version 2.2.
                        If mPropItem.Value.Length = 4 Then
                            mString = "Version " & mPropItem.Value(0).ToString() & "." &
                               mPropItem.Value(1).ToString()
                        ElseIf mPropItem.Id = 5 AndAlso mPropItem.Value(0) = 0 Then
                            ' Only GPSAltitudeRef with a first byte of 0 becomes Sea level. A
                            ' value of 1 falls through to the Else and is stored as the text 1,
                            ' not as a below-sea-level label.
                            mString = "Sea level"
                        Else
                            ' For other byte tags only the first byte is shown.
                            mString = mPropItem.Value(0).ToString()
                        End If

                    ' ASCII tags such as Make, Model, DateTime, DateTimeOriginal and GPSDateStamp
                    ' arrive here and, apart from the reference letters below, are stored exactly
                    ' as read. DateTime is only reshaped later, when DateTime_DATE is read.
                    Case 2 ' ASCII
                        ' Null padding is trimmed before the reference letters are compared.
                        ' Encoding.ASCII turns bytes above 127 into '?'.
                        mString = System.Text.Encoding.ASCII.GetString(mPropItem.Value).Trim(vbNullChar)
                        ' The reference checks depend on the IDs being disjoint. Each branch
                        ' overwrites mString, so an "N" already turned into "North latitude"
                        ' would no longer match a later check. Any other value, including an
                        ' empty one, becomes "reserved".
                        If mPropItem.Id = &H1 OrElse mPropItem.Id = &H13 Then
                            ' The decoded text is what GPSLatitudeDec compares against. Only the
                            ' exact wording South latitude makes the decimal latitude negative, so
                            ' changing this wording changes the sign of computed positions.
                            If mString = "N" Then
                                mString = "North latitude"
                            ElseIf mString = "S" Then
                                ' This exact text is the one GPSLatitudeDec tests for. For
                                ' example, S with 43° 20' 12.89" gives -43.336914.
                                mString = "South latitude"
                            Else
                                ' Reserved still counts as a present reference for
                                ' getProjectedInsPnt, which only checks for non-empty text.
                                mString = "reserved"
                            End If
                        End If
                        ' GPSLongitudeRef and GPSDestLongitudeRef share these letters. Only the
                        ' longitude one feeds GPSLongitudeDec.
                        If mPropItem.Id = &H3 OrElse mPropItem.Id = &H15 Then
                            ' The East check comes first, but the order does not matter, because
                            ' the two letters are distinct single characters compared exactly.
                            If mString = "E" Then
                                mString = "East longitude"
                            ElseIf mString = "W" Then
                                ' GPSLongitudeDec negates the longitude only for this exact text.
                                ' For example, W with 12° 30' 0" gives -12.5.
                                mString = "West longitude"
                            Else
                                mString = "reserved"
                            End If
                        End If
                        ' GPSStatus letters. A lowercase a or v does not match, because the
                        ' comparison is exact, and becomes reserved.
                        If mPropItem.Id = &H9 Then
                            ' The comparison is against text because this tag arrives as ASCII,
                            ' not as a byte code.
                            If mString = "A" Then
                                mString = "Measurement in progress"
                            ElseIf mString = "V" Then
                                mString = "Measurement Interoperability"
                            Else
                                mString = "reserved"
                            End If
                        End If
                        ' GPSMeasureMode is stored as the characters 2 or 3, so it is compared as
                        ' text and never converted to a number.
                        If mPropItem.Id = &HA Then
                            ' Example: a stored character 2 gives 2-dimensional measurement, and 4
                            ' gives reserved.
                            If mString = "2" Then
                                mString = "2-dimensional measurement"
                            ElseIf mString = "3" Then
                                mString = "3-dimensional measurement"
                            Else
                                mString = "reserved"
                            End If
                        End If
                        ' Here "N" stands for knots. It only means north for the latitude IDs
                        ' above.
                        If mPropItem.Id = &HC OrElse mPropItem.Id = &H19 Then
                            ' The same letters serve GPSSpeedRef and GPSDestDistanceRef. For the
                            ' distance reference, K, M and N are therefore shown with speed
                            ' wording.
                            If mString = "K" Then
                                mString = "Kilometers per hour"
                            ElseIf mString = "M" Then
                                mString = "Miles per hour"
                            ElseIf mString = "N" Then
                                mString = "Knots"
                            Else
                                mString = "reserved"
                            End If
                        End If
                        ' GPSTrackRef, GPSImgDirectionRef and GPSDestBearingRef share the T and M
                        ' letters. For example, T on GPSImgDirectionRef gives True direction.
                        If mPropItem.Id = &HE OrElse mPropItem.Id = &H10 OrElse mPropItem.Id = &H17 Then
                            If mString = "T" Then
                                mString = "True direction"
                            ElseIf mString = "M" Then
                                mString = "Magnetic direction"
                            Else
                                mString = "reserved"
                            End If
                        End If

                    ' Short tags with several values, such as YCbCrSubSampling or BitsPerSample,
                    ' show only their first value.
                    Case 3 ' Short
                        ' Only the first value is read, from the first two bytes in host byte
                        ' order. It is read unsigned so that ColorSpace 65535 can match below.
                        Dim mShortValue As UInt16 = BitConverter.ToUInt16(mPropItem.Value, 0)

                        ' Each listed tag maps its code to fixed text. A code missing from a list
                        ' becomes reserved, except for ResolutionUnit, whose Else gives No Unit.
                        Select Case mPropItem.Id
                            ' This ID is ISOSpeedRatings, whose property is a String, so the ISO-
                            ' prefix does not stop the store.
                            Case &H8827
                                ' Example: 200 shows ISO-200.
                                mString = "ISO-" & mShortValue.ToString()
                            ' Example: 2 gives One-chip color area sensor. 6 is not listed and
                            ' gives reserved.
                            Case &HA217 ' 41495 Sensing Method
                                Select Case mShortValue
                                    Case 1 : mString = "Not defined"
                                    Case 2 : mString = "One-chip color area sensor"
                                    Case 3 : mString = "Two-chip color area sensor"
                                    Case 4 : mString = "Three-chip color area sensor"
                                    Case 5 : mString = "Color sequential area sensor"
                                    Case 7 : mString = "Trilinear sensor"
                                    Case 8 : mString = "Color sequential linear sensor"
                                    Case Else : mString = "reserved"
                                End Select
                            ' ExposureProgram. Example: 3 gives Aperture priority. 9 and above
                            ' give reserved.
                            Case &H8822
                                Select Case mShortValue
                                    Case 0 : mString = "Not defined"
                                    Case 1 : mString = "Manual"
                                    Case 2 : mString = "Normal program"
                                    Case 3 : mString = "Aperture priority"
                                    Case 4 : mString = "Shutter priority"
                                    Case 5 : mString = "Creative program (biased toward depth of field)"
                                    Case 6 : mString = "Action program (biased toward fast shutter speed"
                                    Case 7 : mString = "Portrait mode (for closeup photos with the background out of focus"
                                    Case 8 : mString = "Landscape mode (for landscape photos with the background in focus"
                                    Case Else : mString = "reserved"
                                End Select

                            ' MeteringMode. Example: 5 gives Pattern, 255 gives Other, and 7 gives
                            ' reserved.
                            Case &H9207
                                Select Case mShortValue
                                    Case 0 : mString = "unknown"
                                    Case 1 : mString = "Average"
                                    Case 2 : mString = "Centered Weighted Average"
                                    Case 3 : mString = "Spot"
                                    Case 4 : mString = "Multispot"
                                    Case 5 : mString = "Pattern"
                                    Case 6 : mString = "Partial"
                                    Case 255 : mString = "Other"
                                    Case Else : mString = "reserved"
                                End Select

                            ' LightSource. The codes jump, so values such as 5 to 8, 16 and 25 to
                            ' 254 fall to reserved.
                            Case &H9208
                                Select Case mShortValue
                                    Case 0 : mString = "unknown"
                                    Case 1 : mString = "Daylight"
                                    Case 2 : mString = "Fluorescent"
                                    Case 3 : mString = "Tungsten (incandescent light)"
                                    Case 4 : mString = "Flash"
                                    Case 9 : mString = "Fine weather"
                                    Case 10 : mString = "Cloudly weather"
                                    Case 11 : mString = "Shade"
                                    Case 12 : mString = "Daylight fluorescent (D 5700 – 7100K)"
                                    Case 13 : mString = "Day white fluorescent (N 4600 – 5400K)"
                                    Case 14 : mString = "Cool white fluorescent (W 3900 – 4500K)"
                                    Case 15 : mString = "White fluorescent (WW 3200 – 3700K)"
                                    Case 17 : mString = "Standard light A"
                                    Case 18 : mString = "Standard light B"
                                    Case 19 : mString = "Standard light C"
                                    Case 20 : mString = "D55"
                                    Case 21 : mString = "D65"
                                    Case 22 : mString = "D75"
                                    Case 23 : mString = "D50"
                                    Case 24 : mString = "ISO studio tungsten"
                                    Case 255 : mString = "Other light source"
                                    Case Else : mString = "reserved"
                                End Select
                            ' Flash. The whole bit pattern is matched as one number, not bit by
                            ' bit. For example, 24 gives Flash did not fire, auto mode, while an
                            ' unlisted pattern such as 3 gives reserved.
                            Case &H9209
                                Select Case mShortValue
                                    Case 0 : mString = "Flash did not fire"
                                    Case 1 : mString = "Flash fired"
                                    Case 5 : mString = "Strobe return light not detected"
                                    Case 7 : mString = "Strobe return light detected"
                                    Case 9 : mString = "Flash fired, compulsory flash mode"
                                    Case 13 : mString = "Flash fired, compulsory flash mode, return light not detected"
                                    Case 15 : mString = "Flash fired, compulsory flash mode, return light detected"
                                    Case 16 : mString = "Flash did not fire, compulsory flash mode"
                                    Case 24 : mString = "Flash did not fire, auto mode"
                                    Case 25 : mString = "Flash fired, auto mode"
                                    Case 29 : mString = "Flash fired, auto mode, return light not detected"
                                    Case 31 : mString = "Flash fired, auto mode, return light detected"
                                    Case 32 : mString = "No flash function"
                                    Case 65 : mString = "Flash fired, red-eye reduction mode"
                                    Case 69 : mString = "Flash fired, red-eye reduction mode, return light not detected"
                                    Case 71 : mString = "Flash fired, red-eye reduction mode, return light detected"
                                    Case 73 : mString = "Flash fired, compulsory flash mode, red-eye reduction mode"
                                    Case 77 : mString = "Flash fired, compulsory flash mode, red-eye reduction mode, return light not detected"
                                    Case 79 : mString = "Flash fired, compulsory flash mode, red-eye reduction mode, return light detected"
                                    Case 89 : mString = "Flash fired, auto mode, red-eye reduction mode"
                                    Case 93 : mString = "Flash fired, auto mode, return light not detected, red-eye reduction mode"
                                    Case 95 : mString = "Flash fired, auto mode, return light detected, red-eye reduction mode"
                                    Case Else : mString = "reserved"
                                End Select
                            ' ResolutionUnit. Example: 2 gives Inch, and the result lands in the
                            ' String property ResolutionUnit.
                            Case &H128
                                Select Case mShortValue
                                    Case 2 : mString = "Inch"
                                    Case 3 : mString = "Centimeter"
                                    ' Every value other than 2 and 3, including 1, shows No
                                    ' Unit.
                                    Case Else : mString = "No Unit"
                                End Select
                            ' Saturation. Example: 1 gives Low saturation.
                            Case &HA409
                                Select Case mShortValue
                                    Case 0 : mString = "Normal"
                                    Case 1 : mString = "Low saturation"
                                    Case 2 : mString = "High saturation"
                                    Case Else : mString = "reserved"
                                End Select
                            ' Sharpness uses the same three labels as Contrast, under a different
                            ' tag ID.
                            Case &HA40A
                                Select Case mShortValue
                                    Case 0 : mString = "Normal"
                                    Case 1 : mString = "Soft"
                                    Case 2 : mString = "Hard"
                                    Case Else : mString = "reserved"
                                End Select
                            ' Contrast. Example: 2 gives Hard, and 3 gives reserved.
                            Case &HA408
                                Select Case mShortValue
                                    Case 0 : mString = "Normal"
                                    Case 1 : mString = "Soft"
                                    Case 2 : mString = "Hard"
                                    Case Else : mString = "reserved"
                                End Select
                            ' Compression. Only 1 and 6 have labels. Any other scheme number gives
                            ' reserved.
                            Case &H103
                                Select Case mShortValue
                                    Case 1 : mString = "Uncompressed"
                                    Case 6 : mString = "JPEG compression (thumnails only)"
                                    Case Else : mString = "reserved"
                                End Select
                            ' PhotometricInterpretation. Example: 6 gives YCbCr.
                            Case &H106
                                Select Case mShortValue
                                    Case 2 : mString = "RGB"
                                    Case 6 : mString = "YCbCr"
                                    Case Else : mString = "reserved"
                                End Select
                            ' Orientation. The full sentence is stored in the String property. For
                            ' example, 6 gives the right-hand-side, visual-top sentence.
                            Case &H112
                                Select Case mShortValue
                                    Case 1 : mString = "The 0th row is at the visual top of the image, and the 0th column is the visual left-hand side."
                                    Case 2 : mString = "The 0th row is at the visual top of the image, and the 0th column is the visual right-hand side."
                                    Case 3 : mString = "The 0th row is at the visual bottom of the image, and the 0th column is the visual right-hand side."
                                    Case 4 : mString = "The 0th row is at the visual bottom of the image, and the 0th column is the visual left-hand side."
                                    Case 5 : mString = "The 0th row is the visual left-hand side of the image, and the 0th column is the visual top."
                                    Case 6 : mString = "The 0th row is the visual right-hand side of the image, and the 0th column is the visual top."
                                    Case 7 : mString = "The 0th row is the visual right-hand side of the image, and the 0th column is the visual bottom."
                                    Case 8 : mString = "The 0th row is the visual left-hand side of the image, and the 0th column is the visual bottom."
                                    Case Else : mString = "reserved"
                                End Select
                            ' YCbCrPositioning. Only 1 and 6 are listed here, so a stored 2 gives
                            ' reserved.
                            Case &H213
                                Select Case mShortValue
                                    Case 1 : mString = "centered"
                                    Case 6 : mString = "co-sited"
                                    Case Else : mString = "reserved"
                                End Select
                            ' ColorSpace. This check is why the short is read unsigned: a signed
                            ' read of 65535 would give -1 and miss this case.
                            Case &HA001
                                Select Case mShortValue
                                    Case 1 : mString = "sRGB"
                                    Case 65535 : mString = "Uncalibrated"
                                    Case Else : mString = "reserved"
                                End Select
                            ' CustomRendered. Example: 0 gives Normal process.
                            Case &HA401
                                Select Case mShortValue
                                    Case 0 : mString = "Normal process"
                                    Case 1 : mString = "Custom process"
                                    Case Else : mString = "reserved"
                                End Select
                            ' ExposureMode. Only 0, 1 and 3 are listed, so 2 gives reserved.
                            Case &HA402
                                Select Case mShortValue
                                    Case 0 : mString = "Auto exposure"
                                    Case 1 : mString = "Manual exposure"
                                    Case 3 : mString = "Auto bracket"
                                    Case Else : mString = "reserved"
                                End Select
                            ' WhiteBalance. Example: 1 gives Manual white balance.
                            Case &HA403
                                Select Case mShortValue
                                    Case 0 : mString = "Auto white balance"
                                    Case 1 : mString = "Manual white balance"
                                    Case Else : mString = "reserved"
                                End Select
                            ' SceneCaptureType. Example: 3 gives Night scene.
                            Case &HA406
                                Select Case mShortValue
                                    Case 0 : mString = "Standard"
                                    Case 1 : mString = "Landscape"
                                    Case 2 : mString = "Portrait"
                                    Case 3 : mString = "Night scene"
                                    Case Else : mString = "reserved"
                                End Select
                            ' SubjectDistanceRange. Example: 2 gives Close view.
                            Case &HA40C
                                Select Case mShortValue
                                    Case 0 : mString = "unknown"
                                    Case 1 : mString = "Macro"
                                    Case 2 : mString = "Close view"
                                    Case 3 : mString = "Distant view"
                                    Case Else : mString = "reserved"
                                End Select
                            ' GPSDifferential. Example: 1 gives Differential correction applied.
                            Case &H1E '30
                                Select Case mShortValue
                                    Case 0 : mString = "Measurement without differential correction"
                                    Case 1 : mString = "Differential correction applied"
                                    Case Else : mString = "reserved"
                                End Select
                            ' FocalLengthIn35mmFilm. The mm suffix is kept, which works because
                            ' that property is a String.
                            Case &HA405
                                ' Example: 28 shows 28 mm.
                                mString = mShortValue.ToString & " mm"
                            ' This is how ImageWidth, ImageHeight and other Integer properties get
                            ' a convertible number. For example, 4000 is stored as the text 4000
                            ' and converted to Int32 4000.
                            Case Else
                                ' Other short tags keep the plain number so they can still
                                ' convert into Integer or Double properties.
                                mString = mShortValue.ToString
                        End Select

                    ' Example: a PixelXDimension of 4000 gives the text 4000, which the Double
                    ' property receives as 4000.0. A value above Int32.MaxValue fails the
                    ' conversion for Integer properties and is dropped.
                    Case 4 ' ULong
                        ' Only the first 32-bit value is read.
                        mString = BitConverter.ToUInt32(mPropItem.Value, 0).ToString
                    ' Most rational tags have one value. The positions, destination positions and
                    ' the timestamp are read again below from the full array by GPSRational.
                    Case 5 ' URTnl (ULong,Uint32) (Numerator,Denominator; byte 1..8,9..16)
                        ' Reads only the first eight bytes, which is enough for tags with a
                        ' single value. GPS positions and the timestamp build their own reader
                        ' from the same array.
                        Dim mRnl As New URational(mPropItem.Value)
                        Select Case mPropItem.Id
                            ' ApertureValue is APEX, and the f-number is √2 raised to the value.
                            ' Example: 297/100 is 2.97, √2^2.97 ≈ 2.80, so F/2.8 is shown.
                            Case &H9202
                                mString = "F/" & Math.Round(Math.Pow(Math.Sqrt(2.0), mRnl.toDouble), 2).ToString
                            ' MaxApertureValue. Example: a value of 4 gives √2^4 = 4, shown as
                            ' F/4.
                            Case &H9205
                                ' Same APEX conversion, applied to the largest lens aperture.
                                mString = "F/" & Math.Round(Math.Pow(Math.Sqrt(2.0), mRnl.toDouble), 2).ToString
                            ' FocalLength. The plain number is kept so that the Double property
                            ' can receive it. For example, 50/1 gives 50.
                            Case &H920A
                                mString = mRnl.toDouble.ToString

                            ' FNumber already holds the f-number itself, so no APEX conversion
                            ' is applied: 28/10 shows F/2.8.
                            Case &H829D : mString = "F/" & mRnl.toDouble.ToString

                            ' XResolution. Example: 72/1 gives 72, stored as a Double.
                            Case &H11A
                                mString = mRnl.toDouble.ToString
                            ' YResolution works the same way as XResolution.
                            Case &H11B : mString = mRnl.toDouble.ToString
                            Case &H829A
                                ' Shown as the stored fraction without reducing it: 10/2500
                                ' stays 10/2500 sec.
                                mString = mRnl.ToString & " sec"
                            ' GPSLatitude. The text produced here is what convAngleToDecimal
                            ' parses back into decimal degrees.
                            Case &H2
                                ' Positions are three rationals (degrees, minutes, seconds),
                                ' so they need the 24-byte reader instead of mRnl.
                                Dim mRnlGPS As New GPSRational(mPropItem.Value)
                                mString = mRnlGPS.ToString
                            ' GPSLongitude is read the same way as the latitude. Its text is
                            ' parsed by GPSLongitudeDec.
                            Case &H4
                                Dim mRnlGPS As New GPSRational(mPropItem.Value)
                                mString = mRnlGPS.ToString
                            ' Example: 1234/10 gives 123.4 meters. The unit suffix is allowed only
                            ' because GPSAltitude is a String.
                            Case &H6
                                ' The altitude itself is unsigned. Whether it lies below sea
                                ' level is kept separately in GPSAltitudeRef.
                                mString = mRnl.toDouble.ToString & " meters"
                            ' DigitalZoomRatio. Example: 15/10 gives 1.5.
                            Case &HA404
                                mString = mRnl.toDouble.ToString
                                ' A ratio of 0 means digital zoom was not used.
                                If mString = "0" Then mString = "none"
                            ' GPSDOP. Example: 25/10 gives 2.5.
                            Case &HB
                                mString = mRnl.toDouble.ToString
                            ' GPSSpeed keeps the plain number. Its unit is in GPSSpeedRef.
                            Case &HD
                                mString = mRnl.toDouble.ToString
                            ' GPSTrack keeps the plain number in degrees. Whether it is true or
                            ' magnetic is in GPSTrackRef.
                            Case &HF
                                mString = mRnl.toDouble.ToString
                            ' GPSImgDirection keeps the plain number. Its reference is in
                            ' GPSImgDirectionRef.
                            Case &H11
                                mString = mRnl.toDouble.ToString
                            ' GPSDestLatitude uses the same degree, minute and second text as
                            ' GPSLatitude, but nothing in this class converts it to decimal.
                            Case &H14
                                Dim mRnlGPS As New GPSRational(mPropItem.Value)
                                mString = mRnlGPS.ToString
                            ' GPSDestLongitude is decoded like GPSLongitude.
                            Case &H16
                                Dim mRnlGPS As New GPSRational(mPropItem.Value)
                                mString = mRnlGPS.ToString
                            ' GPSDestBearing keeps the plain number.
                            Case &H18
                                mString = mRnl.toDouble.ToString
                            ' GPSDestDistance goes to a Double property. The text is formatted and
                            ' converted back under the same current culture, so a comma decimal
                            ' separator still converts.
                            Case &H1A
                                mString = mRnl.toDouble.ToString
                            ' GPSTimeStamp is three rationals, so it needs the 24-byte reader like
                            ' the positions.
                            Case &H7
                                Dim mRnlGPS As New GPSRational(mPropItem.Value)
                                ' Joins hours, minutes and seconds with colons. Minutes and
                                ' seconds are padded to two digits and rounded by the format;
                                ' hours are not padded. Example: 9/1, 5/1, 3/1 gives 9:05:03.
                                mString = mRnlGPS.toStringD(":")
                            ' Example: an unlisted rational 3/2 is stored as 3/2. That text fails
                            ' to convert for Double or Integer properties and is then dropped.
                            Case Else
                                ' Other rationals keep the raw fraction text.
                                mString = mRnl.ToString
                        End Select

                    ' Undefined tags hold raw bytes. Each listed ID decides how far those bytes
                    ' are interpreted.
                    Case 7 ' Undefined
                        Select Case mPropItem.Id
                            ' FileSource. Example: a first byte of 3 gives reserved.
                            Case &HA300
                                ' Only the first byte is examined.
                                If mPropItem.Value(0) = 1 Then
                                    mString = "DSC"
                                Else
                                    mString = "reserved"
                                End If
                            ' SceneType. Only the first byte is examined here as well.
                            Case &HA301
                                If mPropItem.Value(0) = 1 Then
                                    mString = "A directly photographed image"
                                Else
                                    mString = "reserved"
                                End If
                            ' ExifVersion is stored as its four characters. For example, the bytes
                            ' of the text 0220 give 0220.
                            Case &H9000
                                mString = System.Text.Encoding.ASCII.GetString(mPropItem.Value).Trim(vbNullChar)
                            ' FlashpixVersion. The bytes are turned into text first and then
                            ' compared with a fixed version string.
                            Case &HA000
                                mString = System.Text.Encoding.ASCII.GetString(mPropItem.Value).Trim(vbNullChar)
                                ' Only version text 0100 is recognised. Any other text shows
                                ' reserved.
                                If mString = "0100" Then
                                    mString = "Flashpix Format Version 1.0"
                                Else
                                    mString = "reserved"
                                End If
                            ' ComponentsConfiguration. getComponentsConfig is called outside the
                            ' Try, so a byte above 6 ends the whole read.
                            Case &H9101
                                ' Example: bytes 1, 2, 3, 0 give YCbCr.
                                mString = getComponentsConfig(mPropItem.Value).Trim(vbNullChar)
                            ' MakerNote bytes are shown as ASCII. Bytes outside the ASCII range
                            ' appear as question marks.
                            Case &H927C
                                mString = System.Text.Encoding.ASCII.GetString(mPropItem.Value).Trim(vbNullChar)
                            ' UserComment is stored with its leading character-code bytes
                            ' included, because the whole array is decoded.
                            Case &H9286
                                mString = System.Text.Encoding.ASCII.GetString(mPropItem.Value).Trim(vbNullChar)
                            ' GPSProcessingMethod is decoded as ASCII in the same way as the other
                            ' undefined-text tags.
                            Case &H1B '27
                                mString = System.Text.Encoding.ASCII.GetString(mPropItem.Value).Trim(vbNullChar)
                            ' GPSAreaInformation is decoded the same way.
                            Case &H1C '28
                                mString = System.Text.Encoding.ASCII.GetString(mPropItem.Value).Trim(vbNullChar)
                            ' Other undefined tags in the table, such as OECF or CFAPattern,
                            ' receive a dash instead of their bytes.
                            Case Else
                                mString = "-"
                        End Select

                    ' Only the first signed 32-bit value is read. Example: the bytes of -5 give
                    ' -5.
                    Case 9 ' SLong
                        mString = BitConverter.ToInt32(mPropItem.Value, 0).ToString
                    ' Signed rationals. The three APEX and bias tags below get special formatting,
                    ' and everything else keeps the fraction.
                    Case 10 ' RTnl (SLong,SLong;byte 1..8,9..16)
                        Dim mRnl As New Rational(mPropItem.Value)
                        Select Case mPropItem.Id
                            Case &H9201
                                ' ShutterSpeedValue is APEX, and the exposure time is 1 /
                                ' 2^value. Example: 7 gives 1/128. A negative value such as -1
                                ' gives 1/0.5, a two-second exposure.
                                mString = "1/" & Math.Round(Math.Pow(2.0, mRnl.toDouble()), 2).ToString
                            Case &H9203
                                mString = Math.Round(mRnl.toDouble, 4).ToString
                            Case &H9204
                                ' The rational is signed, so a negative bias keeps its sign:
                                ' -2/3 shows -0.67 eV.
                                mString = Math.Round(mRnl.toDouble, 2).ToString & " eV"
                            ' Example: an unlisted signed rational -1/3 is stored as -1/3.
                            Case Else
                                mString = mRnl.ToString
                        End Select
                    Case Else
                        ' For types not handled here mString stays empty. An empty string then
                        ' fails to convert into numeric properties and is stored as "" in
                        ' string ones.
                        Debug.Print("")
                End Select

                ' The store is the only guarded step. Only conversion and reflection failures are
                ' caught.
                Try
                    ' Name is the short type name, so the cases compare against Double, Int32 and
                    ' String. A Nullable property would report a different name and land in Case
                    ' Else.
                    Dim mField As String = mRetInfo.PropertyType.Name
                    Select Case mField
                        Case GetType(Double).Name : mRetInfo.SetValue(RetVal, Convert.ToDouble(mString), Nothing)
                        ' Convert.ToInt32 rejects text with a fraction or a suffix. For example,
                        ' 12.5 or an empty string throws, so the tag is dropped.
                        Case GetType(Integer).Name : mRetInfo.SetValue(RetVal, Convert.ToInt32(mString), Nothing)
                        ' Strings are stored as decoded, including empty text from unhandled
                        ' types.
                        Case GetType(String).Name : mRetInfo.SetValue(RetVal, mString, Nothing)
                        ' Any other property type receives the text unchanged and must accept
                        ' a String.
                        Case Else : mRetInfo.SetValue(RetVal, mString, Nothing)
                    End Select

                Catch ex As Exception
                    ' A value that fails to convert, or a tag without a property of that name,
                    ' ends up here and is dropped. The property keeps its default of 0 or
                    ' Nothing.
                    Debug.Print("")
                End Try
            End If
        Next

        ' Returns the filled object. The file names are still empty here and are set by the public
        ' overload.
        Return RetVal

    End Function
    ' ----------------------------------------------------------------- *
    '
    ' ----------------------------------------------------------------- *
    Private Shared Function getComponentsConfig(ByVal Val() As Byte) As String
        ' RetVal collects one component letter group per byte, in byte order.
        Dim RetVal As String = ""
        ' Index 0 maps to an empty string so padding bytes add nothing. A byte above 6 throws
        ' IndexOutOfRangeException, and the caller's Try does not cover this call.
        Dim ConfArr() As String = {"", "Y", "Cb", "Cr", "R", "G", "B"}
        ' Every byte is mapped, including any trailing zero bytes, which map to the empty entry.
        For Each fByte As Byte In Val
            ' Example: bytes 4, 5, 6, 0 give RGB.
            RetVal &= ConfArr(fByte)
        Next

        ' The result can be empty when all bytes are 0.
        Return RetVal

    End Function
    ' ----------------------------------------------------------------- *
    '
    ' ----------------------------------------------------------------- *
    Friend Class ExifItem
        ''' <summary>
        ''' One known tag: its ID, the name of the property it fills, and a display text.
        ''' </summary>
        Private pID As Integer = 0
        ''' <summary>
        ''' This name must equal a GpsImageExifInfo property, because getExifInfo passes it to
        ''' GetProperty.
        ''' </summary>
        Private pFieldName As String = ""
        ''' <summary>
        ''' The description is display text only. The reflection store never reads it.
        ''' </summary>
        Private pFieldDesc As String = ""
        ''' <summary>
        ''' The value starts empty. Nothing in getExifInfo writes it, and the decoded text goes
        ''' straight into GpsImageExifInfo.
        ''' </summary>
        Private pFieldValue As String = ""

        ' --------------------------------------------------------- *
        '
        ' --------------------------------------------------------- *
        Friend Sub New(ID As Integer, FieldName As String, FieldDesc As String)
            ' The ID is also used as the key in ExifValueTypeCollection, and each entry there
            ' passes the same number twice.
            pID = ID
            pFieldName = FieldName
            pFieldDesc = FieldDesc
            ' Value always starts empty for a new item.
            pFieldValue = ""
        End Sub
        ' --------------------------------------------------------- *
        '
        ' --------------------------------------------------------- *
        Friend ReadOnly Property ID As Integer
            Get
                ' This mirrors the table key of the item.
                Return pID
            End Get
        End Property
        ' --------------------------------------------------------- *
        '
        ' --------------------------------------------------------- *
        Friend ReadOnly Property Name As String
            Get
                ' This is the text looked up with GetProperty. A typo here silently leaves the
                ' matching property unfilled.
                Return pFieldName
            End Get
        End Property
        ' --------------------------------------------------------- *
        '
        ' --------------------------------------------------------- *
        Friend ReadOnly Property Description As String
            Get
                ' This returns the human-readable label given at construction.
                Return pFieldDesc
            End Get
        End Property
        ' --------------------------------------------------------- *
        '
        ' --------------------------------------------------------- *
        Friend Property Value As String
            Get
                ' Value is read by ToString and is otherwise only changed through the setter
                ' below.
                Return pFieldValue
            End Get
            Set(value As String)
                ' Any string is accepted, including Nothing, which ToString then shows as empty.
                pFieldValue = value
            End Set
        End Property
        ' --------------------------------------------------------- *
        '
        ' --------------------------------------------------------- *
        Public Overrides Function ToString() As String
            ' Example: Flash (Flash) = Flash fired.
            Return String.Format("{0} ({1}) = {2}", pFieldDesc, pFieldName, pFieldValue)

        End Function
    End Class
    ' ----------------------------------------------------------------- *
    ' Value representing a unit-value: Unit and Value
    ' ----------------------------------------------------------------- *
    Private Class Rational
        ''' <summary>
        ''' Both parts are signed, so values like -2/3 keep their sign.
        ''' </summary>
        Private pNum As Integer '// Numerator
        Private pDenom As Integer '// Denominator

        ''' <summary>
        ''' Reads one signed rational from Val: the numerator from bytes 0 to 3 and the
        ''' denominator from bytes 4 to 7, in host byte order. Val needs at least eight bytes,
        ''' and any more are ignored.
        ''' </summary>
        Public Sub New(ByRef Val() As Byte)
            ' Fresh four-byte buffers hold each half, because BitConverter reads from the start of
            ' the array given.
            Dim NumByte(3) As Byte '// Numerator
            Dim DenomByte(3) As Byte '// Denominator
            ' Array.Copy throws when Val has fewer than eight bytes.
            System.Array.Copy(Val, 0, NumByte, 0, 4)
            System.Array.Copy(Val, 4, DenomByte, 0, 4)

            ' The numerator comes from the first four bytes. For example, bytes 7, 0, 0, 0 give 7
            ' on a little-endian host.
            pNum = BitConverter.ToInt32(NumByte, 0)
            pDenom = BitConverter.ToInt32(DenomByte, 0)

        End Sub

        Public Function toDouble() As Double
            ' Rounded to two decimals: 1/3 gives 0.33. A zero denominator gives Infinity, or
            ' NaN for 0/0, and does not throw.
            Return Math.Round(Convert.ToDouble(pNum) / Convert.ToDouble(pDenom), 2)
        End Function

        ''' <summary>
        ''' The fraction is not reduced or checked for a zero denominator. For example, 10/2500
        ''' stays 10/2500.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return pNum.ToString & "/" & pDenom.ToString
        End Function

    End Class
    ' ----------------------------------------------------------------- *
    ' Value representing a unit-value: Unit and Value
    ' ----------------------------------------------------------------- *
    Private Class URational
        ''' <summary>
        ''' Unsigned parts allow numerators up to UInt32.MaxValue without turning negative.
        ''' </summary>
        Private pNum As UInt32 '// Numerator
        Private pDenom As UInt32 '// Denominator

        ''' <summary>
        ''' Same layout as Rational, but unsigned.
        ''' </summary>
        Public Sub New(ByRef Val() As Byte)
            ' The same eight-byte minimum as Rational applies.
            Dim NumByte(3) As Byte '// Numerator
            Dim DenomByte(3) As Byte '// Denominator
            ' A shorter Val makes Array.Copy throw, and that ends the tag loop, because the
            ' constructor runs outside the Try.
            System.Array.Copy(Val, 0, NumByte, 0, 4)
            System.Array.Copy(Val, 4, DenomByte, 0, 4)

            ' Example: bytes 255, 255, 255, 255 give 4294967295 here, where Rational would give
            ' -1.
            pNum = BitConverter.ToUInt32(NumByte, 0)
            pDenom = BitConverter.ToUInt32(DenomByte, 0)

        End Sub

        ''' <summary>
        ''' Example: 1289/100 gives 12.89, and 1/3 gives 0.33.
        ''' </summary>
        Public Function toDouble() As Double
            ' Same two-decimal rounding, and the same Infinity or NaN result for a zero
            ' denominator.
            Return Math.Round(Convert.ToDouble(pNum) / Convert.ToDouble(pDenom), 2)
        End Function

        ''' <summary>
        ''' Used for ExposureTime and for unlisted rationals, so the stored text keeps the original
        ''' numbers.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return pNum.ToString & "/" & pDenom.ToString
        End Function

    End Class
    '// Class representing GPS Rational - NOTE: location in GPS fields are
    '// 24b, 1b (degree, formt), 8b (minutes, format), 14b (seconds, format)
    '// Storage is a bit more complex, each field is 8b + 8b for denom for every
    '// item (degree, minutes, seconds)
    Private Class GPSRational
        ''' <summary>
        ''' For GPSTimeStamp this part holds hours. For positions it holds degrees.
        ''' </summary>
        Private pHours As Rational = Nothing '// Represents degrees as unit amount
        ''' <summary>
        ''' This holds the middle part: minutes of arc for positions, or minutes for the timestamp.
        ''' </summary>
        Private pMinutes As Rational = Nothing '// Represents minutes as unit amount
        ''' <summary>
        ''' This holds the last part: seconds of arc or seconds of time.
        ''' </summary>
        Private pSeconds As Rational = Nothing '// Represents seconds as unit amount

        ''' <summary>
        ''' Val needs at least 24 bytes: three eight-byte rationals for degrees (or hours),
        ''' minutes and seconds.
        ''' </summary>
        Public Sub New(ByRef Val() As Byte)
            ' // GPS measured in degree format, minutes format, seconds format
            Dim HoursRaw(7) As Byte
            ' Each part gets its own eight-byte buffer, because Rational reads from offset 0 of
            ' the array it is given.
            Dim MinutesRaw(7) As Byte
            Dim SecondsRaw(7) As Byte

            ' The offsets 0, 8 and 16 follow the three consecutive rationals. A Val shorter than
            ' 24 bytes makes one of these copies throw.
            System.Array.Copy(Val, 0, HoursRaw, 0, 8)
            System.Array.Copy(Val, 8, MinutesRaw, 0, 8)
            System.Array.Copy(Val, 16, SecondsRaw, 0, 8)

            ' Each Rational splits its eight bytes into numerator and denominator.
            pHours = New Rational(HoursRaw)
            pMinutes = New Rational(MinutesRaw)
            pSeconds = New Rational(SecondsRaw)

        End Sub
        ' // Getters / setters
        Property Hours As Rational
            Get
                ' The getter returns the stored Rational object itself, not a copy.
                Return pHours
            End Get
            Set(value As Rational)
                ' Replacing a part changes what ToString and toStringD produce afterwards.
                pHours = value
            End Set
        End Property
        Property Minutes As Rational
            Get
                ' Same behaviour as Hours, for the middle part.
                Return pMinutes
            End Get
            Set(value As Rational)
                pMinutes = value
            End Set
        End Property
        Property Seconds As Rational
            Get
                ' Same behaviour as Hours, for the last part.
                Return pSeconds
            End Get
            Set(value As Rational)
                ' Same rule as the other setters: the part must be set to a Rational before
                ' formatting.
                pSeconds = value
            End Set
        End Property
        ' // Outputs string representation of Rational's Rational
        Public Overrides Function ToString() As String
            ' This text is what GPSLatitude and GPSLongitude store, and convAngleToDecimal
            ' parses it back, so degrees, minutes and seconds must stay three separate numbers
            ' in that order. Example: 43/1, 20/1, 1289/100 gives 43° 20' 12.89", with a comma
            ' instead of the point under a culture that uses one.
            Return pHours.toDouble.ToString & "° " & pMinutes.toDouble.ToString & "' " & pSeconds.toDouble.ToString & """"
        End Function
        ''' <summary>
        ''' The delimiter goes between all three parts, so a colon gives a clock-style text.
        ''' </summary>
        Public Function toStringD(ByVal delimiter As String) As String
            ' The format "00" pads minutes and seconds to two digits and rounds away their
            ' fractions.
            Return pHours.toDouble.ToString & delimiter & Format(pMinutes.toDouble, "00") & delimiter & Format(pSeconds.toDouble, "00")
        End Function
    End Class
    ' ----------------------------------------------------------------- *
    '
    ' ----------------------------------------------------------------- *
    Private Shared pExifValueTypeCollection As SortedList(Of Integer, ExifItem)
    ''' <summary>
    ''' The table is built on first use and shared by all callers. ReInit True discards it and
    ''' builds it again.
    ''' </summary>
    Private Shared Function ExifValueTypeCollection(ByVal ReInit As Boolean) As SortedList(Of Integer, ExifItem)

        ' On the first call the field is Nothing, so the table is built. Later calls with False
        ' return the same instance.
        If pExifValueTypeCollection Is Nothing OrElse ReInit Then
            ' A new list replaces the old one, so a ReInit does not change a list reference a
            ' caller already holds.
            pExifValueTypeCollection = New SortedList(Of Integer, ExifItem)

            ' SortedList.Add throws ArgumentException on a repeated key, so each ID may appear
            ' only once, and the order of these lines does not matter. The second argument
            ' must equal a property name of GpsImageExifInfo.
            pExifValueTypeCollection.Add(&H0, New ExifItem(&H0, "GPSVersionID", "GPS tag version"))
            ' GPS tags occupy the low IDs 0x0 to 0x1E, which the decoding branches test by number.
            pExifValueTypeCollection.Add(&H1, New ExifItem(&H1, "GPSLatitudeRef", "North or South Latitude"))
            pExifValueTypeCollection.Add(&H2, New ExifItem(&H2, "GPSLatitude", "Latitude"))
            pExifValueTypeCollection.Add(&H3, New ExifItem(&H3, "GPSLongitudeRef", "East or West Longitude"))
            pExifValueTypeCollection.Add(&H4, New ExifItem(&H4, "GPSLongitude", "Longitude"))
            pExifValueTypeCollection.Add(&H5, New ExifItem(&H5, "GPSAltitudeRef", "Altitude reference"))
            pExifValueTypeCollection.Add(&H6, New ExifItem(&H6, "GPSAltitude", "Altitude"))
            ' GPSTimeStamp is the one rational entry formatted with toStringD.
            pExifValueTypeCollection.Add(&H7, New ExifItem(&H7, "GPSTimeStamp", "GPS time (atomic clock)"))
            pExifValueTypeCollection.Add(&H8, New ExifItem(&H8, "GPSSatellites", "GPS satellites used for measurement"))
            pExifValueTypeCollection.Add(&H9, New ExifItem(&H9, "GPSStatus", "GPS receiver status"))
            pExifValueTypeCollection.Add(&HA, New ExifItem(&HA, "GPSMeasureMode", "GPS measurement mode"))
            ' GPSDOP is formatted as a plain number by the rational branch.
            pExifValueTypeCollection.Add(&HB, New ExifItem(&HB, "GPSDOP", "Measurement precision"))
            pExifValueTypeCollection.Add(&HC, New ExifItem(&HC, "GPSSpeedRef", "Speed unit"))
            pExifValueTypeCollection.Add(&HD, New ExifItem(&HD, "GPSSpeed", "Speed of GPS receiver"))
            pExifValueTypeCollection.Add(&HE, New ExifItem(&HE, "GPSTrackRef", "Reference for direction of movement"))
            pExifValueTypeCollection.Add(&HF, New ExifItem(&HF, "GPSTrack", "Direction of movement"))
            pExifValueTypeCollection.Add(&H10, New ExifItem(&H10, "GPSImgDirectionRef", "Reference for direction of image"))
            pExifValueTypeCollection.Add(&H11, New ExifItem(&H11, "GPSImgDirection", "Direction of image"))
            pExifValueTypeCollection.Add(&H12, New ExifItem(&H12, "GPSMapDatum", "Geodetic survey data used"))
            pExifValueTypeCollection.Add(&H13, New ExifItem(&H13, "GPSDestLatitudeRef", "Reference for latitude of destination"))
            pExifValueTypeCollection.Add(&H14, New ExifItem(&H14, "GPSDestLatitude", "Latitude of destination"))
            pExifValueTypeCollection.Add(&H15, New ExifItem(&H15, "GPSDestLongitudeRef", "Reference for longitude of destination"))
            pExifValueTypeCollection.Add(&H16, New ExifItem(&H16, "GPSDestLongitude", "Longitude of destination"))
            pExifValueTypeCollection.Add(&H17, New ExifItem(&H17, "GPSDestBearingRef", "Reference for bearing of destination"))
            pExifValueTypeCollection.Add(&H18, New ExifItem(&H18, "GPSDestBearing", "Bearing of destination"))
            pExifValueTypeCollection.Add(&H19, New ExifItem(&H19, "GPSDestDistanceRef", "Reference for distance to destination"))
            pExifValueTypeCollection.Add(&H1A, New ExifItem(&H1A, "GPSDestDistance", "Distance to destination"))
            pExifValueTypeCollection.Add(&H1B, New ExifItem(&H1B, "GPSProcessingMethod", "Name of GPS processing method"))
            pExifValueTypeCollection.Add(&H1C, New ExifItem(&H1C, "GPSAreaInformation", "Name of GPS area"))
            ' GPSDateStamp has no special branch, so it is stored as its ASCII text.
            pExifValueTypeCollection.Add(&H1D, New ExifItem(&H1D, "GPSDateStamp", "GPS date"))
            pExifValueTypeCollection.Add(&H1E, New ExifItem(&H1E, "GPSDifferential", "GPS differential correction"))
            ' ImageWidth feeds an Integer property, so only plain-number text is kept.
            pExifValueTypeCollection.Add(&H100, New ExifItem(&H100, "ImageWidth", "Image width"))
            pExifValueTypeCollection.Add(&H101, New ExifItem(&H101, "ImageHeight", "Image height"))
            pExifValueTypeCollection.Add(&H102, New ExifItem(&H102, "BitsPerSample", "Number of bits per component"))
            pExifValueTypeCollection.Add(&H103, New ExifItem(&H103, "Compression", "Compression scheme"))
            pExifValueTypeCollection.Add(&H106, New ExifItem(&H106, "PhotometricInterpretation", "Pixel composition"))
            pExifValueTypeCollection.Add(&H10E, New ExifItem(&H10E, "ImageDescription", "Image title"))
            pExifValueTypeCollection.Add(&H10F, New ExifItem(&H10F, "Make", "Image input equipment manufacturer"))
            pExifValueTypeCollection.Add(&H110, New ExifItem(&H110, "Model", "Image input equipment model"))
            pExifValueTypeCollection.Add(&H111, New ExifItem(&H111, "StripOffsets", "Image data location"))
            pExifValueTypeCollection.Add(&H112, New ExifItem(&H112, "Orientation", "Orientation of image"))
            pExifValueTypeCollection.Add(&H115, New ExifItem(&H115, "SamplesPerPixel", "Number of components"))
            pExifValueTypeCollection.Add(&H116, New ExifItem(&H116, "RowsPerStrip", "Number of rows per strip"))
            pExifValueTypeCollection.Add(&H117, New ExifItem(&H117, "StripByteCounts", "Bytes per compressed strip"))
            pExifValueTypeCollection.Add(&H11A, New ExifItem(&H11A, "XResolution", "Image resolution in width direction"))
            pExifValueTypeCollection.Add(&H11B, New ExifItem(&H11B, "YResolution", "Image resolution in height direction"))
            pExifValueTypeCollection.Add(&H11C, New ExifItem(&H11C, "PlanarConfiguration", "Image data arrangement"))
            pExifValueTypeCollection.Add(&H128, New ExifItem(&H128, "ResolutionUnit", "Unit of X and Y resolution"))
            pExifValueTypeCollection.Add(&H12D, New ExifItem(&H12D, "TransferFunction", "Transfer function"))
            pExifValueTypeCollection.Add(&H131, New ExifItem(&H131, "Software", "Software used"))
            ' DateTime is the entry behind the computed DateTime_DATE.
            pExifValueTypeCollection.Add(&H132, New ExifItem(&H132, "DateTime", "File change date and time"))
            pExifValueTypeCollection.Add(&H13B, New ExifItem(&H13B, "Artist", "Person who created the image"))
            pExifValueTypeCollection.Add(&H13E, New ExifItem(&H13E, "WhitePoint", "White point chromaticity"))
            pExifValueTypeCollection.Add(&H13F, New ExifItem(&H13F, "PrimaryChromaticities", "Chromaticities of primaries"))
            pExifValueTypeCollection.Add(&H201, New ExifItem(&H201, "JPEGInterchangeFormat", "Offset to JPEG SOI"))
            pExifValueTypeCollection.Add(&H202, New ExifItem(&H202, "JPEGInterchangeFormatLength", "Bytes of JPEG data"))
            pExifValueTypeCollection.Add(&H211, New ExifItem(&H211, "YCbCrCoefficients", "Color space transformation matrix coefficients"))
            pExifValueTypeCollection.Add(&H212, New ExifItem(&H212, "YCbCrSubSampling", "Subsampling ratio of Y to C"))
            pExifValueTypeCollection.Add(&H213, New ExifItem(&H213, "YCbCrPositioning", "Y and C positioning"))
            pExifValueTypeCollection.Add(&H214, New ExifItem(&H214, "ReferenceBlackWhite", "Pair of black and white reference values"))
            pExifValueTypeCollection.Add(&H8298, New ExifItem(&H8298, "Copyright", "Copyright holder"))
            ' ExposureTime keeps the fraction with a sec suffix.
            pExifValueTypeCollection.Add(&H829A, New ExifItem(&H829A, "ExposureTime", "Exposure time"))
            pExifValueTypeCollection.Add(&H829D, New ExifItem(&H829D, "FNumber", "F number"))
            pExifValueTypeCollection.Add(&H8822, New ExifItem(&H8822, "ExposureProgram", "Exposure program"))
            pExifValueTypeCollection.Add(&H8824, New ExifItem(&H8824, "SpectralSensitivity", "Spectral sensitivity"))
            ' ISOSpeedRatings gets the ISO- prefix in the short branch.
            pExifValueTypeCollection.Add(&H8827, New ExifItem(&H8827, "ISOSpeedRatings", "ISO speed rating"))
            pExifValueTypeCollection.Add(&H8828, New ExifItem(&H8828, "OECF", "Optoelectric conversion factor"))
            pExifValueTypeCollection.Add(&H9000, New ExifItem(&H9000, "ExifVersion", "Exif version"))
            pExifValueTypeCollection.Add(&H9003, New ExifItem(&H9003, "DateTimeOriginal", "Date and time of original data generation"))
            pExifValueTypeCollection.Add(&H9004, New ExifItem(&H9004, "DateTimeDigitized", "Date and time of digital data generation"))
            pExifValueTypeCollection.Add(&H9101, New ExifItem(&H9101, "ComponentsConfiguration", "Meaning of each component"))
            pExifValueTypeCollection.Add(&H9102, New ExifItem(&H9102, "CompressedBitsPerPixel", "Image compression mode"))
            pExifValueTypeCollection.Add(&H9201, New ExifItem(&H9201, "ShutterSpeedValue", "Shutter speed"))
            pExifValueTypeCollection.Add(&H9202, New ExifItem(&H9202, "ApertureValue", "Aperture"))
            pExifValueTypeCollection.Add(&H9203, New ExifItem(&H9203, "BrightnessValue", "Brightness"))
            pExifValueTypeCollection.Add(&H9204, New ExifItem(&H9204, "ExposureBiasValue", "Exposure bias"))
            pExifValueTypeCollection.Add(&H9205, New ExifItem(&H9205, "MaxApertureValue", "Maximum lens aperture"))
            pExifValueTypeCollection.Add(&H9206, New ExifItem(&H9206, "SubjectDistance", "Subject distance"))
            pExifValueTypeCollection.Add(&H9207, New ExifItem(&H9207, "MeteringMode", "Metering mode"))
            pExifValueTypeCollection.Add(&H9208, New ExifItem(&H9208, "LightSource", "Light source"))
            pExifValueTypeCollection.Add(&H9209, New ExifItem(&H9209, "Flash", "Flash"))
            ' FocalLength is one of the few rational entries stored as a Double.
            pExifValueTypeCollection.Add(&H920A, New ExifItem(&H920A, "FocalLength", "Lens focal length"))
            pExifValueTypeCollection.Add(&H9214, New ExifItem(&H9214, "SubjectArea", "Subject area"))
            pExifValueTypeCollection.Add(&H927C, New ExifItem(&H927C, "MakerNote", "Manufacturer notes"))
            pExifValueTypeCollection.Add(&H9286, New ExifItem(&H9286, "UserComment", "User comments"))
            ' The three SubSec entries feed Integer properties, so their digits lose leading
            ' zeros.
            pExifValueTypeCollection.Add(&H9290, New ExifItem(&H9290, "SubSecTime", "DateTime subseconds"))
            pExifValueTypeCollection.Add(&H9291, New ExifItem(&H9291, "SubSecTimeOriginal", "DateTimeOriginal subseconds"))
            pExifValueTypeCollection.Add(&H9292, New ExifItem(&H9292, "SubSecTimeDigitized", "DateTimeDigitized subseconds"))
            pExifValueTypeCollection.Add(&HA000, New ExifItem(&HA000, "FlashpixVersion", "Supported Flashpix version"))
            pExifValueTypeCollection.Add(&HA001, New ExifItem(&HA001, "ColorSpace", "Color space information"))
            pExifValueTypeCollection.Add(&HA002, New ExifItem(&HA002, "PixelXDimension", "Valid image width"))
            pExifValueTypeCollection.Add(&HA003, New ExifItem(&HA003, "PixelYDimension", "Valid image height"))
            pExifValueTypeCollection.Add(&HA004, New ExifItem(&HA004, "RelatedSoundFile", "Related audio file"))
            pExifValueTypeCollection.Add(&HA20B, New ExifItem(&HA20B, "FlashEnergy", "Flash energy"))
            pExifValueTypeCollection.Add(&HA20C, New ExifItem(&HA20C, "SpatialFrequencyResponse", "Spatial frequency response"))
            pExifValueTypeCollection.Add(&HA20E, New ExifItem(&HA20E, "FocalPlaneXResolution", "Focal plane X resolution"))
            pExifValueTypeCollection.Add(&HA20F, New ExifItem(&HA20F, "FocalPlaneYResolution", "Focal plane Y resolution"))
            pExifValueTypeCollection.Add(&HA210, New ExifItem(&HA210, "FocalPlaneResolutionUnit", "Focal plane resolution unit"))
            pExifValueTypeCollection.Add(&HA214, New ExifItem(&HA214, "SubjectLocation", "Subject location"))
            pExifValueTypeCollection.Add(&HA215, New ExifItem(&HA215, "ExposureIndex", "Exposure index"))
            pExifValueTypeCollection.Add(&HA217, New ExifItem(&HA217, "SensingMethod", "Sensing method"))
            pExifValueTypeCollection.Add(&HA300, New ExifItem(&HA300, "FileSource", "File source"))
            pExifValueTypeCollection.Add(&HA301, New ExifItem(&HA301, "SceneType", "Scene type"))
            pExifValueTypeCollection.Add(&HA302, New ExifItem(&HA302, "CFAPattern", "CFA pattern"))
            pExifValueTypeCollection.Add(&HA401, New ExifItem(&HA401, "CustomRendered", "Custom image processing"))
            pExifValueTypeCollection.Add(&HA402, New ExifItem(&HA402, "ExposureMode", "Exposure mode"))
            pExifValueTypeCollection.Add(&HA403, New ExifItem(&HA403, "WhiteBalance", "White balance"))
            pExifValueTypeCollection.Add(&HA404, New ExifItem(&HA404, "DigitalZoomRatio", "Digital zoom ratio"))
            pExifValueTypeCollection.Add(&HA405, New ExifItem(&HA405, "FocalLengthIn35mmFilm", "Focal length in 35 mm film"))
            pExifValueTypeCollection.Add(&HA406, New ExifItem(&HA406, "SceneCaptureType", "Scene capture type"))
            pExifValueTypeCollection.Add(&HA407, New ExifItem(&HA407, "GainControl", "Gain control"))
            pExifValueTypeCollection.Add(&HA408, New ExifItem(&HA408, "Contrast", "Contrast"))
            pExifValueTypeCollection.Add(&HA409, New ExifItem(&HA409, "Saturation", "Saturation"))
            pExifValueTypeCollection.Add(&HA40A, New ExifItem(&HA40A, "Sharpness", "Sharpness"))
            pExifValueTypeCollection.Add(&HA40C, New ExifItem(&HA40C, "SubjectDistanceRange", "Subject distance range"))
            pExifValueTypeCollection.Add(&HA420, New ExifItem(&HA420, "ImageUniqueID", "Unique image ID"))
            ' This entry breaks the ascending order of the lines, which is harmless, because
            ' SortedList orders by key.
            pExifValueTypeCollection.Add(&HA40B, New ExifItem(&HA40B, "DeviceSettingDescription", "Device settings description"))
        End If

        ' The same list instance is returned to every caller until a ReInit replaces it.
        Return pExifValueTypeCollection
    End Function
    ' ----------------------------------------------------------------- *
    ' collect all Exif-data for a file
    ' ----------------------------------------------------------------- *
    Friend Class GpsImageExifInfo
        ''' <summary>
        ''' Keeps the digits, turns every other character into a dash, and stops at the third
        ''' one. "YYYY:MM:DD hh:mm:ss" becomes YYYY-MM-DD. Nothing or empty text gives "".
        ''' </summary>
        Private Function toDate(ByVal Str As String) As String
            ' The result is built character by character from Str.
            Dim RetVal As String = ""

            ' Nothing and empty input skip the scan and return the empty RetVal.
            If Not String.IsNullOrEmpty(Str) Then
                Dim fDelimCount As Integer = 0
                ' Mid is 1-based, so the index runs from 1 to the length.
                For fIndex As Integer = 1 To Str.Length
                    Dim fVal As String = Mid(Str, fIndex, 1)
                    ' Only ASCII digits are kept. Letters, colons and spaces all count as
                    ' separators.
                    If "0123456789".Contains(fVal) Then
                        ' Example: in 12:34:56 78:90 the digits 12, 34 and 56 are appended in
                        ' turn.
                        RetVal &= fVal
                    Else
                        ' Each separator adds one dash. For example, 12::34 5 first gives 12--34-.
                        RetVal &= "-"
                        fDelimCount += 1
                        ' Consecutive separators each count toward the three, even though
                        ' their dashes are merged below.
                        If fDelimCount = 3 Then
                            ' In 12:34:56 78:90 the space is the third separator, so 78:90 is
                            ' never read.
                            Exit For
                        End If

                    End If
                Next

                ' Merges the repeated dashes that runs of separators leave behind.
                Do While RetVal.Contains("--")
                    ' Replace is repeated until no double dash remains. For example, 12--34-
                    ' becomes 12-34-.
                    RetVal = Replace(RetVal, "--", "-")
                Loop

                ' Drops the dash left by the separator that ended the scan.
                Do While RetVal.EndsWith("-")
                    ' The trailing dash is dropped. For example, 12-34-56- gives 12-34-56.
                    RetVal = Left(RetVal, RetVal.Length - 1)
                Loop
            End If

            ' The result can have fewer than three groups when Str has fewer separators.
            Return RetVal

        End Function
        ''' <summary>
        ''' These property names are the keys the tag reader fills by reflection, so renaming
        ''' one stops it being filled, with no error raised. DisplayName, Category and
        ''' Description are the attributes a PropertyGrid uses for display.
        ''' </summary>
        <DisplayName("FileNameShort"), Category("FILE"), Description("Filename")> Property FileNameShort As String
        ''' <summary>
        ''' The long name is set after the tag loop, from FileInfo.FullName.
        ''' </summary>
        <DisplayName("FileNameLong"), Category("FILE"), Description("Path + Filename")> Property FileNameLong As String


        ''' <summary>
        ''' Integer. Non-integer text is dropped, leaving 0.
        ''' </summary>
        <DisplayName("ImageWidth"), Category("Image Info"), Description("Image width")> Property ImageWidth As Integer
        <DisplayName("ImageHeight"), Category("Image Info"), Description("Image height")> Property ImageHeight As Integer
        ''' <summary>
        ''' String, holding only the first offset.
        ''' </summary>
        <DisplayName("StripOffsets"), Category(""), Description("Image data location")> Property StripOffsets As String
        <DisplayName("RowsPerStrip"), Category(""), Description("Number of rows per strip")> Property RowsPerStrip As Integer
        ''' <summary>
        ''' Integer. Only the first count is read.
        ''' </summary>
        <DisplayName("StripByteCounts"), Category(""), Description("Bytes per compressed strip")> Property StripByteCounts As Integer
        ''' <summary>
        ''' Double. It is filled from short or long tags through their plain-number text.
        ''' </summary>
        <DisplayName("PixelXDimension"), Category("Image Info"), Description("Valid image width")> Property PixelXDimension As Double
        <DisplayName("PixelYDimension"), Category("Image Info"), Description("Valid image height")> Property PixelYDimension As Double
        <DisplayName("BitsPerSample"), Category("Image Info"), Description("Number of bits per component")> Property BitsPerSample As Integer
        ''' <summary>
        ''' Holds the decoded label, for example Uncompressed.
        ''' </summary>
        <DisplayName("Compression"), Category("Image Info"), Description("ompression scheme")> Property Compression As String
        <DisplayName("PhotometricInterpretation"), Category(""), Description("Pixel composition")> Property PhotometricInterpretation As String
        ''' <summary>
        ''' Holds the full orientation sentence, not the code.
        ''' </summary>
        <DisplayName("Orientation"), Category(""), Description("Orientation of image")> Property Orientation As String
        <DisplayName("SamplesPerPixel"), Category("Image Info"), Description("Number of components")> Property SamplesPerPixel As Integer
        <DisplayName("PlanarConfiguration"), Category(""), Description("Image data arrangement")> Property PlanarConfiguration As String
        <DisplayName("YCbCrSubSampling"), Category(""), Description("Subsampling ratio of Y to C")> Property YCbCrSubSampling As String
        <DisplayName("YCbCrPositioning"), Category(""), Description("Y and C positioning")> Property YCbCrPositioning As String
        <DisplayName("ResolutionUnit"), Category("Image Info"), Description("Unit of X and Y resolution")> Property ResolutionUnit As String
        <DisplayName("TransferFunction"), Category(""), Description("Transfer function")> Property TransferFunction As String
        ''' <summary>
        ''' Holds sRGB, Uncalibrated or reserved.
        ''' </summary>
        <DisplayName("ColorSpace"), Category("Image Info"), Description("Color space information")> Property ColorSpace As String
        <DisplayName("ExposureProgram"), Category("Camera settings"), Description("Exposure program")> Property ExposureProgram As String
        ''' <summary>
        ''' Holds text such as ISO-200, not a number.
        ''' </summary>
        <DisplayName("ISOSpeedRatings"), Category("Camera settings"), Description("ISO speed rating")> Property ISOSpeedRatings As String
        <DisplayName("MeteringMode"), Category("Camera settings"), Description("Metering mode")> Property MeteringMode As String
        <DisplayName("LightSource"), Category("Camera settings"), Description("Light source")> Property LightSource As String
        ''' <summary>
        ''' Holds the full flash sentence for the code.
        ''' </summary>
        <DisplayName("Flash"), Category("Camera settings"), Description("Flash")> Property Flash As String
        <DisplayName("SubjectArea"), Category(""), Description("Subject area")> Property SubjectArea As String
        <DisplayName("FocalPlaneResolutionUnit"), Category(""), Description("Focal plane resolution unit")> Property FocalPlaneResolutionUnit As String
        <DisplayName("SubjectLocation"), Category(""), Description("Subject location")> Property SubjectLocation As String
        <DisplayName("SensingMethod"), Category("Camera settings"), Description("Sensing method")> Property SensingMethod As String
        <DisplayName("CustomRendered"), Category(""), Description("Custom image processing")> Property CustomRendered As String
        <DisplayName("ExposureMode"), Category("Camera settings"), Description("Exposure mode")> Property ExposureMode As String
        <DisplayName("WhiteBalance"), Category("Camera settings"), Description("White balance")> Property WhiteBalance As String
        ''' <summary>
        ''' Holds text such as 28 mm.
        ''' </summary>
        <DisplayName("FocalLengthIn35mmFilm"), Category("Camera settings"), Description("Focal length in 35 mm film")> Property FocalLengthIn35mmFilm As String
        <DisplayName("SceneCaptureType"), Category("Camera settings"), Description("Scene capture type")> Property SceneCaptureType As String
        <DisplayName("Contrast"), Category("Camera settings"), Description("Contrast")> Property Contrast As String
        <DisplayName("Saturation"), Category("Camera settings"), Description("Saturation")> Property Saturation As String
        <DisplayName("Sharpness"), Category("Camera settings"), Description("Sharpness")> Property Sharpness As String
        <DisplayName("SubjectDistanceRange"), Category(""), Description("Subject distance range")> Property SubjectDistanceRange As String
        ''' <summary>
        ''' Holds text such as 1/128.
        ''' </summary>
        <DisplayName("ShutterSpeedValue"), Category("Camera settings"), Description("Shutter speed")> Property ShutterSpeedValue As String
        <DisplayName("BrightnessValue"), Category("Camera settings"), Description("Brightness")> Property BrightnessValue As String
        ''' <summary>
        ''' Holds text such as -0.67 eV.
        ''' </summary>
        <DisplayName("ExposureBiasValue"), Category("Camera settings"), Description("Exposure bias")> Property ExposureBiasValue As String
        <DisplayName("JPEGInterchangeFormat"), Category("Image Info"), Description("Offset to JPEG SOI")> Property JPEGInterchangeFormat As String
        <DisplayName("JPEGInterchangeFormatLength"), Category("Image Info"), Description("Bytes of JPEG data")> Property JPEGInterchangeFormatLength As String
        ''' <summary>
        ''' Double. It receives the resolution number, for example 72.
        ''' </summary>
        <DisplayName("XResolution"), Category("Image Info"), Description("Image resolution in width direction")> Property XResolution As Double
        <DisplayName("YResolution"), Category("Image Info"), Description("Image resolution in height direction")> Property YResolution As Double
        <DisplayName("WhitePoint"), Category(""), Description("White point chromaticity")> Property WhitePoint As String
        <DisplayName("PrimaryChromaticities"), Category(""), Description("Chromaticities of primaries")> Property PrimaryChromaticities As String
        <DisplayName("YCbCrCoefficients"), Category(""), Description("Color space transformation matrix coefficients")> Property YCbCrCoefficients As String
        <DisplayName("ReferenceBlackWhite"), Category(""), Description("Pair of black and white reference values")> Property ReferenceBlackWhite As String
        <DisplayName("CompressedBitsPerPixel"), Category("Image Info"), Description("Image compression mode")> Property CompressedBitsPerPixel As String
        ''' <summary>
        ''' Holds text such as 10/2500 sec.
        ''' </summary>
        <DisplayName("ExposureTime"), Category("Camera settings"), Description("Exposure time")> Property ExposureTime As String
        ''' <summary>
        ''' Holds text such as F/2.8.
        ''' </summary>
        <DisplayName("FNumber"), Category("Camera settings"), Description("F number")> Property FNumber As String
        ''' <summary>
        ''' Holds the F/ text from the APEX conversion.
        ''' </summary>
        <DisplayName("ApertureValue"), Category("Camera settings"), Description("Aperture")> Property ApertureValue As String
        <DisplayName("MaxApertureValue"), Category("Camera settings"), Description("Maximum lens aperture")> Property MaxApertureValue As String
        <DisplayName("SubjectDistance"), Category(""), Description("Subject distance")> Property SubjectDistance As String
        ''' <summary>
        ''' Receives the plain number in millimetres produced for tag 0x920A, converted back
        ''' with the current culture.
        ''' </summary>
        <DisplayName("FocalLength"), Category("Camera settings"), Description("Lens focal length (mm)")> Property FocalLength As Double
        ''' <summary>
        ''' String. A rational flash energy keeps its fraction text.
        ''' </summary>
        <DisplayName("FlashEnergy"), Category("Camera settings"), Description("Flash energy")> Property FlashEnergy As String
        <DisplayName("FocalPlaneXResolution"), Category(""), Description("Focal plane X resolution")> Property FocalPlaneXResolution As String
        <DisplayName("FocalPlaneYResolution"), Category(""), Description("Focal plane Y resolution")> Property FocalPlaneYResolution As String
        <DisplayName("ExposureIndex"), Category("Camera settings"), Description("Exposure index")> Property ExposureIndex As String
        ''' <summary>
        ''' Holds a number or none.
        ''' </summary>
        <DisplayName("DigitalZoomRatio"), Category("Camera settings"), Description("Digital zoom ratio")> Property DigitalZoomRatio As String
        ''' <summary>
        ''' GainControl is a short without its own case, so it holds the plain code number.
        ''' </summary>
        <DisplayName("GainControl"), Category("Camera settings"), Description("Gain control")> Property GainControl As String
        ' GPS ----------------------------------------------------------------------------------------
        <DisplayName("GPSLatitude"), Category("GPS - Camera Position"), Description("Latitude")> Property GPSLatitude As String
        ''' <summary>
        ''' Holds North latitude, South latitude or reserved. Only South latitude turns the decimal
        ''' value negative.
        ''' </summary>
        <DisplayName("GPSLatitudeRef"), Category("GPS - Camera Position"), Description("North or South Latitude")> Property GPSLatitudeRef As String
        ''' <summary>
        ''' Same format as GPSLatitude. GPSLongitudeDec parses it back.
        ''' </summary>
        <DisplayName("GPSLongitude"), Category("GPS - Camera Position"), Description("Longitude")> Property GPSLongitude As String
        ''' <summary>
        ''' Holds East longitude, West longitude or reserved.
        ''' </summary>
        <DisplayName("GPSLongitudeRef"), Category("GPS - Camera Position"), Description("East or West Longitude")> Property GPSLongitudeRef As String

        ''' <summary>
        ''' Holds text such as 123.4 meters.
        ''' </summary>
        <DisplayName("GPSAltitude"), Category("GPS - Camera Position"), Description("Altitude")> Property GPSAltitude As String
        ''' <summary>
        ''' Holds Sea level for 0. Other values keep their number as text.
        ''' </summary>
        <DisplayName("GPSAltitudeRef"), Category("GPS - Camera Position"), Description("Altitude reference")> Property GPSAltitudeRef As String

        ''' <summary>
        ''' Parsed again from the stored text on every read, negative for a south latitude.
        ''' Returns 0.0 when no latitude was found.
        ''' </summary>
        <DisplayName("GPSLatitudeDec"), Category("GPS - Camera Position"), Description("Latitude (decimal)")>
        Public ReadOnly Property GPSLatitudeDec As Double
            Get
                ' A GPSLatitudeRef of Nothing compares equal to an empty string, not to South
                ' latitude, so a missing reference keeps the value positive.
                Return If(GPSLatitudeRef = "South latitude", -1, 1) * convAngleToDecimal(GPSLatitude)
            End Get
        End Property

        ''' <summary>
        ''' Parsed again from the stored text on every read, negative for a west longitude.
        ''' Returns 0.0 when no longitude was found.
        ''' </summary>
        <DisplayName("GPSLongitudeDec"), Category("GPS - Camera Position"), Description("Longitude (decimal)")>
        Public ReadOnly Property GPSLongitudeDec As Double
            Get
                ' Example: 12° 30' 0" with West longitude gives -12.5.
                Return If(GPSLongitudeRef = "West longitude", -1, 1) * convAngleToDecimal(GPSLongitude)
            End Get
        End Property

        ''' <summary>
        ''' Each read runs the whole transform again, and any failure returns 0.0 with the error
        ''' text discarded. Reading both East and North runs two transforms.
        ''' </summary>
        <DisplayName("GPSLocalEast"), Category("GPS - Camera Position / local coordinate value after coord-transform."), Description("Local Coordinates East-value")>
        Public ReadOnly Property GPSLocalEast As Double
            Get
                ' Point3d is a structure, so the variable starts zeroed, and getProjectedInsPnt
                ' overwrites it.
                Dim mInsertPoint As Point3d
                ' The error text is collected but not returned by this property.
                Dim mErrStr As String = ""
                ' A True result with no matching transform category still returns the origin's X
                ' of 0.
                If getProjectedInsPnt(mInsertPoint, mErrStr) Then
                    ' X is taken as the east value of the transformed point.
                    Return mInsertPoint.X
                End If
                ' Failure and the absence of GPS references look the same to a caller: 0.0.
                Return 0.0
            End Get
        End Property

        ''' <summary>
        ''' Same as GPSLocalEast: a full transform on every read, and 0.0 on failure.
        ''' </summary>
        <DisplayName("GPSLocalNorth"), Category("GPS - Camera Position / local coordinate value after coord-transform."), Description("Local Coordinates North-value")>
        Public ReadOnly Property GPSLocalNorth As Double
            Get
                ' The point is recomputed independently of any GPSLocalEast read.
                Dim mInsertPoint As Point3d
                ' The error text is discarded here as well.
                Dim mErrStr As String = ""
                ' The same transform runs again, so East and North come from two separate calls.
                If getProjectedInsPnt(mInsertPoint, mErrStr) Then
                    ' Y is taken as the north value.
                    Return mInsertPoint.Y
                End If
                ' Both missing references and a failed transform give 0.0.
                Return 0.0
            End Get
        End Property

        ''' <summary>
        ''' The point is returned through RetPnt and the error text through RetErrStr. The Boolean
        ''' says whether the references were present and no attempted transform failed. When the
        ''' references are present but the category name starts with neither prefix, no transform
        ''' runs, the result is True and RetPnt stays at the origin.
        ''' </summary>
        Friend Function getProjectedInsPnt(ByRef RetPnt As Point3d, ByRef RetErrStr As String) As Boolean
            ' Starts at the origin so RetPnt holds a defined point even when no transform sets
            ' it.
            RetPnt = Point3d.Origin
            ' fCoords starts empty and is passed to the transform call. Point3d is built from
            ' whatever it then holds.
            Dim fCoords As Double() = {}
            ' RetVal stays True unless a transform reports failure or the references are missing.
            Dim RetVal As Boolean = True

            ' The Ref properties hold decoded text such as "North latitude" or "reserved".
            ' This test therefore only checks that both reference tags were present.
            If GPSLatitudeRef IsNot Nothing AndAlso GPSLatitudeRef.Trim.Length <> 0 AndAlso
               GPSLongitudeRef IsNot Nothing AndAlso GPSLongitudeRef.Trim.Length <> 0 Then

                ' The prefix of the category name selected on the shared form decides which
                ' transform runs. The two checks are independent: when both prefixes match,
                ' the second result replaces the first.
                If F_Main.mySharedFormObj.ProjSysCategoryName.StartsWith(TORTERIO_ProjTransform_Map3D.ProjTransform.ModuleNamePrefix) Then
                    ' GPSLatitudeDec and GPSLongitudeDec each parse their text again on this call.
                    ' The latitude goes first and the longitude second, together with the category
                    ' and system names read from the shared form object.
                    If TORTERIO_ProjTransform_Map3D.ProjTransform.transformPtFromLL(GPSLatitudeDec,
                                                                               GPSLongitudeDec,
                                                                               F_Main.mySharedFormObj.ProjSysCategoryName,
                                                                               F_Main.mySharedFormObj.ProjSysName,
                                                                               fCoords) Then
                        ' Point3d reads fCoords as X, Y, Z.
                        RetPnt = New Point3d(fCoords)
                    Else
                        ' Only the system name is included in the message. The category name is
                        ' not.
                        RetErrStr = "Error transforming Coordinates to ProjectionSystem '" &
                                         F_Main.mySharedFormObj.ProjSysName & "'!"
                        ' RetPnt keeps the origin after a failure, because it is only assigned on
                        ' success.
                        RetVal = False
                    End If
                End If

                ' This test reads the category name again, so a value changed in between would be
                ' seen here.
                If F_Main.mySharedFormObj.ProjSysCategoryName.StartsWith(TORTERIO_ProjTransform_V3.ProjTransform.ModuleNamePrefix) Then
                    If TORTERIO_ProjTransform_V3.ProjTransform.transformPtFromLL(GPSLatitudeDec,
                                                                             GPSLongitudeDec,
                                                                             F_Main.mySharedFormObj.ProjSysCategoryName,
                                                                             F_Main.mySharedFormObj.ProjSysName,
                                                                             fCoords) Then
                        ' The result replaces any point set by the other branch.
                        RetPnt = New Point3d(fCoords)
                        ' A NaN height is replaced by 0.0 so the point has a finite Z. The
                        ' other branch keeps Z exactly as returned.
                        If Double.IsNaN(RetPnt.Z) Then
                            ' X and Y are kept, and only Z is replaced.
                            RetPnt = New Point3d(RetPnt.X, RetPnt.Y, 0.0)
                        End If
                    Else
                        ' Same message as the other branch, so the text does not say which
                        ' transform failed.
                        RetErrStr = "Error transforming Coordinates to ProjectionSystem '" &
                                         F_Main.mySharedFormObj.ProjSysName & "'!"
                        ' A failure here overrides a success from the other branch.
                        RetVal = False
                    End If
                End If
            Else
                ' RetErrStr is left unchanged in this case, so a caller gets False without a
                ' message.
                RetVal = False
            End If

            ' RetPnt and RetErrStr are already set through ByRef by this point.
            Return RetVal

        End Function

        ''' <summary>
        ''' Turns text such as 43° 20' 12,89" into decimal degrees: 43 + 20/60 + 12.89/3600 =
        ''' 43.336914. Missing parts count as zero, and Nothing or blank text gives 0.0.
        ''' </summary>
        Private Function convAngleToDecimal(ByVal AngStr As String) As Double
            ' The default 0.0 is returned for Nothing or blank text.
            Dim RetVal As Double = 0.0

            If AngStr IsNot Nothing AndAlso AngStr.Trim.Length > 0 Then '43° 20' 12,89" N
                ' The copy is consumed from the left. AngStr itself is kept for the sign check.
                Dim mAngStr As String = AngStr
                ' Three slots are used, for degrees, minutes and seconds. A slot left empty counts
                ' as 0.
                Dim mSplitChars() As String = {"", "", ""}
                ' Each pass takes the next run of digits. Text with only two numbers leaves the
                ' seconds slot empty.
                For fCount As Integer = 0 To 2
                    ' Skips everything that is not a digit, such as the degree sign, quote
                    ' marks, spaces and a leading minus.
                    Do While mAngStr.Length > 0 AndAlso ("0123456789".Contains(Left(mAngStr, 1)) = False)
                        ' Mid from position 2 drops the first character.
                        mAngStr = Mid(mAngStr, 2) ' remove other characters
                    Loop
                    ' Collects one number, taking both point and comma so a culture-formatted
                    ' value stays whole.
                    Do While mAngStr.Length > 0 AndAlso ("0123456789.,".Contains(Left(mAngStr, 1)) = True)
                        ' A number ends at the first character that is neither a digit nor a
                        ' separator, such as the degree sign.
                        mSplitChars(fCount) &= Left(mAngStr, 1)
                        mAngStr = Mid(mAngStr, 2)
                    Loop
                Next

                ' Val accepts only a point as decimal separator, so the commas that
                ' culture-formatted degrees, minutes and seconds may carry are replaced first.
                RetVal = Val(mSplitChars(0).Replace(",", ".")) +
                    Val(mSplitChars(1).Replace(",", ".")) * 1.0 / 60.0 +
                    Val(mSplitChars(2).Replace(",", ".")) * 1.0 / 3600.0

                ' The sign comes only from a leading minus in AngStr, because the digit scan
                ' above skips the minus.
                If Left(AngStr.Trim, 1) = "-" Then
                    ' Example: -12° 30' 0" gives 12.5, which becomes -12.5.
                    RetVal = -RetVal
                End If
            End If

            ' GPSLatitudeDec and GPSLongitudeDec then apply the reference sign to this value.
            Return RetVal

        End Function

        ''' <summary>
        ''' Holds text such as 9:05:03.
        ''' </summary>
        <DisplayName("GPSTimeStamp"), Category("GPS - div"), Description("GPS time (atomic clock)")> Property GPSTimeStamp As String
        ''' <summary>
        ''' Holds the plain DOP number as text.
        ''' </summary>
        <DisplayName("GPSDOP"), Category("GPS - div"), Description("Measurement precision")> Property GPSDOP As String
        <DisplayName("GPSSpeed"), Category("GPS - div"), Description("Speed of GPS receiver")> Property GPSSpeed As String
        <DisplayName("GPSTrack"), Category("GPS - div"), Description("Direction of movement")> Property GPSTrack As String
        'GPS -------------------------------------------------------------------------------------------------------------------
        <DisplayName("GPSDestLatitude"), Category("GPS - Camera Destination"), Description("Latitude of destination")> Property GPSDestLatitude As String
        ''' <summary>
        ''' Holds the same degree text as GPSLongitude, but for the destination.
        ''' </summary>
        <DisplayName("GPSDestLongitude"), Category("GPS - Camera Destination"), Description("Longitude of destination")> Property GPSDestLongitude As String
        <DisplayName("GPSDestBearing"), Category("GPS - Camera Destination"), Description("Bearing of destination")> Property GPSDestBearing As String
        ''' <summary>
        ''' Double. It receives the plain number, converted in the current culture.
        ''' </summary>
        <DisplayName("GPSDestDistance"), Category("GPS - Camera Destination"), Description("Distance to destination")> Property GPSDestDistance As Double
        <DisplayName("GPSSatellites"), Category("GPS - div"), Description("GPS satellites used for measurement")> Property GPSSatellites As String
        <DisplayName("GPSStatus"), Category("GPS - div"), Description("GPS receiver status")> Property GPSStatus As String
        ''' <summary>
        ''' Holds the decoded measurement mode text, or reserved.
        ''' </summary>
        <DisplayName("GPSMeasureMode"), Category("GPS - Quality"), Description("GPS measurement mode")> Property GPSMeasureMode As String
        ''' <summary>
        ''' Holds Kilometers per hour, Miles per hour, Knots or reserved.
        ''' </summary>
        <DisplayName("GPSSpeedRef"), Category("GPS - div"), Description("Speed unit")> Property GPSSpeedRef As String
        <DisplayName("GPSTrackRef"), Category("GPS - div"), Description("Reference for direction of movement")> Property GPSTrackRef As String
        ''' <summary>
        ''' Holds the plain number as text.
        ''' </summary>
        <DisplayName("GPSImgDirection"), Category("GPS - Camera Destination"), Description("Direction of image")> Property GPSImgDirection As String
        <DisplayName("GPSImgDirectionRef"), Category("GPS - Camera Destination"), Description("Reference for direction of image")> Property GPSImgDirectionRef As String
        ''' <summary>
        ''' Holds the ASCII text as read, with null padding removed.
        ''' </summary>
        <DisplayName("GPSMapDatum"), Category("GPS - Camera Position"), Description("Geodetic survey data used")> Property GPSMapDatum As String
        <DisplayName("GPSDestLatitudeRef"), Category("GPS - Camera Destination"), Description("Reference for latitude of destination")> Property GPSDestLatitudeRef As String
        <DisplayName("GPSDestLongitudeRef"), Category("GPS - Camera Destination"), Description("Reference for longitude of destination")> Property GPSDestLongitudeRef As String
        <DisplayName("GPSDestBearingRef"), Category("GPS - Camera Destination"), Description("Reference for bearing of destination")> Property GPSDestBearingRef As String
        <DisplayName("GPSDestDistanceRef"), Category("GPS - Camera Destination"), Description("Reference for distance to destination")> Property GPSDestDistanceRef As String
        <DisplayName("GPSProcessingMethod"), Category("GPS - Quality"), Description("Name of GPS processing method")> Property GPSProcessingMethod As String
        <DisplayName("GPSAreaInformation"), Category("GPS - div"), Description("Name of GPS area")> Property GPSAreaInformation As String
        ''' <summary>
        ''' Holds the ASCII date text as read. toDate is not applied to it.
        ''' </summary>
        <DisplayName("GPSDateStamp"), Category("GPS - div"), Description("GPS date")> Property GPSDateStamp As String
        ''' <summary>
        ''' Holds text such as Version 2.2.
        ''' </summary>
        <DisplayName("GPSVersionID"), Category("GPS - div"), Description("GPS tag version")> Property GPSVersionID As String
        ''' <summary>
        ''' Holds the decoded differential text.
        ''' </summary>
        <DisplayName("GPSDifferential"), Category("GPS - div"), Description("GPS differential correction")> Property GPSDifferential As String
        <DisplayName("ImageDescription"), Category(""), Description("Image title")> Property ImageDescription As String
        ''' <summary>
        ''' Holds the ASCII text with null padding trimmed.
        ''' </summary>
        <DisplayName("Make"), Category(""), Description("Image input equipment manufacturer")> Property Make As String
        <DisplayName("Model"), Category(""), Description("Image input equipment model")> Property Model As String
        <DisplayName("Software"), Category(""), Description("Software used")> Property Software As String
        <DisplayName("Artist"), Category(""), Description("Person who created the image")> Property Artist As String
        <DisplayName("Copyright"), Category(""), Description("Copyright holder")> Property Copyright As String
        ''' <summary>
        ''' Holds the ASCII file name as read from the tag.
        ''' </summary>
        <DisplayName("RelatedSoundFile"), Category(""), Description("Related audio file")> Property RelatedSoundFile As String
        ' DateTime ----------------------------------------------------------------------------------------------------------
        <DisplayName("DateTime"), Category("Date/Time"), Description("File change date and time")> Property DateTime As String
        ''' <summary>
        ''' This read-only property is not in the tag table, so reflection never writes it. It is
        ''' computed from DateTime on each read.
        ''' </summary>
        <DisplayName("DateTime_DATE"), Category("Date/Time"), Description("GPS time (atomic clock)")>
        Public ReadOnly Property DateTime_DATE As String
            Get
                ' Only the date part of DateTime, as produced by toDate.
                Return toDate(DateTime)
            End Get
        End Property
        ''' <summary>
        ''' Stored as read. Unlike DateTime, it has no date-only companion.
        ''' </summary>
        <DisplayName("DateTimeOriginal"), Category("Date/Time"), Description("Date and time of original data generation")> Property DateTimeOriginal As String
        ''' <summary>
        ''' Stored as read, like DateTimeOriginal.
        ''' </summary>
        <DisplayName("DateTimeDigitized"), Category("Date/Time"), Description("Date and time of digital data generation")> Property DateTimeDigitized As String
        ''' <summary>
        ''' Subsecond text converts into Integer, so leading zeros are lost: 045 becomes 45.
        ''' </summary>
        <DisplayName("SubSecTime"), Category("Date/Time"), Description("DateTime subseconds")> Property SubSecTime As Integer
        ''' <summary>
        ''' Integer. Text that is not a plain integer leaves it at 0.
        ''' </summary>
        <DisplayName("SubSecTimeOriginal"), Category("Date/Time"), Description("DateTimeOriginal subseconds")> Property SubSecTimeOriginal As Integer
        ''' <summary>
        ''' Same conversion as SubSecTime.
        ''' </summary>
        <DisplayName("SubSecTimeDigitized"), Category("Date/Time"), Description("DateTimeDigitized subseconds")> Property SubSecTimeDigitized As Integer
        ' AdditionalInfo  ----------------------------------------------------------------------------------------------------------

        <DisplayName("ImageUniqueID"), Category(""), Description("Unique image ID")> Property ImageUniqueID As String
        ''' <summary>
        ''' Holds the ASCII text as read.
        ''' </summary>
        <DisplayName("SpectralSensitivity"), Category(""), Description("Spectral sensitivity")> Property SpectralSensitivity As String
        ''' <summary>
        ''' Holds a dash when the tag arrives as undefined bytes.
        ''' </summary>
        <DisplayName("OECF"), Category(""), Description("Optoelectric conversion factor")> Property OECF As String
        ''' <summary>
        ''' Holds a dash when the tag arrives as undefined bytes.
        ''' </summary>
        <DisplayName("SpatialFrequencyResponse"), Category(""), Description("Spatial frequency response")> Property SpatialFrequencyResponse As String
        ''' <summary>
        ''' Holds DSC or reserved.
        ''' </summary>
        <DisplayName("FileSource"), Category(""), Description("File source")> Property FileSource As String
        ''' <summary>
        ''' Holds A directly photographed image or reserved.
        ''' </summary>
        <DisplayName("SceneType"), Category(""), Description("Scene type")> Property SceneType As String
        ''' <summary>
        ''' Holds a dash when the tag arrives as undefined bytes.
        ''' </summary>
        <DisplayName("CFAPattern"), Category(""), Description("CFA pattern")> Property CFAPattern As String
        <DisplayName("DeviceSettingDescription"), Category(""), Description("Device settings description")> Property DeviceSettingDescription As String
        ''' <summary>
        ''' Holds the four version characters.
        ''' </summary>
        <DisplayName("ExifVersion"), Category(""), Description("Exif version")> Property ExifVersion As String
        ''' <summary>
        ''' Holds Flashpix Format Version 1.0 or reserved.
        ''' </summary>
        <DisplayName("FlashpixVersion"), Category(""), Description("Supported Flashpix version")> Property FlashpixVersion As String
        ''' <summary>
        ''' Holds component letters such as YCbCr or RGB.
        ''' </summary>
        <DisplayName("ComponentsConfiguration"), Category(""), Description("Meaning of each component")> Property ComponentsConfiguration As String
        ''' <summary>
        ''' Holds the raw bytes decoded as ASCII.
        ''' </summary>
        <DisplayName("MakerNote"), Category(""), Description("Manufacturer notes")> Property MakerNote As String
        ''' <summary>
        ''' Holds the whole byte array decoded as ASCII, with null padding trimmed from both ends.
        ''' </summary>
        <DisplayName("UserComment"), Category(""), Description("User comments")> Property UserComment As String

    End Class


End Class
