Imports System.Windows
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings

''' <summary>
''' Holds the default pipe-network choices for the active drawing. They are stored in the "Civil
''' Essentials" dictionary as one ordered result buffer, plus a separate ShouldAddStructure entry.
''' </summary>
Public Class PipeNetworkPartValues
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
    Public Const PipeNetworkPartValuesKey As String = "PipeNetworkPartValuesKey"
    Public Const PipeNetworkShouldAddStructureKey As String = "PipeNetworkShouldAddStructureKey"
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
    Sub New()
        'load stored values, if any
        LoadStoredData(True)
    End Sub
    ''' <summary>
    ''' This constructor does not read the main stored values. It sets only ShouldAddStructure, the
    ''' part lists and the null structure ids.
    ''' </summary>
    Sub New(getNullInformation As Boolean)
        'get stored values, if any
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        Call GetShouldAddStructureVariableValue()
        'get the null structure
        PartListItems = New List(Of PartsListItem)
        doc.GetNullStructureObjectIdInfo(PartListItems, StructureNullFamilyId, StructureNullSizeId)

    End Sub
    ''' <summary>
    ''' Reads stored values but never shows the dialog. When nothing is stored, only defaults are
    ''' set and the family and size ids stay null.
    ''' </summary>
    Public Sub New(ByRef catchBasinFrm As frmCatchBasin)
        LoadStoredData(False)
    End Sub
    Private Sub LoadStoredData(shouldShowFormIfNotFound As Boolean)
        ' The result is Nothing when the drawing has no stored values. Only in that case are
        ' defaults set and the form offered.
        Dim retBuf As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", PipeNetworkPartValuesKey)
        Dim doc As CivilDocument = CivilApplication.ActiveDocument
        Dim metricMultiplier As Double = 1

        If doc.IsMetricDrawing Then
            metricMultiplier = 1000
        End If
        PartListItems = doc.GetPartsLists
        If retBuf Is Nothing Then
            'simple defaults when no data found
            Cover = 2
            MinimumPipeSlope = 0.02R
            StructureNameDefault = doc.Settings.GetSettings(Of SettingsPipeNetwork).NameFormat.Structure.Value

            ' The length check keeps Substring from failing on names of two characters or fewer.
            ' The first two characters are replaced with "CB".
            If StructureNameDefault.Length > 2 Then
                StructureNameDefault = "CB" & StructureNameDefault.Substring(2) 'trim the original SE- string from the default name format.
            End If
            StructureBreakPipeNameDefault = doc.Settings.GetSettings(Of SettingsPipeNetwork).NameFormat.Structure.Value
            doc.GetNullStructureObjectIdInfo(PartListItems, StructureNullFamilyId, StructureNullSizeId)

            ShouldAddStructure = True
            If shouldShowFormIfNotFound Then
                Dim frm As New frmNetworkPartValues(PartListItems)
                If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm) = System.Windows.Forms.DialogResult.OK Then
                    StructureFamilyId = frm.StructureFamilyId
                    ' From the form, the structure-break pipe takes the same structure family and
                    ' size as the main structure.
                    StructureBreakPipeFamilyId = StructureFamilyId
                    StructureSizeId = frm.StructureSizeId
                    StructureBreakPipeSizeId = StructureSizeId
                    PipeFamilyId = frm.PipeFamilyId
                    PipeSizeId = frm.PipeSizeId
                    Dim sz As PartSizeItem = frm.ComboBoxPipePartSize.SelectedItem
                    ' The form's InnerDia, or Height for a non-round size, is divided by 1000 in a
                    ' metric drawing, which matches the scaling used when reading stored values.
                    PipeInnerDiameterOrHeight = If(sz.IsRoundPipeOrStructure, sz.InnerDia, sz.Height) / metricMultiplier
                    ShouldAddStructure = Not frm.CheckBoxDontAddStructure.Checked
                Else
                    ' A Null StructureFamilyId marks a cancelled form. Nothing is saved here;
                    ' SaveValues must be called to store the choices.
                    StructureFamilyId = ObjectId.Null
                End If
                frm.Dispose()
            End If

        Else

            'convert stored string to values
            ConvertStoredValues(retBuf.AsArray.ToList)
        End If
    End Sub
    ''' <summary>
    ''' Values are read by fixed index, in the order SaveValues writes them. Older drawings may hold
    ''' only the first 4, 7, 11 or 19 entries, so each later group is read only when Count covers
    ''' it, and defaults are used otherwise.
    ''' </summary>
    Public Sub ConvertStoredValues(ByRef passedValues As List(Of TypedValue))
        Dim doc As CivilDocument = CivilApplication.ActiveDocument

        Dim metricMultiplier As Double = 1
        If doc.IsMetricDrawing Then
            metricMultiplier = 1000
        End If
        StructureFamilyId = DirectCast(passedValues(0).Value, ObjectId)
        StructureSizeId = DirectCast(passedValues(1).Value, ObjectId)
        PipeFamilyId = DirectCast(passedValues(2).Value, ObjectId)
        PipeSizeId = DirectCast(passedValues(3).Value, ObjectId)
        ' GetObject opens the size through the current top transaction, so the caller must have
        ' one open.
        Dim sz As PartSize = PipeSizeId.GetObject(OpenMode.ForRead)
        ' In a metric drawing the part's inner diameter, or a non-round part's inner height, is
        ' divided by 1000, so 300 becomes 0.3. A size without an inner diameter is not round.
        Try
            PipeInnerDiameterOrHeight = CDbl(sz.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerDiameter).Value) / metricMultiplier
        Catch
            PipeInnerDiameterOrHeight = CDbl(sz.SizeDataRecord.GetDataFieldBy(PartContextType.PipeInnerHeight).Value) / metricMultiplier
        End Try
        If passedValues.Count > 4 Then
            Cover = passedValues(4).Value

            ' Booleans are stored as Boolean.ToString text ("True" or "False"), so they are read
            ' back by comparing the upper-cased text.
            ShouldAddToProfile = CStr(passedValues(5).Value).ToUpper = "TRUE"
        End If
        If (passedValues.Count > 5) Then
            DefaultSurfaceName = passedValues(6).Value
        End If
        If passedValues.Count > 7 Then
            MinimumPipeSlope = passedValues(7).Value
            StructureNameDefault = passedValues(8).Value
            StructureNullFamilyId = passedValues(9).Value
            StructureNullSizeId = passedValues(10).Value

        Else
            'default to 2 percent and use the CivilDocument.Settings.NameFormat.GetSettings 
            'value for Structure
            MinimumPipeSlope = 0.02R
            StructureNameDefault = doc.Settings.GetSettings(Of SettingsPipeNetwork).NameFormat.Structure.Value
            ' When this is called directly rather than through LoadStoredData, no list has been
            ' built yet, so an empty one is passed for the null structure lookup.
            If PartListItems Is Nothing Then
                PartListItems = New List(Of PartsListItem)
            End If
            doc.GetNullStructureObjectIdInfo(PartListItems, StructureNullFamilyId, StructureNullSizeId)


        End If
        If passedValues.Count > 11 Then
            DistanceAboveExistingPipe = passedValues(11).Value
            DistanceAboveExistingTakenTo = passedValues(12).Value
            DistanceAboveExistingTakenFrom = passedValues(13).Value
            ' When this group is stored, the stored value replaces the diameter or height read from
            ' the pipe size above.
            PipeInnerDiameterOrHeight = passedValues(14).Value
            PrioritySlopeOrDistance = passedValues(15).Value
            StructureBreakPipeNameDefault = passedValues(16).Value
            StructureBreakPipeFamilyId = passedValues(17).Value
            StructureBreakPipeSizeId = passedValues(18).Value
        Else
            DistanceAboveExistingPipe = 0
            DistanceAboveExistingTakenFrom = "Center"
            ' For drawings with fewer than 12 values, the diameter or height derived from the pipe
            ' size above is kept.
            PrioritySlopeOrDistance = "slope"
            StructureBreakPipeNameDefault = StructureNameDefault
            StructureBreakPipeFamilyId = StructureFamilyId
            StructureBreakPipeSizeId = StructureSizeId


        End If
        If passedValues.Count > 19 Then
            ShouldApplyPipeRules = CStr(passedValues(19).Value).ToUpper = "TRUE"

        End If
        ' This runs last, so the separately stored flag wins over any earlier value.
        Call GetShouldAddStructureVariableValue()
    End Sub
    ''' <summary>
    ''' The stored text is compared case-insensitively with "true". A missing entry defaults to
    ''' True.
    ''' </summary>
    Private Sub GetShouldAddStructureVariableValue()
        'look for the ShouldAddStructure variable
        Dim retBufShouldAddStruct As ResultBuffer = Util.Read_From_Dictionary("Civil Essentials", PipeNetworkShouldAddStructureKey)

        If Not retBufShouldAddStruct Is Nothing Then
            Dim vals = retBufShouldAddStruct.AsArray.ToList
            ShouldAddStructure = vals(0).Value.ToString.ToLower = "true"
        Else
            ShouldAddStructure = True
        End If
    End Sub

    Public Function GetPartSizeIdByInnerDiameter(partFamilyObjId As ObjectId, innerDia As Double, ClosestOrLarger As String) As ObjectId
        ' A new ObjectId equals ObjectId.Null, which the Null checks after the loop depend on.
        Dim retObjID As New ObjectId
        'need to set smallerObjId and largerObjId to NULL objectId
        'otherwize when I compare a NULL objectid here, it doesn't come back Null
        'so when I entered ReturnObjId,  enter NULL
        Dim smallerObjId As New ObjectId
        Dim largerObjId As New ObjectId
        ' These start at the extremes so that the first smaller and the first larger size always
        ' replace them.
        Dim minDiameterLteReq As Double = Double.MinValue
        Dim maxDiameterGteReq As Double = Double.MaxValue

        ' innerDia is compared unscaled against PartSizeItem.InnerDia, so it must be given in the
        ' same units as the part sizes.
        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - starting " & partFamilyObjId.ToString & " innerdia:" & innerDia.ToString & " closestorlarger:" & ClosestOrLarger.ToString)

        If PartListItems Is Nothing Then
            Dim doc As CivilDocument = CivilApplication.ActiveDocument
            PartListItems = doc.GetPartsLists()
        End If
        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - partListItems Count:" & PartListItems.Count.ToString)

        ' The running nearest-smaller and nearest-larger values are shared across all parts lists.
        ' The result is therefore the best size across every list that holds this family id.
        For Each partListItem As PartsListItem In PartListItems
            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - partListItem " & partListItem.Name & " " & partListItem.ToString)

            For Each family As PartFamilyItem In partListItem.PipeList
                If family.ObjId = partFamilyObjId Then

                    DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -     family.ObjID:" & family.ObjId.ToString & " = My.objid:" & partFamilyObjId.ToString)
                    DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -     family:" & family.Name & " " & family.ToString & " Count of Sizes:" & family.Sizes.Count.ToString)

                    ' Sizes are loaded only when the family item has none yet. They stay in
                    ' PartListItems for later calls on this instance.
                    If family.Sizes.Count = 0 Then
                        Dim doc As CivilDocument = CivilApplication.ActiveDocument
                        doc.GetPipePartSizes(partFamilyObjId, family)
                        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -     retrieved sizess:" & family.Sizes.Count.ToString)
                    End If
                    For Each partSize As PartSizeItem In family.Sizes

                        DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -         size " & partSize.Name & " " & partSize.InnerDia.ToString & " (" & innerDia.ToString & ") ")
                        ' An approximate match returns at once, before the remaining lists are
                        ' scanned. The ElseIf branches then see only sizes that are clearly
                        ' smaller or larger.
                        If innerDia.ApproximatelyEquals(partSize.InnerDia) Then 'exact match
                            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - ending. FOUND MATCHING SIZE")
                            Return partSize.ObjId
                        ElseIf partSize.InnerDia < innerDia _
                            And partSize.InnerDia > minDiameterLteReq Then
                            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -         marked as size before")
                            minDiameterLteReq = partSize.InnerDia
                            smallerObjId = partSize.ObjId
                        ElseIf partSize.InnerDia > innerDia _
                            And partSize.InnerDia < maxDiameterGteReq Then
                            DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -         marked as size after")
                            maxDiameterGteReq = partSize.InnerDia
                            largerObjId = partSize.ObjId
                        End If

                    Next
                End If
            Next


        Next
        'This call Uses CloserOrLarger value to setting
        If ClosestOrLarger.ToUpper = "CLOSE" Then
            ' If the family was not found or has no sizes, both ids are still Null and Null is
            ' returned.
            If smallerObjId = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing AFTER Diameter. Diameter BEFORE is null ObjectID. ")
                retObjID = largerObjId
            ElseIf largerObjId = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending.  Returing AFTER Diameter. Diameter AFTER is null ObjectID.")
                retObjID = smallerObjId
            ElseIf Math.Abs(minDiameterLteReq - innerDia) < Math.Abs(maxDiameterGteReq - innerDia) Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing BEFORE Diameter.   Before - Diam - After : " & minDiameterLteReq.ToString & " - " & innerDia.ToString & " - " & maxDiameterGteReq.ToString)
                retObjID = smallerObjId
            Else
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing AFTER Diameter.   Before - Diam - After : " & minDiameterLteReq.ToString & " - " & innerDia.ToString & " - " & maxDiameterGteReq.ToString)

                retObjID = largerObjId
            End If
        Else
            'check for nulls first
            If smallerObjId = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - ending.  Returing AFTER Diameter. Diameter BEFORE is null ObjectID. ")

                retObjID = largerObjId
            ElseIf largerObjId = ObjectId.Null Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending.  Returing AFTER Diameter. Diameter AFTER is null ObjectID.")
                retObjID = smallerObjId
            ElseIf Math.Abs(minDiameterLteReq - innerDia) < innerDia / 1000 Then
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter -  ending. Returing BEFORE Diameter.   Before - Diam - After : " & minDiameterLteReq.ToString & " - " & innerDia.ToString & " - " & maxDiameterGteReq.ToString)

                retObjID = smallerObjId
            Else
                DebugProc.ddebug(2, "GetPartSizeIdByInnerDiameter - close ending. Returing AFTER Diameter.   Before - Diam - After : " & minDiameterLteReq.ToString & " - " & innerDia.ToString & " - " & maxDiameterGteReq.ToString)

                retObjID = largerObjId

            End If
        End If


        'if could not find size
        Return retObjID
    End Function
    ''' <summary>
    ''' Returns the PartSizeItem from the available parts
    ''' </summary>
    ''' <param name="partFamilyObjId"></param>
    ''' <param name="innerHeight"></param>
    ''' <param name="innerWidth"></param>
    ''' <param name="useClosest">
    ''' True: closest same Height prioritizing InnerWidth over InnerHeight in finding "CLOSEST" size 
    ''' False: first same height larger width, else same height smaller width, else anything closest height then width
    ''' </param>
    ''' <returns></returns>
    Public Function GetPartSizeIdByInnerDiameterAndInnerWidth(partFamilyObjId As ObjectId, innerHeight As Double, innerWidth As Double, useClosest As Boolean) As PartSizeItem
        Dim retPartSizeItem As PartSizeItem
        Dim lstPartSizes As New List(Of PartSizeItem)
        Dim partFamilyName As String
        Dim currentPartSizeItem As PartSizeItem
        Dim nextPartSizeItem As PartSizeItem

        If PartListItems Is Nothing Then
            Dim doc As CivilDocument = CivilApplication.ActiveDocument
            PartListItems = doc.GetPartsLists()
        End If
        ' Families are matched by this name, not by id, so a family with the same name in any
        ' parts list is searched.
        partFamilyName = (TryCast(partFamilyObjId.GetObject(OpenMode.ForRead), PartFamily)).Name

        'first search for an exact match on the Width.
        For Each partListItem As PartsListItem In PartListItems

            For Each family As PartFamilyItem In partListItem.PipeList


                If family.Name = partFamilyName Then
                    If family.Sizes.Count = 0 Then
                        Dim doc As CivilDocument = CivilApplication.ActiveDocument
                        doc.GetPipePartSizes(family.ObjId, family)

                    End If
                    ' An exact match uses approximate equality on both width and height, and it
                    ' returns from the first family that has one.
                    Dim result = (From s In family.Sizes
                                  Where s.InnerWidth.ApproximatelyEquals(innerWidth) And s.Height.ApproximatelyEquals(innerHeight)
                                  Select s).FirstOrDefault()
                    If Not result Is Nothing Then
                        'we found an exact match return this
                        'otherwise continue with the FindPartSizeItem below
                        Return result
                    Else
                        ' Each matching family adds its own best candidate. The final pick is then
                        ' made among those candidates with the same rules.
                        currentPartSizeItem = FindPartSizeItem(family.Sizes, useClosest, innerHeight, innerWidth)
                        'create a new size list and add the current Item to the list
                        If Not currentPartSizeItem Is Nothing Then
                            lstPartSizes.Add(currentPartSizeItem)
                        End If

                    End If
                End If

            Next
        Next
        ' If no family matched or none gave a candidate, the list is empty and Nothing is
        ' returned.
        nextPartSizeItem = FindPartSizeItem(lstPartSizes, useClosest, innerHeight, innerWidth)
        If Not nextPartSizeItem Is Nothing Then
            retPartSizeItem = nextPartSizeItem
        Else
            retPartSizeItem = Nothing

        End If
        Return retPartSizeItem
    End Function
    ''' <summary>
    ''' Heights are compared here with exact equality. A height that matches only approximately is
    ''' treated as a different height.
    ''' </summary>
    Private Function FindPartSizeItem(ByRef prtSizeItems As List(Of PartSizeItem), useClosest As Boolean, innerHeight As Double, innerWidth As Double) As PartSizeItem

        If useClosest Then
            'closest same Height prioritizing InnerWidth over InnerHeight in finding "CLOSEST" size 
            'find smallest InnerWidth size that has the same height and innerwidth is greater than or Equal
            'Find smallest InnerWidth size that has the same height and that is less than the InnerWidth
            'find the closest height that is greater than or equal in Height to the pipe.


            'first closely match the width
            'next search for the pipes with a width less than or equal to the innerWidth
            'second look for just width


            Dim resultSameHeightGtEq = prtSizeItems _
                .Where(Function(s) s.Height = innerHeight) _
                .OrderBy(Function(s) Math.Abs(s.InnerWidth - innerWidth)) _
                .FirstOrDefault()

            If Not resultSameHeightGtEq Is Nothing Then

                Return resultSameHeightGtEq
            End If
            ' With no same-height size, the nearest height at or above the request is taken. If
            ' every height is lower, the nearest height overall is used.
            Dim resultHeightGtEqNextLargest = prtSizeItems _
                .Where(Function(s) s.Height >= innerHeight) _
                .OrderBy(Function(s) Math.Abs(s.Height - innerHeight)) _
                .FirstOrDefault()

            If resultHeightGtEqNextLargest Is Nothing Then
                resultHeightGtEqNextLargest = prtSizeItems _
                    .OrderBy(Function(s) Math.Abs(s.Height - innerHeight)) _
                    .FirstOrDefault()
                If resultHeightGtEqNextLargest Is Nothing Then
                    Return Nothing
                End If
            End If
            Dim currentHeight = resultHeightGtEqNextLargest.Height

            ' The size found above has currentHeight, so this query always returns a size and the
            ' Nothing below is reached only for an empty list.
            Dim resultNextHeightSameWidth = prtSizeItems _
                        .Where(Function(s) s.Height = currentHeight) _
                        .OrderBy(Function(s) Math.Abs(s.InnerWidth - innerWidth)) _
                        .FirstOrDefault()
            If Not resultNextHeightSameWidth Is Nothing Then
                Return resultNextHeightSameWidth
            End If
            Return Nothing
        Else 'get larger if possible
            'closest same Height prioritizing InnerHeight over InnerWidth in finding "larger" size 
            'find smallest height size that has the same height and innerWidth is greater than or Equal
            'Find smallest InnerWidth size that has the same height and that is less than the InnerWidth
            'find the closest height that is greater than or equal in Height to the pipe. that has an equal or greater Width

            'first closely match the width that has the same Height
            'next search for the pipes with a width Greater than or equal to the innerWidth
            'second look for just width

            'Search for any pipe that has matching Height and Greater than width
            Dim resultSameHeightGtEq = prtSizeItems _
                .Where(Function(s) s.Height = innerHeight And s.InnerWidth >= innerWidth) _
                .OrderBy(Function(s) Math.Abs(s.InnerWidth - innerWidth)) _
                .FirstOrDefault()

            If Not resultSameHeightGtEq Is Nothing Then

                Return resultSameHeightGtEq
            End If

            'Search for any pipe that is greater than or equal in height and higher in Width
            Dim resultHeightGtEqNextLargest = prtSizeItems _
                .Where(Function(s) s.Height >= innerHeight) _
                .OrderBy(Function(s) Math.Abs(s.Height - innerHeight)) _
                .FirstOrDefault()

            If resultHeightGtEqNextLargest Is Nothing Then
                resultHeightGtEqNextLargest = prtSizeItems _
                    .OrderBy(Function(s) Math.Abs(s.Height - innerHeight)) _
                    .FirstOrDefault()
                If resultHeightGtEqNextLargest Is Nothing Then
                    Return Nothing
                End If
            End If
            Dim currentHeight = resultHeightGtEqNextLargest.Height
            'Search for the same height but where that width is also higher than the height
            Dim resultNextHeightSameWidth = prtSizeItems _
                .Where(Function(s) s.Height = currentHeight) _
                .Where(Function(s) s.InnerWidth >= innerWidth) _
                .OrderBy(Function(s) Math.Abs(s.InnerWidth - innerWidth)) _
                .FirstOrDefault()
            If Not resultNextHeightSameWidth Is Nothing Then
                Return resultNextHeightSameWidth
            End If
            'not found
            Return Nothing
        End If
    End Function
    Public Function GetStructurePartSizeIdByInnerDiameter(partFamilyObjId As ObjectId, innerDia As Double, ClosestOrLarger As String) As ObjectId
        Dim retObjID As ObjectId
        'need to set smallerObjId and largerObjId to NULL objectId
        'otherwize when I compare a NULL objectid here, it doesn't come back Null
        'so when I entered ReturnObjId,  enter NULL
        Dim smallerObjId As New ObjectId
        Dim largerObjId As New ObjectId
        Dim minDiameterLteReq As Double = Double.MinValue
        Dim maxDiameterGteReq As Double = Double.MaxValue

        Dim doc As CivilDocument = CivilApplication.ActiveDocument

        Dim metricMultiplier As Double = 1
        If PartListItems Is Nothing Then
            PartListItems = doc.GetPartsLists
        End If
        If doc.IsMetricDrawing Then
            metricMultiplier = 1000
        End If


        For Each partListItem As PartsListItem In PartListItems

            For Each family As PartFamilyItem In partListItem.StructureList
                If family.ObjId = partFamilyObjId Then
                    If family.Sizes.Count = 0 Then
                        doc.GetStructurePartSizes(partFamilyObjId, family)
                    End If
                    For Each partSize As PartSizeItem In family.Sizes
                        ' Part sizes are scaled by metricMultiplier here, so in a metric drawing
                        ' innerDia is compared in part units divided by 1000. A 1200 size matches
                        ' a request of 1.2.
                        If innerDia.ApproximatelyEquals(partSize.InnerDia / metricMultiplier) Then 'exact match
                            Return partSize.ObjId
                        ElseIf partSize.InnerDia / metricMultiplier < innerDia _
                            And partSize.InnerDia / metricMultiplier > minDiameterLteReq Then
                            minDiameterLteReq = partSize.InnerDia / metricMultiplier
                            smallerObjId = partSize.ObjId
                        ElseIf partSize.InnerDia / metricMultiplier > innerDia _
                            And partSize.InnerDia / metricMultiplier < maxDiameterGteReq Then
                            maxDiameterGteReq = partSize.InnerDia / metricMultiplier
                            largerObjId = partSize.ObjId
                        End If

                    Next
                End If
            Next


        Next

        If ClosestOrLarger.ToUpper = "CLOSE" Then
            If smallerObjId = ObjectId.Null Then

                retObjID = largerObjId
            ElseIf largerObjId = ObjectId.Null Then

                retObjID = smallerObjId
            ElseIf Math.Abs(minDiameterLteReq - innerDia) < Math.Abs(maxDiameterGteReq - innerDia) Then
                retObjID = smallerObjId
            Else

                retObjID = largerObjId
            End If
        Else
            'check for nulls first
            If smallerObjId = ObjectId.Null Then
                retObjID = largerObjId
            ElseIf largerObjId = ObjectId.Null Then
                retObjID = smallerObjId
            ElseIf Math.Abs(minDiameterLteReq - innerDia) < innerDia / 1000 Then

                retObjID = smallerObjId
            Else

                retObjID = largerObjId

            End If
        End If


        'if could not find size
        Return retObjID
    End Function
    ''' <summary>
    ''' The write order here is the stored layout. Each value's position must match the index
    ''' ConvertStoredValues reads it from. New values go on the end, because drawings saved with
    ''' fewer entries are read through the Count checks there. The codes are AutoCAD result-buffer
    ''' types: 5006 is an ObjectId, 5001 a Double and 5005 text.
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
        rb.Add(New TypedValue(5001, DistanceAboveExistingPipe))
        rb.Add(New TypedValue(5005, DistanceAboveExistingTakenTo))
        rb.Add(New TypedValue(5005, DistanceAboveExistingTakenFrom))
        rb.Add(New TypedValue(5001, PipeInnerDiameterOrHeight))
        rb.Add(New TypedValue(5005, PrioritySlopeOrDistance))
        rb.Add(New TypedValue(5005, StructureBreakPipeNameDefault))
        rb.Add(New TypedValue(5006, StructureBreakPipeFamilyId))
        rb.Add(New TypedValue(5006, StructureBreakPipeSizeId))
        rb.Add(New TypedValue(5005, ShouldApplyPipeRules.ToString))
        Util.Write_To_Dictionary("Civil Essentials", PipeNetworkPartValuesKey, rb)

        ' ShouldAddStructure is kept under its own key, so it can be read without the full part
        ' list. GetShouldAddStructureVariableValue reads it back last and overrides any value set
        ' earlier.
        Dim rb2 As New ResultBuffer
        rb2.Add(New TypedValue(5005, ShouldAddStructure.ToString))
        Util.Write_To_Dictionary("Civil Essentials", PipeNetworkShouldAddStructureKey, rb2)
    End Sub
End Class
