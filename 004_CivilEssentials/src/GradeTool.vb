' Grades between up to three picked points, each either an AutoCAD block reference or a Civil 3D
' COGO point: Block_1 is the start, Block_2 the intermediate point and Block_3 the end used by the
' three-point modes. The pick methods read each point's plan location and elevation into a
' GT_Block, and ApplyGradeOptionToVariables derives distances, deltas and grades according to
' GradeOption. UpdateBlocks then writes elevations and positions back to the drawing, rebuilds
' slope labels and relationships, and saves every value to the "PlaceBlock" dictionary under a key
' built from point handles; Reset reads that record back for the same points. The dialog-facing
' methods (HoldElevation, CloseFields2_3, Interpolate) exchange grades with the GradeClass fields
' made by CreateGradeFields. Option Compare Text makes every string "=" here case-insensitive,
' including the GradeOption, UseBlock and DXF class name checks.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports CivilEssentials.Org.Mentalis.Files

''' <summary>
''' The public properties form shared state: the pick, compute, update, save and restore methods
''' read and overwrite them, so the order of calls decides which values are current.
''' </summary>
Public Class GradeTool
  ''' <summary>
  ''' Compared in UpdateTheBlocks and LabelGradeReactor: "classic" selects LabelGradeClassic,
  ''' "leader" selects leader labels, and any other value, including the ini default "block",
  ''' selects block labels.
  ''' </summary>
  Public Property UseBlock As String
  ''' <summary>
  ''' UpdateTheBlocks adds or deletes grade relationships only when this equals 1; the ini default
  ''' is 2.
  ''' </summary>
  Public Property LoadOnStartup As Integer
  Public Property Block_1 As GT_Block
  ''' <summary>
  ''' Grades are percentages, deltas are elevation differences (later point minus earlier) and
  ''' distances are plan distances from DistanceBetween.
  ''' </summary>
  Public Property Block_1_2_Grade As Double
  Public Property Block_1_2_Delta As Double
  Public Property Block_1_2_Distance As Double
  Public Property Block_1_3_Distance As Double

  Public Property Block_2 As GT_Block
  Public Property Block_2_3_Grade As Double
  Public Property Block_2_3_Delta As Double
  Public Property Block_2_3_Distance As Double
  Public Property Block_3 As GT_Block
  ''' <summary>
  ''' Gates all label work in LabelGradeReactor and LabelGradeClassic; it is only set from a stored
  ''' record in the shown code.
  ''' </summary>
  Public Property IsLabelGrade As Boolean
  Public Property ShowDistance As Boolean
  Public Property ShowPercent As Boolean
  Public Property ShowGrade As Boolean
  Public Property ShowAtSymbol As Boolean
  Public Property ShowDelta As Boolean
  Public Property LeaderLength As Double
  Public Property LeaderArrow As Double
  Public Property TextSize As Double
  ''' <summary>
  ''' Curve along which block 2 is placed when IsPolyline is also True; ObjectId.Null means block 2
  ''' is placed on the straight line from block 1 toward block 3.
  ''' </summary>
  Public Property ReferenceLineObjId As ObjectId
  Public Property IsPolyline As Boolean
  ''' <summary>
  ''' The code tests for "No Break", "Hold Grade", "Hold Delta", "Interpolate", "Hold Distance" and
  ''' "Hold Elevation"; the last three are the modes that use Block_3.
  ''' </summary>
  Public Property GradeOption As String
  Public Property Block2fixed_AfterDialog As Boolean
  ''' <summary>
  ''' Id of a block 2 that the tool itself treats as its own; UpdateTheBlocks erases that entity
  ''' once a different block 2 replaces it.
  ''' </summary>
  Public Property NewlyAddedBlock2 As ObjectId
  ''' <summary>
  ''' Keys returned by the relationship helpers for the 1-2 and 2-3 slope labels; a non-empty key
  ''' means a label exists that must be deleted before a new one is made.
  ''' </summary>
  Public Property NewlyAdded1_2GradeLabel As String
  Public Property NewlyAdded2_3GradeLabel As String
  Public Property ShowArrow As Boolean
  Public Property Default_Distance As Double
  Public Property Default_Grade As Double
  ''' <summary>
  ''' Total distance from block 1 to the end point, kept while Interpolate, HoldElevation and
  ''' CloseFields2_3 move points between the block 2 and block 3 slots.
  ''' </summary>
  Public Property Original_Distance As Double
  Public Property IsDirty As Boolean
  Public Property WhichField As String
  Public Property Grade1_2Field As GradeClass
  Public Property Grade2_3Field As GradeClass
  ''' <summary>
  ''' Decimal places: SlopeRounding goes to the grade fields and Interpolate, ElevRounding to
  ''' elevation writes and the No Break restore.
  ''' </summary>
  Public Property SlopeRounding As Integer = 4
  Public Property ElevRounding As Integer = 3
  Public Property DistanceRounding As Integer = 3
  ''' <summary>
  ''' Loads display settings from menusettings.ini, found through the host's file search for the
  ''' current drawing.
  ''' </summary>
  Public Sub New()
    Dim sFile As String
    Dim cDb As Database = ceDatabase.GetCurDwg()
    Try
      ' A failed search raises a runtime exception, which is caught so the constructor still
      ' finishes with an empty path.
      sFile = HostApplicationServices.Current.FindFile("menusettings.ini", cDb, FindFileHint.Default)
    Catch ex As Autodesk.AutoCAD.Runtime.Exception
      sFile = ""
    End Try
    Block_1 = New GT_Block()
    Block_2 = New GT_Block()
    Block_3 = New GT_Block()
    ' Each flag is True only when the stored text is exactly "1"; any other text gives False.
    UseBlock = ReadSetting("Grade Tool", "Use Block or Leader", sFile, "block")
    ShowDistance = ReadSetting("Grade Tool", "Show Distance", sFile, "0") = "1"
    ShowPercent = ReadSetting("Grade Tool", "Show Grade", sFile, "1") = "1"
    ShowAtSymbol = ReadSetting("Grade Tool", "Show @", sFile, "0") = "1"
    ShowDelta = ReadSetting("Grade Tool", "Show Delta", sFile, "0") = "1"
    LeaderLength = ReadSetting("Grade Tool", "Leader Length", sFile, "7.5").ToDouble()
    LeaderArrow = ReadSetting("Grade Tool", "Leader Arrow", sFile, "1").ToDouble()
    TextSize = ReadSetting("Grade Tool", "Text Size", sFile, "1").ToDouble
    LoadOnStartup = ReadSetting("LoadOnStartup", "LoadReactors", sFile, "2").ToInteger()
    ' Fixed defaults used when a new intermediate point is made: 10 drawing units at 3 percent.
    Default_Distance = 10.0
    Default_Grade = 3.0
  End Sub
  ''' <summary>
  ''' Opens a new IniReader on each call and returns the stored text, or the given default when
  ''' ReadString returns Nothing.
  ''' </summary>
  Private Function ReadSetting(section As String, entry As String, filename As String, defaultval As String) As String
    Dim ini As New IniReader(filename)
    Dim temp As Object = ini.ReadString(section, entry)
    If temp Is Nothing Then
      Return defaultval
    Else
      Return CStr(temp)
    End If
  End Function
  ''' <summary>
  ''' Must run before HoldElevation, CloseFields2_3, Interpolate or
  ''' Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3, since they read and write Grade1_2Field
  ''' and Grade2_3Field.
  ''' </summary>
  Public Sub CreateGradeFields(ByRef txtGrade1_2 As System.Windows.Forms.TextBox, ByRef lblGrade1_2 As System.Windows.Forms.Label, ByRef lblGrade1_2b As System.Windows.Forms.Label, ByRef txtGrade2_3 As System.Windows.Forms.TextBox, ByRef lblGrade2_3a As System.Windows.Forms.Label, ByRef lblGrade2_3b As System.Windows.Forms.Label)
    Grade1_2Field = New GradeClass(txtGrade1_2, lblGrade1_2, lblGrade1_2b, SlopeRounding)
    Grade2_3Field = New GradeClass(txtGrade2_3, lblGrade2_3a, lblGrade2_3b, SlopeRounding)
  End Sub
  ''' <summary>
  ''' Values are derived first so the drawing gets current numbers; the record is saved after
  ''' UpdateTheBlocks, so its key uses the block 2 id as it stands after that method may have
  ''' replaced it.
  ''' </summary>
  Public Sub UpdateBlocks()
    ApplyGradeOptionToVariables()
    UpdateTheBlocks()
    SavePlaceBlockData()
    ' Redraws the screen so moved points and new labels show without a regen.
    Autodesk.AutoCAD.Internal.Utils.FlushGraphics()
  End Sub
  ''' <summary>
  ''' Reloads the record saved for the current pair of points, keyed the same way SavePlaceBlockData
  ''' keys it.
  ''' </summary>
  Public Sub Reset()
    RestorePreviousPlaceBlockData()
  End Sub
  Public Sub PlaceBlock(ByRef defaultOption As String, ByRef defaultSlope As Double, ByRef defaultDistance As Double, ByRef defaultDelta As String)
    PlaceBlockCore(defaultOption, defaultSlope, defaultDistance, defaultDelta)
  End Sub
  Public Sub PlaceBlockCore(ByRef defaultOption As String, ByRef defaultSlope As Double, ByRef defaultDistance As Double, ByRef defaultDelta As String)
    Dim cVer As Double
    cVer = Application.Version.Major()
    If cVer = 18.1 Then
      PlaceBlock(defaultOption, defaultSlope, defaultDistance, defaultDelta)
    Else
      NewPlaceBlock(defaultOption, defaultSlope, defaultDistance, defaultDelta)
    End If
  End Sub
  ''' <summary>
  ''' Repeats the pick cycle until a pick of block 1 or block 2 ends with no point; each pass resets
  ''' the working values from the given defaults and turns off distance, @ and delta display.
  ''' </summary>
  Public Sub NewPlaceBlock(ByRef defaultOption As String, ByRef defaultSlope As Double, ByRef defaultDistance As Double, ByRef defaultDelta As String)
    Do '(while true)
      ReferenceLineObjId = ObjectId.Null
      IsPolyline = False
      Block_1_2_Distance = defaultDistance
      Block_1_2_Grade = defaultSlope
      GradeOption = defaultOption
      ShowDistance = False
      ShowAtSymbol = False
      ShowDelta = False
      Dim cDoc = Application.DocumentManager.MdiActiveDocument
      ' In a layout the editor is switched to paper space before picking begins.
      If cDoc.IsInLayout Then
        cDoc.Editor.SwitchToPaperSpace()
      End If

      ' After both picks, block 3 data is cleared and the two-point values are derived again;
      ' nothing is written to the drawing inside this loop.
      If Not PickBlock1() Then Exit Do
      If Not PickBlock2() Then Exit Do
      ' Assigning Nothing gives ObjectId.Null, 0 for the doubles and the origin for the Point3d.
      Block_3.ObjId = Nothing
      Block_2_3_Grade = Nothing
      Block_2_3_Distance = Nothing
      Block_2_3_Delta = Nothing
      Block_3.Elevation = Nothing
      Block_3.Location = Nothing
      GradeOption = defaultOption
      ApplyGradeOptionToVariables()
    Loop
  End Sub
  ''' <summary>
  ''' Reads the picked point into Block_1 and derives the 1-2 values against whatever Block_2
  ''' currently holds.
  ''' </summary>
  Public Function PickBlock1() As Boolean
    Dim cDoc = Application.DocumentManager.MdiActiveDocument
    Dim ed = cDoc.Editor
    Using cDoc.LockDocument
      Using Tran As Transaction = cDoc.TransactionManager.StartTransaction
        Dim tempObjId As ObjectId
        tempObjId = ed.GetBlock("Select first block: ")
        ' Block_1.ObjId is only replaced on a non-null pick, so the returned value reflects an
        ' earlier block 1 when this pick yields Null and returns True in that case.
        If Not tempObjId = Nothing Then
          Block_1.ObjId = tempObjId
          GetBlockOrAeccPointInformation(Block_1)
          ' Forgets any block and labels made for an earlier set, so UpdateTheBlocks will not
          ' erase or delete them for this new set.
          NewlyAddedBlock2 = Nothing
          NewlyAdded1_2GradeLabel = ""
          NewlyAdded2_3GradeLabel = ""
          UpdatePickedDistance1_2()
        End If
        Tran.Commit()
      End Using
    End Using
    Return Not Block_1.ObjId = Nothing
  End Function
  ''' <summary>
  ''' Assigns the pick straight to Block_2.ObjId, so a pick that yields Null clears block 2 and
  ''' returns False.
  ''' </summary>
  Public Function PickBlock2() As Boolean
    Dim doc = Application.DocumentManager.MdiActiveDocument
    Dim ed = doc.Editor
    Using doc.LockDocument
      Using Tran As Transaction = doc.TransactionManager.StartTransaction
        Block_2.ObjId = ed.GetBlock("Select next block: ")
        If Not Block_2.ObjId.IsNull Then
          GetBlockOrAeccPointInformation(Block_2)
          ' In the three-point modes a picked block 2 is marked fixed: its plan position is kept
          ' and distances are measured through it.
          Block_2.IsFixed = GradeOption = "Interpolate" Or GradeOption = "Hold Distance" Or GradeOption = "Hold Elevation"
          NewlyAddedBlock2 = Nothing
          NewlyAdded1_2GradeLabel = ""
          NewlyAdded2_3GradeLabel = ""
          UpdatePickedDistance1_2()
          UpdatePickedDistance2_3()
        End If
        Tran.Commit()
      End Using
    End Using
    Return Not Block_2.ObjId.IsNull
  End Function
  ''' <summary>
  ''' Works like PickBlock2 for the end point and also updates the 1-3 distance.
  ''' </summary>
  Public Function PickBlock3() As Boolean
    Dim cDoc = Application.DocumentManager.MdiActiveDocument
    Dim ed = cDoc.Editor
    Using cDoc.LockDocument
      Using Tran As Transaction = cDoc.TransactionManager.StartTransaction
        Block_3.ObjId = ed.GetBlock("Select next block: ")
        If Not Block_3.ObjId = Nothing Then
          GetBlockOrAeccPointInformation(Block_3)
          UpdatePickedDistance2_3()
          UpdatePickedDistance1_3()
        End If
        Tran.Commit()
      End Using
    End Using
    Return Not Block_3.ObjId = Nothing
  End Function
  ''' <summary>
  ''' Example: block 1 at (0,0) elevation 100 and block 2 at (30,40) elevation 102.5 give distance
  ''' 50, delta 2.5 and grade 5. Coincident points give a zero distance, and the Double division
  ''' then yields infinity or NaN, not an exception.
  ''' </summary>
  Private Sub UpdatePickedDistance1_2()
    Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
    Block_1_2_Delta = Block_2.Elevation - Block_1.Elevation
    Block_1_2_Grade = Block_1_2_Delta / Block_1_2_Distance * 100
    Block_1_3_Distance = DistanceBetween(Block_1.Location, Block_3.Location)
  End Sub
  ''' <summary>
  ''' With no block 3 the 2-3 values are zeroed, so a two-point set stores zeros for them.
  ''' </summary>
  Private Sub UpdatePickedDistance2_3()
    If Block_3.ObjId.IsNull Then
      Block_2_3_Distance = 0
      Block_2_3_Delta = 0
      Block_2_3_Grade = 0
      Exit Sub
    End If
    Block_2_3_Distance = DistanceBetween(Block_2.Location, Block_3.Location)
    Block_2_3_Delta = Block_3.Elevation - Block_2.Elevation
    Block_2_3_Grade = Block_2_3_Delta / Block_2_3_Distance * 100
  End Sub
  Private Sub UpdatePickedDistance1_3()
    Block_1_3_Distance = DistanceBetween(Block_1.Location, Block_3.Location)
  End Sub
  ''' <summary>
  ''' The key joins hexadecimal handles with a dash: block 1 with block 3 when block 3 is set,
  ''' otherwise block 1 with block 2; handles 2A3 and 2B7 give "2A3-2B7".
  ''' </summary>
  Public Sub SavePlaceBlockData()
    Dim doc = Application.DocumentManager.MdiActiveDocument
    Using doc.LockDocument
      Dim dataKey = ""
      If Not Block_3.ObjId.IsNull Then
        dataKey = Block_1.ObjId.Handle.ToString & "-" & Block_3.ObjId.Handle.ToString
      Else
        dataKey = Block_1.ObjId.Handle.ToString & "-" & Block_2.ObjId.Handle.ToString
      End If
      WriteParameters(dataKey)
    End Using
  End Sub
  ''' <summary>
  ''' Builds a flat list of name/value pairs: each name is a text item with DXF code 1, followed by
  ''' its value as code 40 (real), 290 (boolean), 1 (text) or 5 (handle). UnloadParametersForDialog
  ''' depends on this strict alternation.
  ''' </summary>
  Private Sub WriteParameters(ByVal dataKey As String)
    Dim vlaData As ResultBuffer = New ResultBuffer()
    vlaData.Add(New TypedValue(1, "Block_1.Elevation"))
    vlaData.Add(New TypedValue(40, Block_1.Elevation))
    vlaData.Add(New TypedValue(1, "GT_Block_1_2_Grade"))
    vlaData.Add(New TypedValue(40, Block_1_2_Grade))
    vlaData.Add(New TypedValue(1, "GT_Block_1_2_Delta"))
    vlaData.Add(New TypedValue(40, Block_1_2_Delta))
    vlaData.Add(New TypedValue(1, "GT_Block_1_2_Distance"))
    vlaData.Add(New TypedValue(40, Block_1_2_Distance))

    vlaData.Add(New TypedValue(1, "Block_2.Elevation"))
    vlaData.Add(New TypedValue(40, Block_2.Elevation))
    vlaData.Add(New TypedValue(1, "GT_Block_2_3_Grade"))
    vlaData.Add(New TypedValue(40, Block_2_3_Grade))
    vlaData.Add(New TypedValue(1, "GT_Block_2_3_Delta"))
    vlaData.Add(New TypedValue(40, Block_2_3_Delta))
    vlaData.Add(New TypedValue(1, "GT_Block_2_3_Distance"))
    vlaData.Add(New TypedValue(40, Block_2_3_Distance))

    vlaData.Add(New TypedValue(1, "Block_3.Elevation"))
    vlaData.Add(New TypedValue(40, Block_3.Elevation))
    vlaData.Add(New TypedValue(1, "GT_Block_1_3_Distance"))
    vlaData.Add(New TypedValue(40, Block_1_3_Distance))

    vlaData.Add(New TypedValue(1, "GT_LeaderLength"))
    vlaData.Add(New TypedValue(40, LeaderLength))
    vlaData.Add(New TypedValue(1, "GT_LeaderArrow"))
    vlaData.Add(New TypedValue(40, LeaderArrow))
    vlaData.Add(New TypedValue(1, "GT_TextSize"))
    vlaData.Add(New TypedValue(40, TextSize))
    vlaData.Add(New TypedValue(1, "GT_LabelGrade"))
    vlaData.Add(New TypedValue(290, IsLabelGrade))
    vlaData.Add(New TypedValue(1, "GT_ShowPercent"))
    vlaData.Add(New TypedValue(290, ShowPercent))
    vlaData.Add(New TypedValue(1, "GT_ShowAtSymbol"))
    vlaData.Add(New TypedValue(290, ShowAtSymbol))
    vlaData.Add(New TypedValue(1, "GT_ShowDelta"))
    vlaData.Add(New TypedValue(290, ShowDelta))
    vlaData.Add(New TypedValue(1, "GT_ShowDistance"))
    vlaData.Add(New TypedValue(290, ShowDistance))
    vlaData.Add(New TypedValue(1, "GT_GradeOption"))
    vlaData.Add(New TypedValue(1, GradeOption))
    vlaData.Add(New TypedValue(1, "GT_Default_Distance"))
    vlaData.Add(New TypedValue(40, Default_Distance))
    vlaData.Add(New TypedValue(1, "GT_Default_Grade"))
    vlaData.Add(New TypedValue(40, Default_Grade))
    vlaData.Add(New TypedValue(1, "GT_isPL"))
    vlaData.Add(New TypedValue(290, IsPolyline))
    vlaData.Add(New TypedValue(1, "UseBlock"))
    vlaData.Add(New TypedValue(1, UseBlock))
    vlaData.Add(New TypedValue(1, "Block_2.Location_fixed"))
    vlaData.Add(New TypedValue(290, Block_2.IsFixed))
    vlaData.Add(New TypedValue(1, "GT_Block_1"))
    ' Handles are stored, not ObjectIds, because a handle stays the same after the drawing is
    ' closed and reopened.
    vlaData.Add(New TypedValue(5, Block_1.ObjId.Handle))
    vlaData.Add(New TypedValue(1, "GT_Block_2"))
    vlaData.Add(New TypedValue(5, Block_2.ObjId.Handle))
    vlaData.Add(New TypedValue(1, "GT_Block_3"))
    vlaData.Add(New TypedValue(5, Block_3.ObjId.Handle))
    vlaData.Add(New TypedValue(1, "GT_NewlyAdded1_2GradeLabel"))
    vlaData.Add(New TypedValue(1, NewlyAdded1_2GradeLabel))
    vlaData.Add(New TypedValue(1, "GT_NewlyAdded2_3GradeLabel"))
    vlaData.Add(New TypedValue(1, NewlyAdded2_3GradeLabel))
    vlaData.Add(New TypedValue(1, "GT_ReferenceLine"))
    vlaData.Add(New TypedValue(5, ReferenceLineObjId.Handle))
    ' The pairs go into the "PlaceBlock" dictionary under the computed key, so a later save for
    ' the same pair of points replaces the earlier record.
    Util.Write_To_Dictionary("PlaceBlock", dataKey, vlaData)
  End Sub
  ''' <summary>
  ''' Builds the same key as SavePlaceBlockData, loads the stored values, then re-reads point data
  ''' from the drawing so positions follow any edits made since the save.
  ''' </summary>
  Public Function RestorePreviousPlaceBlockData() As Boolean
    Dim sKey As String = ""
    If Block_3.ObjId <> ObjectId.Null Then
      sKey = Block_1.ObjId.Handle.ToString & "-" & Block_3.ObjId.Handle.ToString
    Else
      sKey = Block_1.ObjId.Handle.ToString & "-" & Block_2.ObjId.Handle.ToString
    End If
    Dim foundData As ResultBuffer = Nothing
    Try
      ' Any read failure is swallowed, which leaves foundData as Nothing; the stored values are
      ' then skipped but the points are still re-read.
      foundData = Util.Read_From_Dictionary("PlaceBlock", sKey)
    Catch
    End Try
    Dim tempNorthing As Double
    Dim tempLocation As Point3d
    If foundData IsNot Nothing Then
      UnloadParametersForDialog(foundData)
      ' In the three-point modes the stored block 2 id moves into the block 3 slot. Block_2 is
      ' re-read from the drawing but keeps the stored elevation and the location it held before
      ' the re-read, and it is marked not fixed and as the tool's own block 2.
      If GradeOption = "Interpolate" Or GradeOption = "Hold Distance" Or GradeOption = "Hold Elevation" Then
        If Not Block_2.ObjId.IsNull Then
          tempNorthing = Block_2.Elevation
          tempLocation = Block_2.Location
          Block_3.ObjId = Block_2.ObjId
          Block_3.Location = Block_2.Location
          GetBlockOrAeccPointInformation(Block_2)
          Block_2.Elevation = tempNorthing
          Block_2.Location = tempLocation
          NewlyAddedBlock2 = Block_2.ObjId
          Block_2.IsFixed = False
        End If
      Else
        ' Two-point modes carry no end point, so all block 3 values are cleared.
        NewlyAddedBlock2 = Nothing
        Block_3.ObjId = Nothing
        Block_2_3_Grade = Nothing
        Block_2_3_Distance = Nothing
        Block_2_3_Delta = Nothing
        Block_3.Elevation = Nothing
        Block_3.Location = Nothing
      End If
    End If
    ' Block 1 always comes from the drawing, overriding the stored Block_1.Elevation.
    GetBlockOrAeccPointInformation(Block_1)
    If GradeOption = "Interpolate" Or GradeOption = "Hold Distance" Or GradeOption = "Hold Elevation" Then
      GetBlockOrAeccPointInformation(Block_3)
    End If
    ' No Break keeps the stored block 2 elevation, rounded to ElevRounding places (101.23456 with
    ' 3 becomes 101.235), while the location is taken from the drawing.
    If GradeOption = "No Break" Then
      tempNorthing = Block_2.Elevation
      GetBlockOrAeccPointInformation(Block_2)
      Block_2.Elevation = tempNorthing
      Block_2.Elevation = Math.Round(tempNorthing, ElevRounding)
    End If
    ' With no block 2 there is nothing for UpdateTheBlocks to erase, so the newly added id is
    ' cleared before that method creates a block 2.
    If Block_2.ObjId.IsNull And (GradeOption = "Interpolate" Or GradeOption = "Hold Distance" Or GradeOption = "Hold Elevation") Then
      NewlyAddedBlock2 = ObjectId.Null
    End If
  End Function
  ''' <summary>
  ''' Walks the list two items at a time, reading each even item as a name and the next as its
  ''' value. Unknown names are skipped, a repeated name keeps its last value, and a list with an odd
  ''' count throws when its last name matches a known key.
  ''' </summary>
  Public Sub UnloadParametersForDialog(ByRef foundData As ResultBuffer)
    Dim llddata = foundData.AsArray().ToList()
    For ctr As Integer = 0 To llddata.Count - 1 Step 2
      Dim kvp As TypedValue = llddata(ctr)
      Dim tvKey As String = kvp.Value.ToString()
      If tvKey = "Block_1.Elevation" Then
        Block_1.Elevation = CDbl(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_Block_1_2_Grade" Then
        Block_1_2_Grade = CDbl(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_Block_1_2_Delta" Then
        Block_1_2_Delta = CDbl(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_Block_1_2_Distance" Then
        Block_1_2_Distance = CDbl(llddata(ctr + 1).Value)

      ElseIf tvKey = "Block_2.Elevation" Then
        Block_2.Elevation = CDbl(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_Block_2_3_Grade" Then
        Block_2_3_Grade = CDbl(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_Block_2_3_Delta" Then
        Block_2_3_Delta = CDbl(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_Block_2_3_Distance" Then
        Block_2_3_Distance = CDbl(llddata(ctr + 1).Value)

      ElseIf tvKey = "Block_3.Elevation" Then
        Block_3.Elevation = CDbl(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_LeaderLength" Then
        LeaderLength = CDbl(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_LeaderArrow" Then
        LeaderArrow = CDbl(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_TextSize" Then
        TextSize = CDbl(llddata(ctr + 1).Value)

      ElseIf tvKey = "GT_LabelGrade" Then
        IsLabelGrade = CBool(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_ShowPercent" Then
        ShowPercent = CBool(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_ShowAtSymbol" Then
        ShowAtSymbol = CBool(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_ShowDelta" Then
        ShowDelta = CBool(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_ShowDistance" Then
        ShowDistance = CBool(llddata(ctr + 1).Value)

      ElseIf tvKey = "GT_GradeOption" Then
        GradeOption = CStr(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_Block_2" Then
        ' Only block 2's handle is read back; block 1 and block 3 keep their current ids.
        Block_2.ObjId = CStr(llddata(ctr + 1).Value).ToObjectId
      ElseIf tvKey = "GT_isPL" Then
        IsPolyline = CBool(llddata(ctr + 1).Value)
      ElseIf tvKey = "Block_2.Location_fixed" Then
        Block2fixed_AfterDialog = CBool(llddata(ctr + 1).Value)

      ElseIf tvKey = "GT_NewlyAdded1_2GradeLabel" Then
        NewlyAdded1_2GradeLabel = CStr(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_NewlyAdded2_3GradeLabel" Then
        NewlyAdded2_3GradeLabel = CStr(llddata(ctr + 1).Value)
      ElseIf tvKey = "GT_ReferenceLine" Then
        ReferenceLineObjId = CStr(llddata(ctr + 1).Value).ToObjectId()
      End If
    Next
  End Sub
  ''' <summary>
  ''' Each mode holds some values and derives the rest; the modes are tested in sequence, so only
  ''' the matching block runs. The three-point modes share the total path length and delta computed
  ''' before their own blocks.
  ''' </summary>
  Public Sub ApplyGradeOptionToVariables()
    ' No Break takes every value from the two point positions, as UpdatePickedDistance1_2 does.
    If GradeOption = "No Break" Then
      Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
      Block_1_2_Delta = Block_2.Elevation - Block_1.Elevation
      Block_1_2_Grade = Block_1_2_Delta / Block_1_2_Distance * 100
      ClearBlock3Data()
    End If
    ' Holds the grade: with grade 2 and distance 50 the delta is 1.0, so block 2 sits 1.0 above
    ' block 1.
    If GradeOption = "Hold Grade" Then
      Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
      Block_1_2_Delta = Block_1_2_Grade / 100 * Block_1_2_Distance
      Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta
      ClearBlock3Data()
    End If
    ' Holds the delta: a delta of 1.5 over distance 50 gives grade 3.
    If GradeOption = "Hold Delta" Then
      Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
      Block_1_2_Grade = Block_1_2_Delta / Block_1_2_Distance * 100
      Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta
      ClearBlock3Data()
    End If
    Dim n_point2_distance As Double = 0
    Dim n_point2_delta As Double = 0
    If GradeOption = "Interpolate" Or GradeOption = "Hold Distance" Or GradeOption = "Hold Elevation" Then
      ' A fixed block 2 makes the path bend there, so the total is the 1-2 plus 2-3 distance; an
      ' unfixed block 2 lies on the line, so the total is the straight 1-3 distance.
      If Block_2.IsFixed Then
        Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
        Block_2_3_Distance = DistanceBetween(Block_2.Location, Block_3.Location)
        n_point2_distance = Block_1_2_Distance + Block_2_3_Distance
        Block_1_3_Distance = DistanceBetween(Block_1.Location, Block_3.Location)
        n_point2_delta = Block_3.Elevation - Block_1.Elevation
      Else
        n_point2_distance = DistanceBetween(Block_1.Location, Block_3.Location)
        n_point2_delta = Block_3.Elevation - Block_1.Elevation
      End If
    End If
    ' Interpolate uses one grade over the whole path: elevations 100 and 103 over 60 give 5
    ' percent; with a 1-2 distance of 20, block 2 gets delta 1 and elevation 101, and the last 40
    ' units rise 2.
    If GradeOption = "Interpolate" Then
      Block_1_2_Grade = n_point2_delta / n_point2_distance * 100
      Block_1_2_Delta = Block_1_2_Distance * (Block_1_2_Grade / 100)
      Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta
      If Block_2.IsFixed = False Then
        ' Block 2 is passed ByRef as a property, so Visual Basic copies the point set by
        ' PolarAngleAlignment back into Block_2.Location after the call.
        If IsPolyline And ReferenceLineObjId <> ObjectId.Null Then
          PolarAngleAlignment(Block_1.Location, Block_3.Location, ReferenceLineObjId, Block_1_2_Distance, Block_2.Location)
        Else
          Dim angleTotal As Double = AngleBetweenPoints(Block_1.Location, Block_3.Location)
          Block_2.Location = PolarPoint(Block_1.Location, angleTotal, Block_1_2_Distance)
        End If
      End If
      Block_2_3_Grade = Block_1_2_Grade
      Block_2_3_Distance = n_point2_distance - Block_1_2_Distance
      Block_2_3_Delta = Block_2_3_Distance * (Block_2_3_Grade / 100)
    End If
    ' Holds the 1-2 distance and grade, and the 2-3 segment absorbs the rest: elevations 100 and
    ' 103, total 60, distance 20 at 2 percent give block 2 elevation 100.4, then delta 2.6 over
    ' 40, which is 6.5 percent.
    If GradeOption = "Hold Distance" Then
      If Block_2.IsFixed = False Then
        If IsPolyline And ReferenceLineObjId <> ObjectId.Null Then
          PolarAngleAlignment(Block_1.Location, Block_3.Location, ReferenceLineObjId, Block_1_2_Distance, Block_2.Location)
        Else
          Dim angleTotal As Double = AngleBetweenPoints(Block_1.Location, Block_3.Location)
          Block_2.Location = PolarPoint(Block_1.Location, angleTotal, Block_1_2_Distance)
        End If
      End If
      Block_1_2_Delta = Block_1_2_Distance * (Block_1_2_Grade / 100)
      Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta
      Block_2_3_Delta = Block_3.Elevation - Block_2.Elevation
      Block_2_3_Distance = n_point2_distance - Block_1_2_Distance
      Block_2_3_Grade = Block_2_3_Delta / Block_2_3_Distance * 100
    End If
    ' Holds block 2's elevation: for an unfixed block 2, the distance is delta divided by grade,
    ' so elevations 100 and 101 at 2 percent give 50. A grade of 0 gives an infinite distance.
    If GradeOption = "Hold Elevation" Then
      Block_1_2_Delta = Block_2.Elevation - Block_1.Elevation
      If Block_2.IsFixed = False Then
        Block_1_2_Distance = Block_1_2_Delta / (Block_1_2_Grade / 100)
      End If
      ' Unlike the other modes, placement here runs whether or not block 2 is fixed, so a fixed
      ' block 2 is also moved to that distance along the line or curve.
      If IsPolyline And ReferenceLineObjId <> ObjectId.Null Then
        PolarAngleAlignment(Block_1.Location, Block_3.Location, ReferenceLineObjId, Block_1_2_Distance, Block_2.Location)
      Else
        Dim angleTotal As Double = AngleBetweenPoints(Block_1.Location, Block_3.Location)
        Block_2.Location = PolarPoint(Block_1.Location, angleTotal, Block_1_2_Distance)
      End If
      Block_2_3_Delta = Block_3.Elevation - Block_2.Elevation
      Block_2_3_Distance = n_point2_distance - Block_1_2_Distance
      Block_2_3_Grade = Block_2_3_Delta / Block_2_3_Distance * 100
    End If
  End Sub
  ''' <summary>
  ''' Resets every block 3 value to its zero or Null default for the two-point modes.
  ''' </summary>
  Private Sub ClearBlock3Data()
    Block_3.ObjId = Nothing
    Block_3.Location = Nothing
    Block_2_3_Grade = Nothing
    Block_2_3_Distance = Nothing
    Block_2_3_Delta = Nothing
    Block_3.Elevation = Nothing
  End Sub
  ''' <summary>
  ''' Unhighlights and forgets the reference curve, then derives the values again so block 2 goes
  ''' back to straight-line placement.
  ''' </summary>
  Public Sub RemoveReferenceLine()
    If Not ReferenceLineObjId = Nothing Then
      Dim cDoc = Application.DocumentManager.MdiActiveDocument
      Dim ed = cDoc.Editor
      Using cDoc.LockDocument()
        Using Tran As Transaction = cDoc.TransactionManager.StartTransaction()
          ' GetObject here runs inside the transaction started above.
          Dim objEntity As Entity = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
          objEntity.Unhighlight()
          ReferenceLineObjId = ObjectId.Null
          IsPolyline = False
          ApplyGradeOptionToVariables()
          Tran.Commit()
        End Using
      End Using
      ReferenceLineObjId = ObjectId.Null
      IsPolyline = False
      ApplyGradeOptionToVariables()

    End If
  End Sub
  Public Sub Grades()
  End Sub
  ''' <summary>
  ''' Returns the plan distance, ignoring Z. For example, (0,0,5) to (3,4,9) gives 5.
  ''' </summary>
  Public Function DistanceBetween(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
    DistanceBetween = pt1.ToPoint2d().GetDistanceTo(pt2.ToPoint2d())
  End Function

  ''' <summary>
  ''' Pushes the computed values into the drawing in one transaction: elevations of all three
  ''' points, block 2 position, creation or replacement of block 2, slope labels, and finally grade
  ''' relationships.
  ''' </summary>
  Public Sub UpdateTheBlocks()
    Dim cDoc As Document = Application.DocumentManager.MdiActiveDocument
    Dim ed As Editor = cDoc.Editor
    Using cDoc.LockDocument()
      Using Tran As Transaction = cDoc.TransactionManager.StartTransaction()
        Dim tempObjId As ObjectId = Nothing
        DebugProc.ddebug(1, ("\n Function: GT_Update_The_Blocks, IsLayout: " & cDoc.IsInLayout.ToString))
        Dim gtBlock1 As New GT_Block(Block_1.ObjId)
        GetBlockOrAeccPointInformation(gtBlock1)
        ' Elevation is written only when the drawing value differs from the computed one, which
        ' avoids needless edits to unchanged points.
        If Not gtBlock1.Elevation.ApproximatelyEquals(Block_1.Elevation) Then
          Block_1.SetElevation(ElevRounding)
        End If
        tempObjId = Block_2.ObjId
        ' A missing block 2 can never be fixed.
        If tempObjId.IsNull Then Block_2.IsFixed = False
        ' When the tool's own earlier block 2 has been replaced by a different, non-null block 2,
        ' its labels are deleted and that earlier entity is erased.
        If Not NewlyAddedBlock2 = Nothing And Not NewlyAddedBlock2 = Block_2.ObjId AndAlso Not Block_2.ObjId = Nothing Then
          If Not String.IsNullOrEmpty(NewlyAdded1_2GradeLabel) Then
            Global_Relationship.DeleteARelationship(NewlyAdded1_2GradeLabel)
            NewlyAdded1_2GradeLabel = ""
          End If
          If Not String.IsNullOrEmpty(NewlyAdded2_3GradeLabel) Then
            Global_Relationship.DeleteARelationship(NewlyAdded2_3GradeLabel)
            NewlyAdded2_3GradeLabel = ""
          End If
          tempObjId = NewlyAddedBlock2
          tempObjId.GetObject(OpenMode.ForWrite).Erase()
          NewlyAddedBlock2 = Nothing
        End If
        Dim gtBlock2 As GT_Block
        tempObjId = Block_2.ObjId
        If Not tempObjId.IsNull Then
          gtBlock2 = New GT_Block(Block_2.ObjId)
          GetBlockOrAeccPointInformation(gtBlock2)
          If Not Block_2.Elevation.ApproximatelyEquals(gtBlock2.Elevation) Then
            Block_2.SetElevation(ElevRounding)
          End If
          ' The move happens only for plan shifts larger than 0.001.
          If DistanceBetween(Block_2.Location, gtBlock2.Location) > 0.001 Then
            MoveLocation(Block_2.ObjId, Block_2.Location.X, Block_2.Location.Y, Block_2.Location.Z)
          End If
        End If
        tempObjId = Block_2.ObjId
        ' When no block 2 exists, old labels are removed and MakeBlock2 is called, and its result
        ' is recorded as the tool's own block 2.
        If tempObjId.IsNull Then
          If Not String.IsNullOrEmpty(NewlyAdded1_2GradeLabel) Then
            Global_Relationship.DeleteARelationship(NewlyAdded1_2GradeLabel)
            NewlyAdded1_2GradeLabel = ""
          End If
          If Not String.IsNullOrEmpty(NewlyAdded2_3GradeLabel) Then
            Global_Relationship.DeleteARelationship(NewlyAdded2_3GradeLabel)
            NewlyAdded2_3GradeLabel = ""
          End If
          Block_2.ObjId = MakeBlock2()
          NewlyAddedBlock2 = Block_2.ObjId
        End If
        tempObjId = Block_3.ObjId
        ' Zero serves as the "no value" marker here, so block 3 is synced only when it has an id,
        ' a nonzero elevation and a nonzero 2-3 distance.
        If Not tempObjId.IsNull And Not Block_3.Elevation = 0 And Not Block_2_3_Distance = 0 Then
          Dim gtBlock3 As New GT_Block(Block_3.ObjId)
          GetBlockOrAeccPointInformation(gtBlock3)
          If Not gtBlock3.Elevation.ApproximatelyEquals(Block_3.Elevation) Then
            Block_3.SetElevation(ElevRounding)
          End If
        End If
        'Move the elev and slope labels
        If Not UseBlock = "classic" Then
          LabelGradeReactor(IsLabelGrade)
        Else
          LabelGradeClassic()
        End If
        ' Relationships are written only when this setting is 1 and no reference curve is in use.
        ' Nothing passed for a Double argument arrives as 0, so Hold Grade stores only a grade and
        ' Hold Delta only a delta.
        If LoadOnStartup = 1 Then
          If ReferenceLineObjId = Nothing Then
            If GradeOption = "Hold Grade" Then
              AddRelationship(Block_1.ObjId, Block_2.ObjId, Block_1_2_Grade, Nothing)
            End If
            If GradeOption = "Hold Delta" Then
              AddRelationship(Block_1.ObjId, Block_2.ObjId, Nothing, Block_1_2_Delta)
            End If
            If GradeOption = "Hold Distance" Or GradeOption = "Interpolate" Then
              AddRelationship(Block_1.ObjId, Block_2.ObjId, Block_1_2_Grade, Nothing)
            End If
            ' No Break removes block 2's "ELEV" relationship so it no longer follows block 1.
            If GradeOption = "No Break" Then
              DeleteRelationship(Block_2.ObjId, "Elev")
            End If
          End If
        End If
        Tran.Commit()
      End Using
    End Using
  End Sub
  ''' <summary>
  ''' The relationship key is the object's handle; the overload below appends "-" and the
  ''' upper-cased subkey, such as "2B7-ELEV", and ignores any exception during the delete.
  ''' </summary>
  Private Sub DeleteRelationship(ByRef objId As ObjectId)
    Dim startKey As String = objId.Handle.ToString
    Dim rel As New ceRelationShip(startKey)
    rel.Delete()
  End Sub
  Private Sub DeleteRelationship(ByRef objId As ObjectId, subKey As String)
    Dim startKey As String = objId.Handle.ToString & "-" & subKey.ToUpper
    Try
      Dim rel As New ceRelationShip(startKey)
      rel.Delete()
    Catch ex As System.Exception

    End Try
  End Sub
  ''' <summary>
  ''' Chooses the relationship constructor by the DXF class of each end: COGO point
  ''' ("AECC_COGO_POINT") or block reference ("INSERT"), with "elev" naming the attribute used for a
  ''' block. Any other pairing does nothing. The slope is converted from percent to a fraction, so 2
  ''' becomes 0.02.
  ''' </summary>
  Public Sub AddRelationship(ByRef firstPtObjId As ObjectId, ByRef secondPtObjId As ObjectId, ByRef relSlope As Double, ByRef relDelta As Double)
    Dim firstPtDxf As String = firstPtObjId.ObjectClass.DxfName
    Dim secondPtDxf As String = secondPtObjId.ObjectClass.DxfName
    Dim gradeVal As Double = relSlope / 100
    If firstPtDxf = "AECC_COGO_POINT" And secondPtDxf = "AECC_COGO_POINT" Then
      Dim aeccPoint1 As Autodesk.AECC.Interop.Land.AeccPoint = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
      Dim aeccPoint2 As Autodesk.AECC.Interop.Land.AeccPoint = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject
      Dim rel1 As New ceRelationShip(aeccPoint1, aeccPoint2, gradeVal, relDelta)
      rel1.WriteRelationship()
      rel1.UpdateTarget()
    ElseIf firstPtDxf = "AECC_COGO_POINT" And secondPtDxf = "INSERT" Then
      Dim aeccPoint1 As Autodesk.AECC.Interop.Land.AeccPoint = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
      Dim acadBlock2 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject
      Dim rel2 As New ceRelationShip(aeccPoint1, acadBlock2, "elev", gradeVal, relDelta)
      rel2.WriteRelationship()
      rel2.UpdateTarget()
    ElseIf firstPtDxf = "INSERT" And secondPtDxf = "AECC_COGO_POINT" Then
      Dim acadBlock2 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
      Dim aeccPoint1 As Autodesk.AECC.Interop.Land.AeccPoint = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject
      Dim rel3 As New ceRelationShip(acadBlock2, "elev", aeccPoint1, gradeVal, relDelta)
      rel3.WriteRelationship()
      rel3.UpdateTarget()
    ElseIf firstPtDxf = "INSERT" And secondPtDxf = "INSERT" Then
      Dim acadBlock2 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject
      Dim acadBlock1 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
      Dim rel4 As New ceRelationShip(acadBlock1, "elev", acadBlock2, "elev", gradeVal, relDelta)
      rel4.WriteRelationship()
      rel4.UpdateTarget()
    End If
  End Sub
  ''' <summary>
  ''' Starts with a Null result and reads the current layer, the 1-2 direction and the default point
  ''' group used for a new block 2.
  ''' </summary>
  Public Function MakeBlock2() As ObjectId
    MakeBlock2 = Nothing
    Dim cDoc = Application.DocumentManager.MdiActiveDocument
    DebugProc.ddebug(1, "\n Function: PlaceBlK" & Block_1_2_Distance.ToString & " " & IsPolyline.ToString & " " & Block_2.ObjId.Handle.ToString & " clayer=" & Application.GetSystemVariable("clayer").ToString & ",IsLayout=" & cDoc.IsInLayout.ToString)
    Dim cSys As String = Application.GetSystemVariable("CLAYER").ToString
    DebugProc.ddebug(1, "\n Function: PlaceBlK" & Block_1_2_Distance.ToString & " " & IsPolyline.ToString & " " & Block_2.ObjId.Handle.ToString & " clayer=" & cSys & ",IsLayout=" & cDoc.IsInLayout.ToString)
    Dim angle As Double = 0
    ' With a reference curve in use the angle is turned a quarter turn from the 1-2 direction.
    If IsPolyline And ReferenceLineObjId <> ObjectId.Null Then
      angle = AngleBetweenPoints(Block_1.Location, Block_2.Location)
      angle = Math.PI / 2 + angle
    Else
      angle = AngleBetweenPoints(Block_1.Location, Block_2.Location)
    End If
    If Not Block_2.Location = Nothing Then
      ' The dictionary read happens with model space current, and paper space is restored
      ' afterwards for layouts.
      If cDoc.IsInLayout Then cDoc.Editor.SwitchToModelSpace()
      Dim ptTag As String = Util.Read_From_Dictionary_Value_String("Default Point Settings", "Default Point Group")
      If cDoc.IsInLayout Then cDoc.Editor.SwitchToPaperSpace()
      Block_2.IsFixed = False
    End If
  End Function
  ''' <summary>
  ''' Rebuilds the slope labels as reactor relationships. The 1-2 label is always deleted and
  ''' re-created, and the 2-3 label is created only in the three-point modes and deleted otherwise.
  ''' Each new key is kept so the next rebuild can delete that label.
  ''' </summary>
  Public Sub LabelGradeReactor(ByRef GT_IsLabelGrade As Boolean)
    If GT_IsLabelGrade Then
      ' The arrow is shown only for a positive leader length; it applies to the 1-2 point label,
      ' while the 2-3 point label always passes True.
      ShowArrow = CBool(LeaderLength > 0)
      Dim bpt1 As String = ""
      Dim bpt2 As String = ""
      Dim bpt3 As String = ""
      If Not Block_1.ObjId.IsNull Then bpt1 = Block_1.ObjId.ObjectClass.DxfName
      If Not Block_2.ObjId.IsNull Then bpt2 = Block_2.ObjId.ObjectClass.DxfName
      If Not Block_3.ObjId.IsNull Then bpt3 = Block_3.ObjId.ObjectClass.DxfName
      If Not String.IsNullOrEmpty(NewlyAdded1_2GradeLabel) Then
        Global_Relationship.DeleteARelationship(NewlyAdded1_2GradeLabel)
        NewlyAdded1_2GradeLabel = ""
      End If
      ' Both ends must be the same kind, both blocks or both COGO points; a mixed pair gets a
      ' message box and no label.
      If bpt1 = "INSERT" And bpt2 = "INSERT" Then
        Dim dataKey As String
        If UseBlock = "leader" Then
          dataKey = ceAddBlockToBlockSlopeLabel(Block_1.ObjId, Block_2.ObjId)
        Else
          dataKey = ceAddBlockToBlockSlopeBlock(Block_1.ObjId, Block_2.ObjId)
        End If
        NewlyAdded1_2GradeLabel = dataKey
      ElseIf bpt1 = "AECC_COGO_POINT" And bpt2 = "AECC_COGO_POINT" Then
        Dim dataKey As String
        If UseBlock = "leader" Then
          dataKey = ceAddPointToPointSlopeLabel(Block_1.ObjId, Block_2.ObjId, ShowArrow)
        Else
          dataKey = ceAddPointToPointSlopeBlock(Block_1.ObjId, Block_2.ObjId)
        End If
        NewlyAdded1_2GradeLabel = dataKey
      Else
        MsgBox("Unable to Add Reactor Slope")
      End If
      If GradeOption = "Hold Distance" Or GradeOption = "Hold Elevation" Or GradeOption = "Interpolate" Then
        If bpt2 = "INSERT" And bpt3 = "INSERT" Then
          Dim dataKey As String
          If UseBlock = "leader" Then
            dataKey = ceAddBlockToBlockSlopeLabel(Block_2.ObjId, Block_3.ObjId)
          Else
            dataKey = ceAddBlockToBlockSlopeBlock(Block_2.ObjId, Block_3.ObjId)
          End If
          NewlyAdded2_3GradeLabel = dataKey
        ElseIf bpt2 = "AECC_COGO_POINT" And bpt3 = "AECC_COGO_POINT" Then
          Dim dataKey As String
          If UseBlock = "leader" Then
            dataKey = ceAddPointToPointSlopeLabel(Block_2.ObjId, Block_3.ObjId, True)
          Else
            dataKey = ceAddPointToPointSlopeBlock(Block_2.ObjId, Block_3.ObjId)
          End If
          NewlyAdded2_3GradeLabel = dataKey
        Else
          MsgBox("Unable to Add Reactor Slope")
        End If
      Else
        If Not String.IsNullOrEmpty(NewlyAdded2_3GradeLabel) Then
          Global_Relationship.DeleteARelationship(NewlyAdded2_3GradeLabel)
          NewlyAdded2_3GradeLabel = ""
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Shared helper using no instance state: builds a leader-style point-to-point relationship from
  ''' the given options, saves it, refreshes its target and returns its key.
  ''' </summary>
  Public Shared Function AddPointTOPointSlopeLabel(ByRef mypoint1 As Autodesk.AECC.Interop.Land.AeccPoint, ByRef mypoint2 As Autodesk.AECC.Interop.Land.AeccPoint, ByRef optDistance As Boolean, ByRef optGrade As Boolean, ByRef OptAtSymbol As Boolean, ByRef OptArrow As Boolean, ByRef OptSlope As Boolean, ByRef optDelta As Boolean, ByRef LeaderArrowSize As Double, ByRef LeaderLength As Double, ByRef TextSize As Double, ByRef MyAcadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity) As String
    Dim newrel As New ceRelationShip(mypoint1, mypoint2, optDistance, optGrade, OptAtSymbol, OptArrow, OptSlope, optDelta, LeaderLength, LeaderArrowSize, TextSize, MyAcadEntity)
    newrel.WriteRelationship
    newrel.UpdateTarget
    Return newrel.Key
  End Function
  ''' <summary>
  ''' Block-style variant with fewer options; a relationship reporting itself broken has its deleted
  ''' entities recreated before it is saved.
  ''' </summary>
  Public Shared Function AddPointToPointSlopeBlock(ByRef mypoint1 As Autodesk.AECC.Interop.Land.AeccPoint, ByRef mypoint2 As Autodesk.AECC.Interop.Land.AeccPoint, ByRef optDistance As Boolean, ByRef optGrade As Boolean, ByRef OptAtSymbol As Boolean, ByRef OptArrow As Boolean, ByRef OptSlope As Boolean, ByRef optDelta As Boolean, ByRef LeaderArrowSize As Double, ByRef LeaderLength As Double, ByRef TextSize As Double, ByRef MyAcadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity) As String
    Dim newrel As New ceRelationShip(mypoint1, mypoint2, optDistance, optGrade, OptAtSymbol, optDelta, TextSize, MyAcadEntity)
    If newrel.IsBroken = True Then newrel.RecreateDeletedEntities()
    newrel.WriteRelationship
    newrel.UpdateTarget
    Return newrel.Key
  End Function
  ''' <summary>
  ''' Erases the label entities whose handles are held in the two label keys, then clears the keys.
  ''' </summary>
  Public Sub LabelGradeClassic()
    Dim cDoc = Application.DocumentManager.MdiActiveDocument
    DebugProc.ddebug(1, "\n Function: GT_IsLabelGradepb_blk1_DIST clayer " _
                     & Application.GetSystemVariable("clayer").ToString _
                     & Block_1.Elevation.ToString _
                     & Block_2.Elevation.ToString _
                     & Block_3.Elevation.ToString _
                     & "optlopt,IsLayout:" & cDoc.IsInLayout.ToString _
                     & " GT_IsLabelGrade " & IsLabelGrade.ToString)

    If IsLabelGrade Then
      If Not String.IsNullOrEmpty(NewlyAdded1_2GradeLabel) Then

        Dim reactor1 As ObjectId = NewlyAdded1_2GradeLabel.ToObjectId()
        If reactor1 <> Nothing Then
          reactor1.GetObject(OpenMode.ForWrite).Erase()
        End If
        NewlyAdded1_2GradeLabel = ""
      End If
      If Not String.IsNullOrEmpty(NewlyAdded2_3GradeLabel) Then
        Dim reactor2 As ObjectId = NewlyAdded2_3GradeLabel.ToObjectId()
        If reactor2 <> Nothing Then
          reactor2.GetObject(OpenMode.ForWrite).Erase()
          NewlyAdded2_3GradeLabel = ""
        End If
        NewlyAdded2_3GradeLabel = ""
      End If
    End If
  End Sub
  ''' <summary>
  ''' Prints the bearing from GetBearing with the given distance on the command line.
  ''' </summary>
  Public Sub DisplayBearing(ByVal pt1 As Point3d, ByVal pt2 As Point3d, ByVal bearDist As Double)
    Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
    Dim bearing As String = GetBearing(pt1, pt2)
    ed.WriteMessage(vbLf & " Bearing: " & bearing.ToString & " Distance: " & bearDist.ToString)
  End Sub
  ''' <summary>
  ''' The plan angle from pt1 to pt2 is brought into the range 0 to 2π, then formatted in
  ''' degrees-minutes-seconds with 4 places through the COM utility.
  ''' </summary>
  Public Function GetBearing(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As String
    Dim cvec = pt1.ToPoint2d.GetVectorTo(pt2.ToPoint2d)
    Dim bn As Double = cvec.Angle
    If bn < 0 Then bn += 2 * Math.PI
    Dim bn1 As String = ceApp.AcadCOMApp.ActiveDocument.Utility.AngleToString(bn, Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
    ' When the degree marker "d" sits at index 5 or 4, the text before it loses its first
    ' character and the marker becomes "%d". A string rewritten by the first check has "%" at
    ' index 4, so the second check does not fire on it. Text shorter than six characters makes
    ' Substring throw.
    If bn1.Substring(5, 1) = "d" Then bn1 = bn1.Substring(1, 4) & "%d" & bn1.Substring(6)
    If bn1.Substring(4, 1) = "d" Then bn1 = bn1.Substring(1, 3) & "%d" & bn1.Substring(5)
    Return bn1
  End Function
  'If NOT pick is cancelled, return True and .ReferenceLineObjId is set to the picked object's ObjectId.
  'If a line was previously picked, it is unhighlighted
  'If current pick is cancelled:
  ' -Return True if there is an existing ReferenceLineObjId (from previous picks)
  ' -Return False if no existing ReferenceLineObjId from previous picks
  Public Function PickThePline() As Boolean
    Dim cDoc = Application.DocumentManager.MdiActiveDocument
    Dim ed = cDoc.Editor
    Dim tempObjId = ed.GetAlignLinePolylineOrArc("\nPick the alignment, pline or arc: ")
    Using cDoc.LockDocument()
      Using Tran As Transaction = cDoc.TransactionManager.StartTransaction()
        Dim cEnt As Entity
        If Not tempObjId = Nothing Then
          If Not ReferenceLineObjId = Nothing Then
            cEnt = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
            cEnt.Unhighlight()
          End If
          ReferenceLineObjId = tempObjId
          cEnt = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
          cEnt.Highlight()
          DebugProc.ddebug(1, "\n Function: c:frmPBlk_gbnPL_OnClicked spot 2" & IsPolyline.ToString & " " & cDoc.IsInLayout.ToString)
          If cDoc.IsInLayout Then ed.SwitchToPaperSpace()
          ' Values are derived again so that block 2 placement follows the newly picked curve.
          ApplyGradeOptionToVariables()
        ElseIf ReferenceLineObjId.IsNull Then
          IsPolyline = False
          Return False
        End If
        Tran.Commit()
      End Using
    End Using
    Return True
  End Function
  ''' <summary>
  ''' Projects both points onto the extended curve and takes their stations, then steps
  ''' distAlongLine from pt1's station toward pt2's: stations 100 and 160 with distance 20 give 120;
  ''' stations 100 and 40 give 80. The point at that station goes to outPoint, and the return value
  ''' is the straight-line angle from pt1 to pt2.
  ''' </summary>
  Public Function PolarAngleAlignment(ByRef pt1 As Point3d, ByRef pt2 As Point3d, ByRef refLine As ObjectId, ByRef distAlongLine As Double, ByRef outPoint As Point3d) As Double
    Dim cCurve As Autodesk.AutoCAD.DatabaseServices.Curve = refLine.GetObject(OpenMode.ForRead)
    Dim distFromOriginToPt1 As Double = cCurve.GetDistAtPoint(cCurve.GetClosestPointTo(pt1, True))
    Dim distFromOriginToPt2 As Double = cCurve.GetDistAtPoint(cCurve.GetClosestPointTo(pt2, True))
    Dim finalDist As Double
    If distFromOriginToPt1 < distFromOriginToPt2 Then
      finalDist = distFromOriginToPt1 + distAlongLine
    Else
      finalDist = distFromOriginToPt1 - distAlongLine
    End If
    outPoint = cCurve.GetPointAtDist(finalDist)
    Return AngleBetweenPoints(pt1, pt2)
  End Function
  ''' <summary>
  ''' Only when block 3 has no elevation does the old block 2 become the end point and a new block 2
  ''' get the default 10 units at 3 percent. Example: elevation 100 for block 1, 102 for block 2 and
  ''' an original distance of 50 give block 2 elevation 100.3 and a 2-3 delta of 1.7 over 40, which
  ''' is 4.25 percent.
  ''' </summary>
  Public Sub HoldElevation()
    Block_1_2_Grade = Grade1_2Field.Grade 'Read values from edit fields
    Block_2_3_Grade = Grade2_3Field.Grade
    If Block_3.Elevation = 0 Then
      Block_3.Elevation = Block_2.Elevation
      Block_1_2_Distance = Default_Distance
      Block_1_2_Grade = Default_Grade
      Grade1_2Field.Grade = Block_1_2_Grade
      Block_1_2_Delta = Block_1_2_Distance * (Block_1_2_Grade / 100)
      Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta
      Block_2_3_Distance = Original_Distance - Block_1_2_Distance
      Block_2_3_Delta = Block_3.Elevation - Block_2.Elevation
      Block_2_3_Grade = Block_2_3_Delta / Block_2_3_Distance * 100
      Grade2_3Field.Grade = Block_2_3_Grade
    End If
  End Sub
  ''' <summary>
  ''' Collapses a three-point set to two: block 3 becomes block 2 over the whole original distance.
  ''' Elevations 100 and 103 over 60 give grade 5. A fixed block 2 first takes the 1-3 distance as
  ''' Original_Distance.
  ''' </summary>
  Public Sub CloseFields2_3()
    Default_Grade = Grade1_2Field.Grade
    Block_1_2_Grade = Grade1_2Field.Grade
    Block_2_3_Grade = Grade2_3Field.Grade
    If Block_2.IsFixed Then
      Block_2.IsFixed = False
      Original_Distance = Block_1_3_Distance
    End If
    Block_2.Elevation = Block_3.Elevation
    Block_2.Location = Block_3.Location
    Block_2.ObjId = Block_3.ObjId
    Block_1_2_Distance = Original_Distance
    Block_1_2_Delta = Block_2.Elevation - Block_1.Elevation
    Block_1_2_Grade = Block_1_2_Delta / Block_1_2_Distance * 100
    Block_2_3_Distance = 0
    Block_2_3_Delta = 0
    Block_2_3_Grade = 0
    Block_3.Elevation = 0
    Grade1_2Field.Grade = Block_1_2_Grade
    Grade2_3Field.Grade = 0
  End Sub
  ''' <summary>
  ''' Turns a two-point set into three. Block 2 moves into the block 3 slot and block 2 is cleared
  ''' so UpdateTheBlocks creates a new one, and a 1-2 distance covering the whole span falls back to
  ''' the default distance.
  ''' </summary>
  Public Sub Interpolate()
    Original_Distance = Block_1_2_Distance + Block_2_3_Distance
    Block_3.ObjId = Block_2.ObjId
    Block_1_2_Grade = Grade1_2Field.Grade
    Block_2_3_Grade = Grade2_3Field.Grade
    Block_3.Elevation = Block_2.Elevation
    Block_3.Location = Block_2.Location
    Block_2.ObjId = ObjectId.Null
    If Block_1_2_Distance = Original_Distance Then
      Block_1_2_Distance = Default_Distance
    End If
    Block_2_3_Distance = Original_Distance - Block_1_2_Distance
    If Block_3.Elevation = 0 Then
      Block_3.Elevation = Block_2.Elevation
    End If
    ' The grade is rounded before use, so block 3 elevation is recomputed from it: 100 to 101 over
    ' 30 gives 3.3333, and with distances 10 and 20 block 3 becomes 100.99999.
    Dim temp_grade1_2 As Double = Math.Round((Block_3.Elevation - Block_1.Elevation) / Original_Distance * 100, SlopeRounding)
    Block_1_2_Grade = temp_grade1_2
    Block_2_3_Grade = temp_grade1_2
    Grade1_2Field.Grade = Block_1_2_Grade
    Grade2_3Field.Grade = Block_2_3_Grade
    Block_1_2_Delta = Block_1_2_Distance * (Block_1_2_Grade / 100)
    Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta
    Block_2_3_Delta = Block_2_3_Distance * (Block_2_3_Grade / 100)
    Block_3.Elevation = Block_2.Elevation + Block_2_3_Delta
  End Sub
  ''' <summary>
  ''' Keeps the 2-3 grade and derives the end elevation from block 2.
  ''' </summary>
  Public Sub Recalc_Elev3_using_Elev2_and_Grade_2_3()
    Block_2_3_Delta = Block_2_3_Distance * (Block_2_3_Grade / 100)
    Block_3.Elevation = Block_2.Elevation + Block_2_3_Delta
  End Sub
  ''' <summary>
  ''' Keeps both elevations and derives the 2-3 grade, then shows it in the 2-3 field.
  ''' </summary>
  Public Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
    Block_2_3_Delta = Block_3.Elevation - Block_2.Elevation
    Block_2_3_Grade = Block_2_3_Delta / Block_2_3_Distance * 100
    Grade2_3Field.Grade = Block_2_3_Grade
  End Sub
  ''' <summary>
  ''' Copies plan location and elevation from the drawing into gtBlk by DXF class: a COGO point
  ''' gives easting, northing and elevation, and a block reference gives its insertion point. An
  ''' "AECC_POINT" is opened but nothing is copied, so gtBlk keeps what it had, as it does for any
  ''' other class.
  ''' </summary>
  Private Sub GetBlockOrAeccPointInformation(ByRef gtBlk As GT_Block)
    ' The transaction only reads and is disposed without a commit.
    Using Tran As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction
      If gtBlk.ObjId.ObjectClass.DxfName = "AECC_COGO_POINT" Then
        Dim aeccPoint As Autodesk.Civil.DatabaseServices.CogoPoint = CType(gtBlk.ObjId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.CogoPoint)
        gtBlk.Elevation = aeccPoint.Elevation
        gtBlk.Location = New Point3d(aeccPoint.Easting, aeccPoint.Northing, aeccPoint.Elevation)
      ElseIf gtBlk.ObjId.ObjectClass.DxfName = RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference)).DxfName Then
        Dim bkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = CType(gtBlk.ObjId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.BlockReference)
        gtBlk.Elevation = bkRef.Position.Z
        gtBlk.Location = bkRef.Position
      ElseIf gtBlk.ObjId.ObjectClass.DxfName = "AECC_POINT" Then
        gtBlk.ObjId.GetObject(OpenMode.ForRead)
      End If
    End Using
  End Sub
  ''' <summary>
  ''' Writes a new position: a COGO point through its COM object, a block reference through
  ''' Position. Any other class is left as is. GetObject needs the caller's open transaction, which
  ''' UpdateTheBlocks provides.
  ''' </summary>
  Private Sub MoveLocation(ByRef objId As ObjectId, ByRef easting As Double, ByRef northing As Double, ByRef elevation As Double)
    If objId.ObjectClass.DxfName = "AECC_COGO_POINT" Then
      Dim aeccPoint As Autodesk.AECC.Interop.Land.AeccPoint = CType(objId.GetObject(OpenMode.ForWrite).AcadObject, Autodesk.AECC.Interop.Land.AeccPoint)
      aeccPoint.Elevation = elevation
      aeccPoint.Northing = northing
      aeccPoint.Easting = easting
    ElseIf objId.ObjectClass.DxfName = RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference)).DxfName Then
      Dim bkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = CType(objId.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.BlockReference)
      bkRef.Position = New Point3d(easting, northing, elevation)
    End If
  End Sub
  ''' <summary>
  ''' Leader-style label between two blocks. The reference curve's COM object, or Nothing, is passed
  ''' along, the ids are turned into COM objects through ObjectIdToObject, and the relationship is
  ''' saved and refreshed; its key is returned.
  ''' </summary>
  Private Function ceAddBlockToBlockSlopeLabel(ByRef blk1ObjId As ObjectId, ByRef blk2ObjId As ObjectId) As String
    Dim oAcadEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
    If Not ReferenceLineObjId.IsNull Then
      Dim refEntity As Entity = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
      oAcadEnt = refEntity.AcadObject
    End If
    Dim acadBlock1 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk1ObjId.OldIdPtr.ToInt64), Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
    Dim acadBlock2 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk2ObjId.OldIdPtr.ToInt64), Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
    Dim rel As New ceRelationShip(acadBlock1, "elev", acadBlock2, "elev", ShowDistance, ShowPercent, ShowAtSymbol, True, True, ShowDelta, LeaderLength, LeaderArrow, TextSize, oAcadEnt)
    rel.WriteRelationship()
    rel.UpdateTarget()
    Return rel.Key
  End Function
  ''' <summary>
  ''' Block-style label between two blocks, built the same way but without leader length, arrow size
  ''' or the fixed True flags.
  ''' </summary>
  Private Function ceAddBlockToBlockSlopeBlock(ByRef blk1ObjId As ObjectId, ByRef blk2ObjId As ObjectId) As String
    Dim oAcadEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
    If Not ReferenceLineObjId.IsNull Then
      Dim refEntity As Entity = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
      oAcadEnt = refEntity.AcadObject
    End If
    Dim acadBlock1 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk1ObjId.OldIdPtr.ToInt64), Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
    Dim acadBlock2 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk2ObjId.OldIdPtr.ToInt64), Autodesk.AutoCAD.Interop.Common.AcadBlockReference)
    Dim rel As New ceRelationShip(acadBlock1, "elev", acadBlock2, "elev", ShowDistance, ShowPercent, ShowAtSymbol, ShowDelta, TextSize, oAcadEnt)
    rel.WriteRelationship()
    rel.UpdateTarget()
    Return rel.Key
  End Function
  ''' <summary>
  ''' Leader-style label between two COGO points, using the caller's arrow choice through ShowArrow.
  ''' </summary>
  Private Function ceAddPointToPointSlopeLabel(ByRef blk1ObjId As ObjectId, ByRef blk2ObjId As ObjectId, ByVal arrowOption As Boolean) As String
    Dim oAcadEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
    If Not ReferenceLineObjId.IsNull Then
      Dim refEntity As Entity = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
      oAcadEnt = refEntity.AcadObject
    End If
    Dim aeccPoint1 As Autodesk.AECC.Interop.Land.AeccPoint = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk1ObjId.OldIdPtr.ToInt64), Autodesk.AECC.Interop.Land.AeccPoint)
    Dim aeccPoint2 As Autodesk.AECC.Interop.Land.AeccPoint = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk2ObjId.OldIdPtr.ToInt64), Autodesk.AECC.Interop.Land.AeccPoint)
    Dim rel As New ceRelationShip(aeccPoint1, aeccPoint2, ShowDistance, ShowPercent, ShowAtSymbol, ShowArrow, True, ShowDelta, LeaderLength, LeaderArrow, TextSize, oAcadEnt)
    rel.WriteRelationship()
    rel.UpdateTarget()
    Return rel.Key
  End Function
  ''' <summary>
  ''' Block-style label between two COGO points, built like the block-to-block variant.
  ''' </summary>
  Private Function ceAddPointToPointSlopeBlock(ByRef pt1ObjId As ObjectId, ByRef pt2ObjId As ObjectId) As String
    Dim oAcadEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
    If Not ReferenceLineObjId.IsNull Then
      Dim refEntity As Entity = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
      oAcadEnt = refEntity.AcadObject
    End If
    Dim aeccPoint1 As Autodesk.AECC.Interop.Land.AeccPoint = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(pt1ObjId.OldIdPtr.ToInt64), Autodesk.AECC.Interop.Land.AeccPoint)
    Dim aeccPoint2 As Autodesk.AECC.Interop.Land.AeccPoint = CType(ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(pt2ObjId.OldIdPtr.ToInt64), Autodesk.AECC.Interop.Land.AeccPoint)
    Dim rel As New ceRelationShip(aeccPoint1, aeccPoint2, ShowDistance, ShowPercent, ShowAtSymbol, ShowDelta, TextSize, oAcadEnt)
    rel.WriteRelationship()
    rel.UpdateTarget()
    Return rel.Key
  End Function
End Class
