' Holds the pipe-network part choices (structure, pipe, null-structure and break-pipe families and
' sizes, cover, slope, naming defaults and pipe-rule settings) and keeps them in the drawing's
' "Civil Essentials" dictionary under two keys. Construction loads them: with no stored record,
' defaults are set and a dialog may collect the families and sizes; otherwise ConvertStoredValues
' reads the positional list that SaveValues writes, then reads the should-add-structure flag from
' its own key, so that key wins. The size-lookup functions search the cached parts lists, fill a
' family's sizes on demand, and return an exact, nearest or next-larger size. Option Compare Text
' makes every = string comparison here case-insensitive.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Public Class PipeNetworkPartValues

    ''' <summary>
    ''' Key of the main positional record; SaveValues writes it and LoadStoredData reads it.
    ''' </summary>
    Public Const PipeNetworkPartValuesKey As String = "PipeNetworkPartValuesKey"
    ''' <summary>
    ''' Key of a one-entry record holding only ShouldAddStructure, so the flag is read and written
    ''' apart from the main record.
    ''' </summary>
    Public Const PipeNetworkShouldAddStructureKey As String = "PipeNetworkShouldAddStructureKey"
    Public Property StructureFamilyId As ObjectId
    Public Property StructureSizeId As ObjectId
    Public Property StructureNullFamilyId As ObjectId
    Public Property StructureNullSizeId As ObjectId
    Public Property PipeFamilyId As ObjectId
    Public Property PipeSizeId As ObjectId
    Public Property StructureBreakPipeFamilyId As ObjectId
    Public Property StructureBreakPipeSizeId As ObjectId
    Public Property Cover As Double
    Public Property ShouldAddToProfile As Boolean
    ''' <summary>
    ''' Cached parts lists; each lookup function loads them from the active document when this is
    ''' Nothing.
    ''' </summary>
    Public Property PartListItems As List(Of PartsListItem)
    Public Property ShouldAddStructure As Boolean
    Public Property MinimumPipeSlope As Double
    Public Property StructureNameDefault As String
    Public Property StructureBreakPipeNameDefault As String
    Public Property DefaultSurfaceName As String

    Public Property DistanceAboveExistingPipe As Double
    Public Property DistanceAboveExistingTakenTo As String
    Public Property DistanceAboveExistingTakenFrom As String
    ''' <summary>
    ''' Inner diameter for round sizes, inner height otherwise, divided by 1000 in metric drawings,
    ''' so a size value of 300 becomes 0.3.
    ''' </summary>
    Public Property PipeInnerDiameterOrHeight As Double
    Public Property PrioritySlopeOrDistance As String
    Public Property ShouldApplyPipeRules As Boolean

    ''' <summary>
    ''' Loads stored values and shows the part dialog when the drawing has no stored record.
    ''' </summary>
    Public Sub New()
        LoadStoredData(True)
    End Sub

    ''' <summary>
    ''' Reads only the should-add-structure flag and the null structure family and size, which are
    ''' found from an empty parts list; every other property keeps its type default.
    ''' </summary>
    Public Sub New(getNullInformation As Boolean)

        Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        GetShouldAddStructureVariableValue()

        PartListItems = New List(Of PartsListItem)
        doc.GetNullStructureObjectIdInfo(PartListItems, StructureNullFamilyId, StructureNullSizeId)
    End Sub

    ''' <summary>
    ''' Loads stored values like the default constructor but never shows the dialog, so with no
    ''' stored record only the defaults are set.
    ''' </summary>
    Public Sub New(ByRef catchBasinFrm As frmCatchBasin)
        LoadStoredData(False)
    End Sub

    ''' <summary>
    ''' Sets defaults or stored values; the dialog is shown only when nothing is stored and
    ''' shouldShowFormIfNotFound is True.
    ''' </summary>
    Private Sub LoadStoredData(ByVal shouldShowFormIfNotFound As Boolean)

        Dim rb As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", PipeNetworkPartValuesKey)
        Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        Dim conversionFactor As Double = 1

        If doc.IsMetricDrawing Then
            conversionFactor = 1000
        End If

        ' Loaded before either branch, so the dialog and GetNullStructureObjectIdInfo both receive
        ' the full parts lists.
        PartListItems = doc.GetPartsLists()

        If rb Is Nothing Then

            ' Defaults used only when the drawing holds no stored record.
            Cover = 2
            MinimumPipeSlope = 0.02
            StructureNameDefault = doc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsPipeNetwork)().NameFormat.Structure.Value
            ' Replaces the first two characters of the structure name format with "CB", so
            ' "XY-(N)" becomes "CB-(N)"; formats of two characters or fewer stay unchanged.
            If StructureNameDefault.Length > 2 Then
                StructureNameDefault = "CB" & StructureNameDefault.Substring(2)
            End If
            ' The break-pipe structure name keeps the unmodified name format.
            StructureBreakPipeNameDefault = doc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsPipeNetwork)().NameFormat.Structure.Value

            doc.GetNullStructureObjectIdInfo(PartListItems, StructureNullFamilyId, StructureNullSizeId)
            ShouldAddStructure = True

            If shouldShowFormIfNotFound Then
                Dim newfrm As New frmNetworkPartValues(PartListItems)

                If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(newfrm) = Windows.Forms.DialogResult.OK Then
                    StructureFamilyId = newfrm.StructureFamilyId
                    ' Break-pipe structures start with the same family and size chosen for
                    ' ordinary structures.
                    StructureBreakPipeFamilyId = StructureFamilyId
                    StructureSizeId = newfrm.StructureSizeId
                    StructureBreakPipeSizeId = StructureSizeId
                    PipeFamilyId = newfrm.PipeFamilyId
                    PipeSizeId = newfrm.PipeSizeId
                    ' Needs a selected size in the pipe size combo box whenever the dialog returns
                    ' OK.
                    Dim s As PartSizeItem = CType(newfrm.ComboBoxPipePartSize.SelectedItem, PartSizeItem)
                    PipeInnerDiameterOrHeight = If(s.IsRoundPipeOrStructure, s.InnerDia, s.Height) / conversionFactor
                    ShouldAddStructure = Not newfrm.CheckBoxDontAddStructure.Checked
                Else
                    ' On cancel StructureFamilyId is set to ObjectId.Null and the other ids keep
                    ' their defaults; nothing is saved here.
                    StructureFamilyId = ObjectId.Null
                End If
                ' The form is disposed whether or not the dialog returned OK.
                newfrm.Dispose()

            End If
        Else
            Dim passedValues As List(Of TypedValue) = rb.AsArray.ToList

            ConvertStoredValues(passedValues)
        End If
    End Sub

    ''' <summary>
    ''' Reads the record by position; Count checks allow shorter records. Indexes 0-3 are required
    ''' ids, 4-5 cover and profile flag, 6 surface name, 7-10 slope, name and null ids, 11-18
    ''' distance and break-pipe values, 19 the pipe-rules flag. A 7-entry record sets Cover,
    ''' ShouldAddToProfile and DefaultSurfaceName, and uses defaults for the rest.
    ''' </summary>
    Public Sub ConvertStoredValues(ByRef passedValues As List(Of TypedValue))
        Dim doc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim conversionFactor As Double = 1

        If doc.IsMetricDrawing Then
            conversionFactor = 1000
        End If

        Dim PartSize As PartSize

        ' The first four entries must be present; a shorter list throws here.
        StructureFamilyId = passedValues(0).Value
        StructureSizeId = passedValues(1).Value
        PipeFamilyId = passedValues(2).Value
        PipeSizeId = passedValues(3).Value
        ' ObjectId.GetObject needs an active transaction on the drawing's database.
        PartSize = PipeSizeId.GetObject(OpenMode.ForRead)
        ' A size without an inner diameter is not round and gives its inner height.
        Try
            PipeInnerDiameterOrHeight = CDbl(PartSize.SizeDataRecord.GetDataFieldBy(Autodesk.Civil.DatabaseServices.PartContextType.PipeInnerDiameter).Value) / conversionFactor
        Catch
            PipeInnerDiameterOrHeight = CDbl(PartSize.SizeDataRecord.GetDataFieldBy(Autodesk.Civil.DatabaseServices.PartContextType.PipeInnerHeight).Value) / conversionFactor
        End Try

        ' A Count above 4 is taken to mean index 5 also exists.
        If passedValues.Count > 4 Then
            Cover = passedValues(4).Value
            ' SaveValues writes Boolean.ToString ("True" or "False"), so the upper-cased text is
            ' compared with "TRUE".
            ShouldAddToProfile = CStr(passedValues(5).Value).ToUpper = "TRUE"
        End If

        If passedValues.Count > 6 Then
            DefaultSurfaceName = passedValues(6).Value
        End If

        ' Reads four entries at once, so a record with more than 8 entries must have at least 11.
        If passedValues.Count > 7 Then
            MinimumPipeSlope = passedValues(7).Value
            StructureNameDefault = passedValues(8).Value
            StructureNullFamilyId = passedValues(9).Value
            StructureNullSizeId = passedValues(10).Value
        Else
            MinimumPipeSlope = 0.02
            StructureNameDefault = doc.Settings.GetSettings(Of Autodesk.Civil.Settings.SettingsPipeNetwork)().NameFormat.Structure.Value
            ' Guards calls made before any parts list has been loaded;
            ' GetNullStructureObjectIdInfo is then given an empty list.
            If PartListItems Is Nothing Then
                PartListItems = New List(Of PartsListItem)
            End If
            doc.GetNullStructureObjectIdInfo(PartListItems, StructureNullFamilyId, StructureNullSizeId)
        End If

        ' When present, index 14 replaces the diameter just computed from the pipe size record.
        If passedValues.Count > 11 Then
            DistanceAboveExistingPipe = passedValues(11).Value
            DistanceAboveExistingTakenTo = passedValues(12).Value
            DistanceAboveExistingTakenFrom = passedValues(13).Value
            PipeInnerDiameterOrHeight = passedValues(14).Value
            PrioritySlopeOrDistance = passedValues(15).Value
            StructureBreakPipeNameDefault = passedValues(16).Value
            StructureBreakPipeFamilyId = passedValues(17).Value
            StructureBreakPipeSizeId = passedValues(18).Value
        Else
            ' Defaults for shorter records; DistanceAboveExistingTakenTo is left as it was.
            DistanceAboveExistingPipe = 0.0#
            DistanceAboveExistingTakenFrom = "Center"
            PrioritySlopeOrDistance = "slope"
            ' Break-pipe values mirror the structure values already set above.
            StructureBreakPipeNameDefault = StructureNameDefault
            StructureBreakPipeFamilyId = StructureFamilyId
            StructureBreakPipeSizeId = StructureSizeId
        End If

        ' ShouldApplyPipeRules stays False when the record has 19 or fewer entries.
        If passedValues.Count > 19 Then
            ShouldApplyPipeRules = CStr(passedValues(19).Value).ToUpper = "TRUE"
        End If

        ' Read last so the separately stored flag overrides any value set earlier.
        GetShouldAddStructureVariableValue()

    End Sub

    ''' <summary>
    ''' Sets the flag from its own key; a missing record gives True, and the text is compared
    ''' lower-cased with "true".
    ''' </summary>
    Private Sub GetShouldAddStructureVariableValue()
        Dim rb2 As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", PipeNetworkShouldAddStructureKey)
        If rb2 IsNot Nothing Then
            Dim passedValues As List(Of TypedValue) = rb2.AsArray.ToList

            ShouldAddStructure = passedValues(0).Value.ToString.ToLower = "true"

        Else
            ShouldAddStructure = True
        End If
    End Sub

    ''' <summary>
    ''' Scans every pipe family whose id equals partFamilyObjId across all parts lists; an
    ''' approximate match returns at once, otherwise it keeps the largest smaller and smallest
    ''' larger size. With sizes 300, 375 and 450 and innerDia 400, "CLOSE" returns 375 (25 away
    ''' against 50); any other mode returns 450, since 375 is not within 400/1000 = 0.4. With no
    ''' sizes both ids stay ObjectId.Null, which is returned.
    ''' </summary>
    Public Function GetPartSizeIdByInnerDiameter(partFamilyObjId As ObjectId, innerDia As Double, ClosestOrLarger As String) As ObjectId

        ' Sentinels so that the first smaller or larger size always replaces them.
        Dim beforeDiam As Double = Double.MinValue
        Dim afterDiam As Double = Double.MaxValue
        Dim beforeDiamID As ObjectId, afterDiamID As ObjectId

        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - starting " & partFamilyObjId.ToString & " innerdia:" & innerDia.ToString & " closestorlarger:" & ClosestOrLarger.ToString)

        If PartListItems Is Nothing Then
            Dim Doc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
            PartListItems = Doc.GetPartsLists
        End If

        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - partListItems Count:" & PartListItems.Count.ToString)
        For Each partListItem As PartsListItem In PartListItems

            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - partListItem " & partListItem.Name & " " & partListItem.ToString)
            For Each family As PartFamilyItem In partListItem.PipeList
                If family.ObjId = partFamilyObjId Then
                    DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -     family.ObjID:" & family.ObjId.ToString & " = My.objid:" & partFamilyObjId.ToString)
                    DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -     family:" & family.Name & " " & family.ToString & " Count of Sizes:" & family.Sizes.Count.ToString)
                    ' A family's sizes are loaded only on first use and then stay in the cached
                    ' list.
                    If family.Sizes.Count = 0 Then
                        GetPipePartSizes(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument, partFamilyObjId, family)
                        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -     retrieved sizess:" & family.Sizes.Count.ToString)
                    End If

                    For Each size As PartSizeItem In family.Sizes
                        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -         size " & size.Name & " " & size.InnerDia.ToString & " (" & innerDia.ToString & ") ")
                        If innerDia.ApproximatelyEquals(size.InnerDia) Then
                            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - ending. FOUND MATCHING SIZE")
                            Return size.ObjId
                        Else
                            ' Size diameters are compared unscaled here, unlike the structure
                            ' lookup.
                            If size.InnerDia < innerDia And size.InnerDia > beforeDiam Then
                                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -         marked as size before")
                                beforeDiam = size.InnerDia
                                beforeDiamID = size.ObjId
                            End If
                            If size.InnerDia > innerDia And size.InnerDia < afterDiam Then
                                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -         marked as size after")
                                afterDiam = size.InnerDia
                                afterDiamID = size.ObjId
                            End If

                        End If
                    Next
                End If
            Next

        Next

        ' "CLOSE" in any case picks the nearer neighbour; a tie goes to the larger size.
        If ClosestOrLarger.ToUpper = "CLOSE" Then
            If beforeDiamID = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing AFTER Diameter. Diameter BEFORE is null ObjectID. ")
                Return afterDiamID
            ElseIf afterDiamID = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending.  Returing AFTER Diameter. Diameter AFTER is null ObjectID.")
                Return beforeDiamID

            ElseIf Math.Abs(beforeDiam - innerDia) < Math.Abs(afterDiam - innerDia) Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing BEFORE Diameter.   Before - Diam - After : " & beforeDiam.ToString & " - " & innerDia.ToString & " - " & afterDiam.ToString)
                Return beforeDiamID
            Else
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing AFTER Diameter.   Before - Diam - After : " & beforeDiam.ToString & " - " & innerDia.ToString & " - " & afterDiam.ToString)
                Return afterDiamID
            End If

        Else
            ' When only one neighbour exists it is returned in either mode, even if it is the
            ' smaller one.
            If beforeDiamID = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - ending.  Returing AFTER Diameter. Diameter BEFORE is null ObjectID. ")
                Return afterDiamID
            ElseIf afterDiamID = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending.  Returing AFTER Diameter. Diameter AFTER is null ObjectID.")
                Return beforeDiamID
            ElseIf Math.Abs(beforeDiam - innerDia) < innerDia / 1000 Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -  ending. Returing BEFORE Diameter.   Before - Diam - After : " & beforeDiam.ToString & " - " & innerDia.ToString & " - " & afterDiam.ToString)
                Return beforeDiamID
            Else
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing AFTER Diameter.   Before - Diam - After : " & beforeDiam.ToString & " - " & innerDia.ToString & " - " & afterDiam.ToString)
                Return afterDiamID
            End If
        End If

    End Function

    ''' <summary>
    ''' Matches pipe families by name across all parts lists and returns the first size whose inner
    ''' width and height both approximately match; otherwise each family's best candidate is
    ''' collected and FindPartSizeItem chooses among them. Returns Nothing when no candidate is
    ''' found.
    ''' </summary>
    Public Function GetPartSizeIdByInnerDiameterAndInnerWidth(partFamilyObjId As ObjectId, innerHeight As Double, innerWidth As Double, useClosest As Boolean) As PartSizeItem

        Dim j As New List(Of PartSizeItem)

        If PartListItems Is Nothing Then
            Dim Doc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
            PartListItems = Doc.GetPartsLists
        End If

        ' Opens the family through GetObject, so an active transaction is needed.
        Dim partname As String = TryCast(partFamilyObjId.GetObject(OpenMode.ForRead), PartFamily).Name

        For Each partListItem As PartsListItem In PartListItems
            For Each family As PartFamilyItem In partListItem.PipeList
                If family.Name = partname Then
                    If family.Sizes.Count = 0 Then
                        GetPipePartSizes(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument, family.ObjId, family)
                    End If

                    Dim pipsize = family.Sizes.Where(Function(s) s.InnerWidth.ApproximatelyEquals(innerWidth) And s.Height.ApproximatelyEquals(innerHeight)).Select(Function(s) s).FirstOrDefault()

                    If Not pipsize Is Nothing Then
                        Return pipsize
                    Else
                        ' Best candidate for this family; kept for the final choice across
                        ' families.
                        Dim sz As PartSizeItem = FindPartSizeItem(family.Sizes, useClosest, innerHeight, innerWidth)

                        If Not sz Is Nothing Then
                            j.Add(sz)
                        End If
                    End If

                End If
            Next
        Next

        ' Second pass: the same rules choose among the winners of every matching family.
        Dim sizeItm As PartSizeItem = FindPartSizeItem(j, useClosest, innerHeight, innerWidth)

        If Not sizeItm Is Nothing Then
            Return sizeItm
        End If

        Return Nothing

    End Function
    ''' <summary>
    ''' Height is matched first and width second, using exact = comparisons. With sizes h600/w900,
    ''' h600/w1200 and h750/w900 and a request of h650/w1000, closest mode finds no height 650,
    ''' takes the nearest height at or above it (750) and returns h750/w900. The other mode also
    ''' settles on height 750 but needs a width of at least 1000, so it returns Nothing.
    ''' </summary>
    Private Function FindPartSizeItem(ByRef prtSizeItems As List(Of PartSizeItem), useClosest As Boolean, innerHeight As Double, innerWidth As Double) As PartSizeItem

        If useClosest Then
            ' Look for matching height first, then less than height then greater
            Dim wd As PartSizeItem = prtSizeItems.Where(Function(n) n.Height = innerHeight).OrderBy(Function(n) Math.Abs(n.InnerWidth - innerWidth)).FirstOrDefault()
            If Not wd Is Nothing Then
                Return wd
            End If

            ' Look for matching outer height first, then less than height then greater.  Go thru each and get the height
            Dim wdth As PartSizeItem = prtSizeItems.Where(Function(n) n.Height >= innerHeight).OrderBy(Function(n) Math.Abs(n.Height - innerHeight)).FirstOrDefault()

            ' When every height is below the request, the nearest height overall is used instead.
            If wdth Is Nothing Then
                wdth = prtSizeItems.OrderBy(Function(n) Math.Abs(n.Height - innerHeight)).FirstOrDefault()
                If wdth Is Nothing Then
                    Return Nothing
                End If
            End If
            Dim ht As Double = wdth.Height

            ' Among sizes of the chosen height, the width nearest the request wins, whether
            ' narrower or wider.
            Dim closeItem As PartSizeItem = prtSizeItems.Where(Function(n) n.Height = ht).OrderBy(Function(n) Math.Abs(n.InnerWidth - innerWidth)).FirstOrDefault()

            If Not closeItem Is Nothing Then
                Return closeItem
            Else
                Return Nothing
            End If
        Else
            ' Look for matching outer height first, then less then height then greater. match diameter.  Go thru each and get the height

            Dim matchSize As PartSizeItem = prtSizeItems.Where(Function(n) n.Height = innerHeight And n.InnerWidth >= innerWidth).OrderBy(Function(n) Math.Abs(n.InnerWidth - innerWidth)).FirstOrDefault()

            If Not matchSize Is Nothing Then
                Return matchSize
            End If

            Dim height As PartSizeItem = prtSizeItems.Where(Function(n) n.Height >= innerHeight).OrderBy(Function(n) Math.Abs(n.Height - innerHeight)).FirstOrDefault()

            If height Is Nothing Then
                ' When every height is below the request, the nearest height overall is used.
                height = prtSizeItems.OrderBy(Function(n) Math.Abs(n.Height - innerHeight)).FirstOrDefault()
                If height Is Nothing Then
                    Return Nothing
                End If
            End If

            Dim ht As Double = height.Height

            ' Nothing is returned when the chosen height has no size wide enough.
            Dim closeItem As PartSizeItem = prtSizeItems.Where(Function(n) n.Height = ht).Where(Function(n) n.InnerWidth >= innerWidth).OrderBy(Function(n) Math.Abs(n.InnerWidth - innerWidth)).FirstOrDefault()

            If Not closeItem Is Nothing Then
                Return closeItem
            Else
                Return Nothing
            End If

        End If
    End Function

    ''' <summary>
    ''' Uses the same selection rules as GetPartSizeIdByInnerDiameter but searches structure
    ''' families and divides each size diameter by 1000 in metric drawings before comparing, so
    ''' innerDia is given in the scaled unit: 1200 becomes 1.2.
    ''' </summary>
    Public Function GetStructurePartSizeIdByInnerDiameter(partFamilyObjId As ObjectId, innerDia As Double, ClosestOrLarger As String) As ObjectId

        Dim beforeDiam As Double = Double.MinValue
        Dim afterDiam As Double = Double.MaxValue
        Dim beforeDiamID As ObjectId, afterDiamID As ObjectId

        Dim Doc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

        If PartListItems Is Nothing Then
            PartListItems = Doc.GetPartsLists
        End If

        Dim conversionFactor As Double = 1

        If Doc.IsMetricDrawing Then
            conversionFactor = 1000
        End If

        For Each partListItem As PartsListItem In PartListItems
            For Each family As PartFamilyItem In partListItem.StructureList
                If family.ObjId = partFamilyObjId Then
                    If family.Sizes.Count = 0 Then
                        ' Structure sizes are loaded on first use, like pipe sizes.
                        GetStructurePartSizes(Doc, partFamilyObjId, family)
                    End If

                    For Each size As PartSizeItem In family.Sizes
                        If innerDia.ApproximatelyEquals(size.InnerDia / conversionFactor) Then
                            Return size.ObjId
                        Else
                            If (size.InnerDia / conversionFactor) < innerDia And (size.InnerDia / conversionFactor) > beforeDiam Then
                                beforeDiam = size.InnerDia / conversionFactor
                                beforeDiamID = size.ObjId
                            End If
                            If (size.InnerDia / conversionFactor) > innerDia And (size.InnerDia / conversionFactor) < afterDiam Then
                                afterDiam = size.InnerDia / conversionFactor
                                afterDiamID = size.ObjId
                            End If

                        End If
                    Next
                End If
            Next

        Next

        If ClosestOrLarger.ToUpper = "CLOSE" Then
            If beforeDiamID = ObjectId.Null Then
                Return afterDiamID
            ElseIf afterDiamID = ObjectId.Null Then
                Return beforeDiamID
            ElseIf Math.Abs(beforeDiam - innerDia) < Math.Abs(afterDiam - innerDia) Then
                Return beforeDiamID
            Else
                Return afterDiamID
            End If

        Else
            If beforeDiamID = ObjectId.Null Then
                Return afterDiamID
            ElseIf afterDiamID = ObjectId.Null Then
                Return beforeDiamID
            ElseIf Math.Abs(beforeDiam - innerDia) < innerDia / 1000 Then
                Return beforeDiamID
            Else
                Return afterDiamID
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes every value in the exact index order ConvertStoredValues reads, so a new value must
    ''' be appended at the end with a matching Count check there. Booleans are stored as text.
    ''' </summary>
    Public Sub SaveValues()

        Dim rb As New ResultBuffer

        rb.Add(New TypedValue(5006, StructureFamilyId))
        rb.Add(New TypedValue(5006, StructureSizeId))
        rb.Add(New TypedValue(5006, PipeFamilyId))
        rb.Add(New TypedValue(5006, PipeSizeId))
        rb.Add(New TypedValue(5001, Cover))
        rb.Add(New TypedValue(5005, ShouldAddToProfile.ToString))
        rb.Add(New TypedValue(5005, DefaultSurfaceName))
        rb.Add(New TypedValue(5001, MinimumPipeSlope))
        rb.Add(New TypedValue(5005, StructureNameDefault))
        rb.Add(New TypedValue(5006, StructureNullFamilyId))
        rb.Add(New TypedValue(5006, StructureNullSizeId))

        ' Indexes 11 to 18; ConvertStoredValues reads them all once the record has more than 11
        ' entries.
        rb.Add(New TypedValue(5001, DistanceAboveExistingPipe))
        rb.Add(New TypedValue(5005, DistanceAboveExistingTakenTo))
        rb.Add(New TypedValue(5005, DistanceAboveExistingTakenFrom))
        ' Stored already scaled and read back at index 14 without conversion.
        rb.Add(New TypedValue(5001, PipeInnerDiameterOrHeight))
        rb.Add(New TypedValue(5005, PrioritySlopeOrDistance))
        rb.Add(New TypedValue(5005, StructureBreakPipeNameDefault))
        rb.Add(New TypedValue(5006, StructureBreakPipeFamilyId))
        rb.Add(New TypedValue(5006, StructureBreakPipeSizeId))

        rb.Add(New TypedValue(5005, ShouldApplyPipeRules.ToString))

        Util.Write_To_Dictionary("Civil Essentials", PipeNetworkPartValuesKey, rb)

        ' The flag goes to its own key so GetShouldAddStructureVariableValue can read it without
        ' the main record.
        Dim rb2 As New ResultBuffer
        rb2.Add(New TypedValue(5005, ShouldAddStructure.ToString))
        Util.Write_To_Dictionary("Civil Essentials", PipeNetworkShouldAddStructureKey, rb2)

    End Sub

End Class
