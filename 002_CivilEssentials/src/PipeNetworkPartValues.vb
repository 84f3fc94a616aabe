' Holds a user's default pipe-network part choices for the active drawing and persists them as an
' ordered list of typed values in a named dictionary entry under "Civil Essentials". The
' constructors either read that entry, or only gather the null-structure ids. When nothing is
' stored, defaults are used and the parameterless constructor also shows a selection dialog.
' ConvertStoredValues maps list positions back to properties and SaveValues writes them in the
' same order, so the two must change together. The remaining functions pick a catalogue size from
' the cached PartListItems, loading a family's sizes on demand, by nearest or next-larger inner
' diameter, or by height and width.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings

#Region "Imports"
#End Region 'Imports

Public Class PipeNetworkPartValues

#Region "Properties"

    ''' <summary>
    ''' The structure family and size chosen for new structures; LoadStoredData's dialog also copies
    ''' them into the break-pipe pair when nothing was stored.
    ''' </summary>
    Public Property StructureFamilyId As ObjectId
    Public Property StructureSizeId As ObjectId
    ''' <summary>
    ''' Family and size used for null structures; filled by GetNullStructureObjectIdInfo unless the
    ''' stored list carries them at positions 9 and 10.
    ''' </summary>
    Public Property StructureNullFamilyId As ObjectId
    Public Property StructureNullSizeId As ObjectId
    Public Property PipeFamilyId As ObjectId
    Public Property PipeSizeId As ObjectId
    ''' <summary>
    ''' The family and size for structures placed where a pipe is broken. Older stored lists without
    ''' these entries fall back to the ordinary structure family and size.
    ''' </summary>
    Public Property StructureBreakPipeFamilyId As ObjectId
    Public Property StructureBreakPipeSizeId As ObjectId
    Public Property Cover As Double
    Public Property ShouldAddToProfile As Boolean
    ''' <summary>
    ''' Dictionary keys under "Civil Essentials". ShouldAddStructure is kept under its own key,
    ''' separate from the main value list.
    ''' </summary>
    Public Const PipeNetworkPartValuesKey As String = "PipeNetworkPartValuesKey"
    Public Const PipeNetworkShouldAddStructureKey As String = "PipeNetworkShouldAddStructureKey"

    ''' <summary>
    ''' Cached parts lists that the size-lookup functions search. Each lookup reloads them from the
    ''' active document if they are Nothing, and loads a family's sizes only when its Sizes list is
    ''' empty.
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

    Public Property PipeInnerDiameterOrHeight As Double
    Public Property PrioritySlopeOrDistance As String
    Public Property ShouldApplyPipeRules As Boolean

#End Region


    ''' <summary>
    ''' Reads the stored values; when none exist, the user is asked through the part selection
    ''' dialog.
    ''' </summary>
    Public Sub New()
        LoadStoredData(True)
    End Sub
    ''' <summary>
    ''' Skips the main stored list entirely: only ShouldAddStructure and the null structure ids are
    ''' filled. The null ids are gathered into a fresh, empty PartListItems.
    ''' </summary>
    Public Sub New(getNullInformation As Boolean)

        Dim cDoc As CivilDocument = CivilApplication.ActiveDocument

        'Should Add Structure
        GetShouldAddStructureVariableValue()

        PartListItems = New List(Of PartsListItem)
        cDoc.GetNullStructureObjectIdInfo(PartListItems, StructureNullFamilyId, StructureNullSizeId)

    End Sub
    ''' <summary>
    ''' Reads the stored values like the parameterless constructor, but falls back to defaults
    ''' without showing the dialog when nothing is stored.
    ''' </summary>
    Public Sub New(ByRef catchBasinFrm As frmCatchBasin)
        LoadStoredData(False)
    End Sub

    ''' <summary>
    ''' Either converts the stored list, or sets defaults and optionally asks the user. Values
    ''' chosen in the dialog are kept only in memory; in this class only SaveValues writes to the
    ''' drawing.
    ''' </summary>
    Private Sub LoadStoredData(shouldShowFormIfNotFound As Boolean)
        ' Nothing is returned when no values have been saved to this drawing yet, which selects
        ' the default branch below.
        Dim rBuffer As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", PipeNetworkPartValuesKey)
        Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim scaleFactor As Double = 1
        ' Metric catalogue sizes are divided by 1000 before they are stored as a pipe inner size.
        If cDoc.IsMetricDrawing Then scaleFactor = 1000

        'Part List Items
        PartListItems = cDoc.GetPartsLists

        ' Default values used when the drawing has no stored list: cover 2 and minimum slope 0.02,
        ' in the drawing's own units.
        If rBuffer Is Nothing Then

            'Cover
            Cover = 2

            'Minimum Pipe Slope
            MinimumPipeSlope = 0.02

            StructureNameDefault = cDoc.Settings.GetSettings(Of SettingsPipeNetwork).NameFormat.Structure.Value
            ' The first two characters of the drawing's structure name format are replaced by
            ' "CB"; for example "ST-1" becomes "CB-1". A format of two characters or fewer is kept
            ' unchanged.
            If StructureNameDefault.Length > 2 Then
                StructureNameDefault = "CB" & StructureNameDefault.Substring(2)
            End If

            ' The break-pipe structure name keeps the unmodified name format, with no "CB" prefix.
            StructureBreakPipeNameDefault = cDoc.Settings.GetSettings(Of SettingsPipeNetwork).NameFormat.Structure.Value

            'Get Null Network information
            cDoc.GetNullStructureObjectIdInfo(PartListItems, StructureNullFamilyId, StructureNullSizeId)

            'Should Add Structure
            ShouldAddStructure = True

            ' Only the parameterless constructor passes True, so only it opens the dialog.
            If shouldShowFormIfNotFound = True Then

                Dim frm As New frmNetworkPartValues(PartListItems)

                ' Shown as a modal AutoCAD dialog; code after this line runs only once the user
                ' closes it.
                Dim result As DialogResult = Application.ShowModalDialog(frm)
                If (result = DialogResult.OK) Then
                    'Structure
                    StructureFamilyId = frm.StructureFamilyId
                    ' The break-pipe structure defaults to the same family and size as the
                    ' ordinary structure.
                    StructureBreakPipeFamilyId = StructureFamilyId
                    StructureSizeId = frm.StructureSizeId
                    StructureBreakPipeSizeId = StructureSizeId

                    'Pipe
                    PipeFamilyId = frm.PipeFamilyId
                    PipeSizeId = frm.PipeSizeId
                    Dim pPSize As PartSizeItem = CType(frm.ComboBoxPipePartSize.SelectedItem, PartSizeItem)
                    ' In metric drawings the catalogue diameter, or height for a non-round size, is
                    ' divided by 1000. For example, 450 becomes 0.45.
                    PipeInnerDiameterOrHeight = If(pPSize.IsRoundPipeOrStructure, pPSize.InnerDia, pPSize.Height) / scaleFactor

                    'Should Add Structure
                    ShouldAddStructure = Not frm.CheckBoxDontAddStructure.Checked

                Else
                    ' A cancelled dialog leaves the structure family null, which callers can use
                    ' to tell that no choice was made.
                    StructureFamilyId = ObjectId.Null
                End If
                ' The form is disposed on both OK and cancel, after its values have been copied
                ' out.
                frm.Dispose()
            End If
        Else
            ' The buffer's entries are handed over positionally, in the order SaveValues wrote
            ' them.
            Dim rbList As List(Of TypedValue) = rBuffer.AsArray.ToList
            ConvertStoredValues(rbList)
        End If

    End Sub

    ''' <summary>
    ''' Reads values by fixed position, so the order must match SaveValues. Lists saved with fewer
    ''' entries are accepted: each later group is read only when the list is long enough, and
    ''' otherwise gets defaults. ShouldAddStructure is re-read from its own key at the end.
    ''' </summary>
    Public Sub ConvertStoredValues(ByRef passedValues As List(Of TypedValue))
        'Make Civil 3D document
        Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim scaleFactor As Double = 1
        If cDoc.IsMetricDrawing Then scaleFactor = 1000

        ' Positions 0 to 3 are always expected, so a stored list with fewer than four entries
        ' fails here.
        StructureFamilyId = passedValues(0).Value
        StructureSizeId = passedValues(1).Value
        PipeFamilyId = passedValues(2).Value
        PipeSizeId = passedValues(3).Value

        ' GetObject opens the size through the database's top transaction, so a transaction must
        ' be active when this runs.
        Dim pPSize As PartSize = CType(PipeSizeId.GetObject(OpenMode.ForRead), PartSize)
        ' Both branches below overwrite this value, either with stored index 14 or with 0.
        ' A size without an inner diameter is not round and gives its inner height.
        Try
            PipeInnerDiameterOrHeight = CDbl(pPSize.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerDiameter).Value) / scaleFactor
        Catch
            PipeInnerDiameterOrHeight = CDbl(pPSize.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerHeight).Value) / scaleFactor
        End Try
        ' Booleans are stored as text produced by ToString, so they are compared
        ' case-insensitively against "TRUE".
        If passedValues.Count > 4 Then
            Cover = passedValues(4).Value
            ShouldAddToProfile = CStr(passedValues(5).Value).ToUpper = "TRUE"
        End If
        ' Present only in lists saved with seven or more entries.
        If passedValues.Count > 6 Then DefaultSurfaceName = passedValues(6).Value

        'Part List Items
        If passedValues.Count > 7 Then
            ' Positions 7 to 10 hold slope, structure name format and the null structure family
            ' and size. Older lists get the 0.02 slope, the unmodified name format and freshly
            ' looked-up null ids instead.
            MinimumPipeSlope = CDbl(passedValues(7).Value)
            StructureNameDefault = CStr(passedValues(8).Value)
            StructureNullFamilyId = passedValues(9).Value
            StructureNullSizeId = passedValues(10).Value
        Else
            'Minimum Pipe Slope
            MinimumPipeSlope = 0.02

            'Structure Name
            StructureNameDefault = cDoc.Settings.GetSettings(Of SettingsPipeNetwork).NameFormat.Structure.Value
            ' A list is created first so GetNullStructureObjectIdInfo always receives a non-null
            ' collection.
            If PartListItems Is Nothing Then
                PartListItems = New List(Of PartsListItem)
            End If
            cDoc.GetNullStructureObjectIdInfo(PartListItems, StructureNullFamilyId, StructureNullSizeId)
        End If

        ' Positions 11 to 18 hold the distance-above-existing settings, the stored pipe inner size
        ' and the break-pipe structure settings. A stored inner size at 14 replaces the one just
        ' read from the part size.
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
            ' Defaults for older lists: zero distance, measured from "Center", slope given
            ' priority, and the break-pipe structure copying the ordinary structure's name format,
            ' family and size.
            DistanceAboveExistingPipe = 0
            DistanceAboveExistingTakenFrom = "Center"
            PrioritySlopeOrDistance = "slope"
            StructureBreakPipeNameDefault = StructureNameDefault
            StructureBreakPipeFamilyId = StructureFamilyId
            StructureBreakPipeSizeId = StructureSizeId
        End If

        'should apply pipe rules
        If passedValues.Count > 19 Then
            ' Left at its current value, False on a new instance, when the list has 19 entries or
            ' fewer.
            ShouldApplyPipeRules = CStr(passedValues(19).Value).ToUpper = "TRUE"
        End If

        'Should Add Structure
        GetShouldAddStructureVariableValue()


    End Sub

    ''' <summary>
    ''' Defaults to True when the separate key has never been written, and compares the stored text
    ''' case-insensitively with "true".
    ''' </summary>
    Private Sub GetShouldAddStructureVariableValue()
        Dim rBufferAddStructure As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", PipeNetworkShouldAddStructureKey)
        If rBufferAddStructure IsNot Nothing Then
            Dim rbList As List(Of TypedValue) = rBufferAddStructure.AsArray.ToList
            ShouldAddStructure = rbList(0).Value.ToString.ToLower = "true"
        Else
            ShouldAddStructure = True
        End If

    End Sub
    ''' <summary>
    ''' Searches every parts list for the pipe family whose id matches, and compares raw catalogue
    ''' inner diameters with innerDia without unit scaling. An approximately equal size is returned
    ''' at once. Otherwise the largest size below and the smallest size above are tracked, and
    ''' ClosestOrLarger decides between them. If no family matches or it has no sizes, both
    ''' candidates stay ObjectId.Null, so Null is returned.
    ''' </summary>
    Public Function GetPartSizeIdByInnerDiameter(partFamilyObjId As ObjectId, innerDia As Double, ClosestOrLarger As String) As ObjectId
        ' The bounds start at the extreme Double values so that the first size below or above the
        ' target always replaces them.
        Dim siBefInnerDia As Double = Double.MinValue
        Dim siBefObjID As ObjectId
        Dim siAftInnerDia As Double = Double.MaxValue
        Dim siAftObjID As ObjectId

        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - starting " & partFamilyObjId.ToString & " innerdia:" & innerDia.ToString() & " closestorlarger:" & ClosestOrLarger.ToString)

        'If the part list has not been initiated, grab from current document
        If Me.PartListItems Is Nothing Then
            Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
            ' Loads the document's parts lists on the first lookup, so the function also works on
            ' an instance built without them.
            Me.PartListItems = cDoc.GetPartsLists
        End If
        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - partListItems Count:" & Me.PartListItems.Count.ToString())

        For Each partListItem As PartsListItem In Me.PartListItems
            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - partListItem " & partListItem.Name & " " & partListItem.ToString)
            For Each family As PartFamilyItem In partListItem.PipeList
                If family.ObjId = partFamilyObjId Then
                    DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -     family.ObjID:" & family.ObjId.ToString() & " = My.objid:" & partFamilyObjId.ToString)
                    DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -     family:" & family.Name & " " & family.ToString() & " Count of Sizes:" & family.Sizes.Count.ToString)
                    ' Sizes are fetched only once per family and then kept in the cached family
                    ' item for later calls.
                    If family.Sizes.Count = 0 Then
                        Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
                        cDoc.GetPipePartSizes(partFamilyObjId, family)
                        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -     retrieved sizess:" & family.Sizes.Count.ToString)
                    End If
                    For Each size As PartSizeItem In family.Sizes
                        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -         size " & size.Name & " " & size.InnerDia.ToString & " (" & innerDia.ToString & ") ")
                        If innerDia.ApproximatelyEquals(size.InnerDia) Then
                            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - ending. FOUND MATCHING SIZE")
                            Return size.ObjId
                        End If
                        ' Narrows the candidate below the target, keeping the largest inner
                        ' diameter still under innerDia.
                        If size.InnerDia < innerDia And size.InnerDia > siBefInnerDia Then
                            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -         marked as size before")
                            siBefInnerDia = size.InnerDia
                            siBefObjID = size.ObjId
                        End If
                        If size.InnerDia > innerDia And size.InnerDia < siAftInnerDia Then
                            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -         marked as size after")
                            siAftInnerDia = size.InnerDia
                            siAftObjID = size.ObjId
                        End If
                    Next

                End If
            Next
        Next

        'if Closest then 
        ' check which 1 id closest
        ' if Larger then check the after one, if that's not null return it,
        'else return the diameter before, if it's not null

        If ClosestOrLarger.ToUpper = "CLOSE" Then
            ' With only one side found, that side is returned. With both found, the nearer one
            ' wins and a tie goes to the larger size. For example, a target of 300 between 250 and
            ' 375 returns 250, because 50 is less than 75.
            If siBefObjID = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing AFTER Diameter. Diameter BEFORE is null ObjectID. ")
                Return siAftObjID
            ElseIf siAftObjID = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending.  Returing AFTER Diameter. Diameter AFTER is null ObjectID.")
                Return siBefObjID
            ElseIf Math.Abs(siBefInnerDia - innerDia) < Math.Abs(siAftInnerDia - innerDia) Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing BEFORE Diameter.   Before - Diam - After : " & siBefInnerDia.ToString & " - " & innerDia.ToString & " - " & siAftInnerDia.ToString())
                Return siBefObjID
            Else
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing AFTER Diameter.   Before - Diam - After : " & siBefInnerDia.ToString & " - " & innerDia.ToString & " - " & siAftInnerDia.ToString())
                Return siAftObjID
            End If
        Else
            ' In larger mode, the smaller size is returned only when it is within a thousandth of
            ' the target. For example, a target of 300 allows 0.3, so 250 is rejected and 375 is
            ' returned. When one side is missing, the other side is returned.
            If siBefObjID = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - ending.  Returing AFTER Diameter. Diameter BEFORE is null ObjectID. ")
                Return siAftObjID
            ElseIf siAftObjID = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending.  Returing AFTER Diameter. Diameter AFTER is null ObjectID.")
                Return siBefObjID
            ElseIf Math.Abs(siBefInnerDia - innerDia) < innerDia / 1000 Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -  ending. Returing BEFORE Diameter.   Before - Diam - After : " & siBefInnerDia.ToString & " - " & innerDia.ToString & " - " & siAftInnerDia.ToString())
                Return siBefObjID
            Else
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing AFTER Diameter.   Before - Diam - After : " & siBefInnerDia.ToString & " - " & innerDia.ToString & " - " & siAftInnerDia.ToString())
                Return siAftObjID
            End If

        End If

    End Function
    ''' <summary>
    ''' Matches families by name rather than by id across all parts lists. A size whose width and
    ''' height both approximately equal the request is returned at once. Otherwise each matching
    ''' family contributes its best candidate, and FindPartSizeItem picks again among those. Returns
    ''' Nothing if no family matches or none has sizes.
    ''' </summary>
    Public Function GetPartSizeIdByInnerDiameterAndInnerWidth(partFamilyObjId As ObjectId, innerHeight As Double, innerWidth As Double, useClosest As Boolean) As PartSizeItem
        Dim res As PartSizeItem = Nothing

        Dim allSizesForStructure As New List(Of PartSizeItem)

        'If the part list has not been initiated, grab from current document
        If Me.PartListItems Is Nothing Then
            Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
            Me.PartListItems = cDoc.GetPartsLists
        End If

        ' The id must refer to a PartFamily; its name is what the cached family items are compared
        ' against. GetObject needs an active transaction.
        Dim partFamilyName As String = TryCast(partFamilyObjId.GetObject(OpenMode.ForRead), PartFamily).Name

        For Each partListItem As PartsListItem In Me.PartListItems
            For Each family As PartFamilyItem In partListItem.PipeList
                If family.Name = partFamilyName Then
                    If family.Sizes.Count = 0 Then
                        Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
                        cDoc.GetPipePartSizes(family.ObjId, family)
                    End If

                    ' An exact match needs both the width and the height to agree approximately.
                    Dim sizeLi As PartSizeItem = family.Sizes.Where(Function(s) s.InnerWidth.ApproximatelyEquals(innerWidth) And s.Height.ApproximatelyEquals(innerHeight)).Select(Function(s) s).FirstOrDefault
                    If sizeLi IsNot Nothing Then
                        Return sizeLi
                    Else

                        'if we didn't have a full match, keep the best size of this family
                        Dim tmpSiLi As PartSizeItem = FindPartSizeItem(family.Sizes, useClosest, innerHeight, innerWidth)
                        ' Candidates from several same-named families are pooled, so the final
                        ' choice can come from any of them.
                        If tmpSiLi IsNot Nothing Then allSizesForStructure.Add(tmpSiLi)

                    End If

                End If
            Next
        Next

        'look through our composite list, same logic
        Dim siLi As PartSizeItem = FindPartSizeItem(allSizesForStructure, useClosest, innerHeight, innerWidth)
        If siLi IsNot Nothing Then
            Return siLi
        End If

        'if closest then 
        ' Use height equals innerheight -> closest inner width
        ' else Use height > innerheight -> closest height
        '       else if not found, use innerwidth > inner width (closest innerheight)
        '       else use any size
        Return Nothing
    End Function
    ''' <summary>
    ''' Closest mode first looks for an exact height with the nearest width. Failing that, it takes
    ''' the nearest height at or above innerHeight, or the nearest height overall, then the nearest
    ''' width at that height. That last step always finds the height's own item, so closest mode
    ''' returns Nothing only for an empty list. Larger mode keeps widths at or above innerWidth.
    ''' </summary>
    Private Function FindPartSizeItem(ByRef prtSizeItems As System.Collections.Generic.List(Of PartSizeItem), useClosest As Boolean, innerHeight As Double, innerWidth As Double) As PartSizeItem
        If useClosest Then
            'Try to find item with equal height
            Dim sizeLiEqualHeightClosestInnerWidth As PartSizeItem = (prtSizeItems.Where(Function(n) n.Height = innerHeight).OrderBy(Function(n) Math.Abs(n.InnerWidth - innerWidth))).FirstOrDefault
            If sizeLiEqualHeightClosestInnerWidth IsNot Nothing Then Return sizeLiEqualHeightClosestInnerWidth

            'Else...
            'Find item with height larger than inner height
            Dim sizeLiHeightClosest As PartSizeItem = (prtSizeItems.Where(Function(n) n.Height >= innerHeight).OrderBy(Function(n) Math.Abs(n.Height - innerHeight))).FirstOrDefault
            If sizeLiHeightClosest Is Nothing Then
                sizeLiHeightClosest = (prtSizeItems.OrderBy(Function(n) Math.Abs(n.Height - innerHeight))).FirstOrDefault

                If sizeLiHeightClosest Is Nothing Then
                    'no sizes at all
                    Return Nothing
                End If

            End If


            'Find the shortest inner width of all the items with the min height
            Dim smallestShortestSidePartSize As PartSizeItem = (prtSizeItems.Where(Function(n) n.Height = sizeLiHeightClosest.Height).OrderBy(Function(n) Math.Abs(n.InnerWidth - innerWidth))).FirstOrDefault
            ' Among the sizes sharing the chosen height, the one whose width is nearest the
            ' requested width is returned, whether narrower or wider.
            If smallestShortestSidePartSize IsNot Nothing Then
                Return smallestShortestSidePartSize
            End If

            Return Nothing

        Else

            'Find item next smallest height first
            Dim sizeLiHeightClosest As PartSizeItem = (prtSizeItems.Where(Function(n) n.Height = innerHeight And n.InnerWidth >= innerWidth).OrderBy(Function(n) Math.Abs(n.InnerWidth - innerWidth))).FirstOrDefault
            ' In larger mode, an exact height with a width at or above the request is preferred,
            ' taking the narrowest such width.
            If sizeLiHeightClosest IsNot Nothing Then Return sizeLiHeightClosest

            ' Otherwise the nearest height at or above the request is chosen, falling back to the
            ' nearest height overall when all are lower.
            Dim hiLi As PartSizeItem = (prtSizeItems.Where(Function(n) n.Height >= innerHeight).OrderBy(Function(n) Math.Abs(n.Height - innerHeight))).FirstOrDefault
            If hiLi Is Nothing Then
                hiLi = (prtSizeItems.OrderBy(Function(n) Math.Abs(n.Height - innerHeight))).FirstOrDefault

                If hiLi Is Nothing Then
                    'no sizes at all
                    Return Nothing
                End If

            End If

            ' Of the sizes at hiLi's height that are wide enough, the nearest width is returned. If
            ' none at that height is wide enough, the result is Nothing and no other height is tried.
            Dim largerShortergerWidthItem As PartSizeItem = (prtSizeItems.Where(Function(n) n.Height = hiLi.Height).Where(Function(n) n.InnerWidth >= innerWidth).OrderBy(Function(n) Math.Abs(n.InnerWidth - innerWidth))).FirstOrDefault
            If largerShortergerWidthItem IsNot Nothing Then Return largerShortergerWidthItem

            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' Works like the pipe lookup but on structure families, and divides catalogue diameters by
    ''' 1000 in metric drawings before comparing. innerDia is therefore in drawing units: a metric
    ''' catalogue diameter of 1200 compares as 1.2.
    ''' </summary>
    Public Function GetStructurePartSizeIdByInnerDiameter(partFamilyObjId As ObjectId, innerDia As Double, ClosestOrLarger As String) As ObjectId
        Dim siBefInnerDia As Double = Double.MinValue
        Dim siBefObjID As ObjectId
        Dim siAftInnerDia As Double = Double.MaxValue
        Dim siAftObjID As ObjectId

        Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
        If Me.PartListItems Is Nothing Then
            Me.PartListItems = cDoc.GetPartsLists()
        End If
        Dim scaleFactor As Double = 1
        If cDoc.IsMetricDrawing Then scaleFactor = 1000

        For Each partListItem As PartsListItem In Me.PartListItems
            For Each family As PartFamilyItem In partListItem.StructureList
                If family.ObjId = partFamilyObjId Then
                    If family.Sizes.Count = 0 Then
                        cDoc.GetStructurePartSizes(partFamilyObjId, family)
                    End If
                    For Each size As PartSizeItem In family.Sizes

                        ' Every comparison uses the scaled diameter, so the before and after
                        ' bounds are also kept in drawing units.
                        If innerDia.ApproximatelyEquals(size.InnerDia / scaleFactor) Then
                            Return size.ObjId
                        End If
                        If size.InnerDia / scaleFactor < innerDia And size.InnerDia / scaleFactor > siBefInnerDia Then
                            siBefInnerDia = size.InnerDia / scaleFactor
                            siBefObjID = size.ObjId
                        End If
                        If size.InnerDia / scaleFactor > innerDia And size.InnerDia / scaleFactor < siAftInnerDia Then
                            siAftInnerDia = size.InnerDia / scaleFactor
                            siAftObjID = size.ObjId
                        End If
                    Next

                End If
            Next
        Next

        'if Closest then 
        ' check which 1 id closest
        ' if Larger then check the after one, if that's not null return it,
        'else return the diameter before, if it's not null

        If ClosestOrLarger.ToUpper = "CLOSE" Then
            ' Nearest mode: a missing side yields the other side, and a tie returns the larger
            ' size.
            If siBefObjID = ObjectId.Null Then
                Return siAftObjID
            ElseIf siAftObjID = ObjectId.Null Then
                Return siBefObjID
            ElseIf Math.Abs(siBefInnerDia - innerDia) < Math.Abs(siAftInnerDia - innerDia) Then
                Return siBefObjID
            Else
                Return siAftObjID
            End If
        Else
            If siBefObjID = ObjectId.Null Then
                Return siAftObjID
            ElseIf siAftObjID = ObjectId.Null Then
                Return siBefObjID
            ElseIf Math.Abs(siBefInnerDia - innerDia) < innerDia / 1000 Then
                ' Larger mode accepts the smaller size only within innerDia / 1000 of the target,
                ' in drawing units.
                Return siBefObjID
            Else
                Return siAftObjID
            End If

        End If

    End Function
    ''' <summary>
    ''' Writes all 20 values in the positional order that ConvertStoredValues reads, replacing the
    ''' stored list. ShouldAddStructure then goes under its own key. Appending new values at the end
    ''' keeps older lists readable, since the reader checks the count.
    ''' </summary>
    Public Sub SaveValues()
        Dim rbList As New ResultBuffer

        ' Codes are paired with value kinds throughout: 5006 with ObjectId properties, 5001 with
        ' doubles and 5005 with text.
        rbList.Add(New TypedValue(5006, StructureFamilyId))
        rbList.Add(New TypedValue(5006, StructureSizeId))
        rbList.Add(New TypedValue(5006, PipeFamilyId))
        rbList.Add(New TypedValue(5006, PipeSizeId))
        rbList.Add(New TypedValue(5001, Cover))
        ' Booleans are written as their ToString text ("True" or "False"), which the reader
        ' compares case-insensitively.
        rbList.Add(New TypedValue(5005, ShouldAddToProfile.ToString))
        rbList.Add(New TypedValue(5005, DefaultSurfaceName))

        rbList.Add(New TypedValue(5001, MinimumPipeSlope))
        rbList.Add(New TypedValue(5005, StructureNameDefault))
        rbList.Add(New TypedValue(5006, StructureNullFamilyId))
        rbList.Add(New TypedValue(5006, StructureNullSizeId))

        rbList.Add(New TypedValue(5001, DistanceAboveExistingPipe))
        rbList.Add(New TypedValue(5005, DistanceAboveExistingTakenTo))
        rbList.Add(New TypedValue(5005, DistanceAboveExistingTakenFrom))
        ' The pipe inner size is stored so a later read can restore it at position 14, instead of
        ' keeping the value taken from the part size.
        rbList.Add(New TypedValue(5001, PipeInnerDiameterOrHeight))
        rbList.Add(New TypedValue(5005, PrioritySlopeOrDistance))

        rbList.Add(New TypedValue(5005, StructureBreakPipeNameDefault))
        rbList.Add(New TypedValue(5006, StructureBreakPipeFamilyId))
        rbList.Add(New TypedValue(5006, StructureBreakPipeSizeId))

        rbList.Add(New TypedValue(5005, ShouldApplyPipeRules.ToString))

        Util.Write_To_Dictionary("Civil Essentials", PipeNetworkPartValuesKey, rbList)

        'Should Add Structure
        Dim rbAddStructure As New ResultBuffer
        ' Stored separately so GetShouldAddStructureVariableValue can read it without loading the
        ' main list.
        rbAddStructure.Add(New TypedValue(5005, ShouldAddStructure.ToString))
        Util.Write_To_Dictionary("Civil Essentials", PipeNetworkShouldAddStructureKey, rbAddStructure)

    End Sub

End Class
