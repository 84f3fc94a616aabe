#Region "Imports"
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Geometry

#End Region

Public Class GradeTool
#Region "Properties"
    Public Property UseBlock As String
    Public Property LoadOnStartup As Integer

    Public Property Block_1 As GT_Block
    Public Property Block_1_2_Grade As Double
    Public Property Block_1_2_Delta As Double
    Public Property Block_1_2_Distance As Double
    Public Property Block_1_3_Distance As Double

    Public Property Block_2 As GT_Block
    Public Property Block_2_3_Grade As Double
    Public Property Block_2_3_Delta As Double
    Public Property Block_2_3_Distance As Double

    Public Property Block_3 As GT_Block


    'label properties again old old old way
    Public Property IsLabelGrade As Boolean
    Public Property ShowDistance As Boolean
    Public Property ShowPercent As Boolean
    Public Property ShowGrade As Boolean
    Public Property ShowAtSymbol As Boolean
    Public Property ShowDelta As Boolean
    Public Property LeaderLength As Double
    Public Property LeaderArrow As Double
    Public Property TextSize As Double
    'label properties old old old way


    Public Property ReferenceLineObjId As ObjectId
    Public Property IsPolyline As Boolean
    Public Property GradeOption As String
    Public Property Block2fixed_AfterDialog As Boolean
    Public Property NewlyAddedBlock2 As ObjectId
    Public Property NewlyAdded1_2GradeLabel As String
    Public Property NewlyAdded2_3GradeLabel As String
    Public Property ShowArrow As Boolean

    Public Property Default_Distance As Double
    Public Property Default_Grade As Double
    Public Property Original_Distance As Double

    Public Property IsDirty As Boolean
    Public Property WhichField As String

    Public Property Grade1_2Field As GradeClass
    Public Property Grade2_3Field As GradeClass

    Public Property SlopeRounding As Integer = 4
    Public Property ElevRounding As Integer = 3
    Public Property DistanceRounding As Integer = 3
#End Region

#Region "Methods"
    Public Sub New()

        Dim theDatabase As Database = GetCurDwg()
        Dim filename As String
        Try
            filename = HostApplicationServices.Current.FindFile("menusettings.ini", theDatabase,
            FindFileHint.Default)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            filename = ""

        End Try

        Block_1 = New GT_Block
        Block_2 = New GT_Block
        Block_3 = New GT_Block


        UseBlock = ReadSetting("Grade Tool", "Use Block or Leader", filename, "block")

        ShowDistance = ReadSetting("Grade Tool", "Show Distance", filename, "0") = "1"
        ShowPercent = ReadSetting("Grade Tool", "Show Grade", filename, "1") = "1"
        ShowAtSymbol = ReadSetting("Grade Tool", "Show @", filename, "0") = "1"
        ShowDelta = ReadSetting("Grade Tool", "Show Delta", filename, "0") = "1"

        LeaderLength = ReadSetting("Grade Tool", "Leader Length", filename, "7.5").ToDouble
        LeaderArrow = ReadSetting("Grade Tool", "Leader Arrow", filename, "1").ToDouble
        TextSize = ReadSetting("Grade Tool", "Text Size", filename, "1").ToDouble

        LoadOnStartup = ReadSetting("LoadOnStartup", "LoadReactors", filename, "2").ToInteger

        Default_Distance = 10.0
        Default_Grade = 3.0

    End Sub
    Private Function ReadSetting(ByVal section As String, ByVal entry As String, ByVal filename As String, ByVal defaultval As String) As String
        Dim i As New Org.Mentalis.Files.IniReader(filename)
        Dim up = i.ReadString(section, entry)
        If up Is Nothing Then Return defaultval
        Return up
    End Function
    Public Sub CreateGradeFields(ByRef txtGrade1_2 As System.Windows.Forms.TextBox, ByRef lblGrade1_2 As System.Windows.Forms.Label, ByRef lblGrade1_2b As System.Windows.Forms.Label, ByRef txtGrade2_3 As System.Windows.Forms.TextBox, ByRef lblGrade2_3a As System.Windows.Forms.Label, ByRef lblGrade2_3b As System.Windows.Forms.Label)


        Grade1_2Field = New GradeClass(txtGrade1_2, lblGrade1_2, lblGrade1_2b, SlopeRounding)
        Grade2_3Field = New GradeClass(txtGrade2_3, lblGrade2_3a, lblGrade2_3b, SlopeRounding)
    End Sub

    Public Sub UpdateBlocks()
        ApplyGradeOptionToVariables()
        UpdateTheBlocks()
        SavePlaceBlockData()
        Autodesk.AutoCAD.Internal.Utils.FlushGraphics()

    End Sub
    Public Sub Reset()
        RestorePreviousPlaceBlockData()
    End Sub
    Public Sub PlaceBlock(ByRef defaultOption As String, ByRef defaultSlope As Double, ByRef defaultDistance As Double, ByRef defaultDelta As String)
        PlaceBlockCore(defaultOption, defaultSlope, defaultDistance, defaultDelta)
    End Sub

    Public Sub PlaceBlockCore(ByRef defaultOption As String, ByRef defaultSlope As Double, ByRef defaultDistance As Double, ByRef defaultDelta As String)

        If Autodesk.AutoCAD.ApplicationServices.Core.Application.Version.Major = 18.1 Then

            PlaceBlock(defaultOption, defaultSlope, defaultDistance, defaultDelta)
        Else
            NewPlaceBlock(defaultOption, defaultSlope, defaultDistance, defaultDelta)

        End If

    End Sub
    Public Sub NewPlaceBlock(ByRef defaultOption As String, ByRef defaultSlope As Double, ByRef defaultDistance As Double, ByRef defaultDelta As String)
        Do
            ReferenceLineObjId = ObjectId.Null
            IsPolyline = False
            Block_1_2_Distance = defaultDistance
            Block_1_2_Grade = defaultSlope
            GradeOption = defaultOption
            ShowDistance = False
            ShowAtSymbol = False
            ShowDelta = False

            Dim mydoc = Core.Application.DocumentManager.MdiActiveDocument
            If mydoc.IsInLayout Then
                mydoc.Editor.SwitchToPaperSpace()
            End If

            If PickBlock1() = False Then
                Exit Do
            End If
            If PickBlock2() = False Then
                Exit Do
            End If

            Block_3.ObjId = ObjectId.Null
            Block_2_3_Grade = 0.0
            Block_2_3_Distance = 0.0
            Block_2_3_Delta = 0.0
            Block_3.Elevation = 0.0
            Block_3.Location = New Point3d

            GradeOption = defaultOption
            ApplyGradeOptionToVariables()

        Loop

    End Sub

    Public Function PickBlock1() As Boolean
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Using vLock As DocumentLock = doc.LockDocument
            Using vTrans As Transaction = doc.TransactionManager.StartTransaction
                Dim checkBlock1 = ed.GetBlock("Select first block: ")
                If checkBlock1 <> ObjectId.Null Then
                    Block_1.ObjId = checkBlock1
                    GetBlockOrAeccPointInformation(Block_1)
                    NewlyAddedBlock2 = ObjectId.Null
                    NewlyAdded1_2GradeLabel = ""
                    NewlyAdded2_3GradeLabel = ""

                    UpdatePickedDistance1_2()
                End If
                vTrans.Commit()
            End Using
        End Using
        Return Block_1.ObjId <> ObjectId.Null

    End Function
    Public Function PickBlock2() As Boolean
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Using vLock As DocumentLock = doc.LockDocument
            Using vTrans As Transaction = doc.TransactionManager.StartTransaction
                Block_2.ObjId = ed.GetBlock("Select next block: ")
                If Block_2.ObjId.IsNull = False Then
                    GetBlockOrAeccPointInformation(Block_2)
                    Block_2.IsFixed = (GradeOption = "Interpolate") Or (GradeOption = "Hold Distance") Or (GradeOption = "Hold Elevation")
                    NewlyAddedBlock2 = ObjectId.Null
                    NewlyAdded1_2GradeLabel = ""
                    NewlyAdded2_3GradeLabel = ""
                    UpdatePickedDistance1_2()
                    UpdatePickedDistance2_3()
                End If
                vTrans.Commit()
            End Using
        End Using

        Return Block_2.ObjId.IsNull = False

    End Function
    Public Function PickBlock3() As Boolean
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Using vLock As DocumentLock = doc.LockDocument
            Using vTrans As Transaction = doc.TransactionManager.StartTransaction
                'get block 3
                Block_3.ObjId = ed.GetBlock("Select next block: ")
                If Block_3.ObjId <> ObjectId.Null Then
                    GetBlockOrAeccPointInformation(Block_3)
                    UpdatePickedDistance2_3()
                    UpdatePickedDistance1_3()

                End If
                vTrans.Commit()
            End Using
        End Using
        Return Block_3.ObjId <> ObjectId.Null


    End Function
    Private Sub UpdatePickedDistance1_2()
        Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
        Block_1_2_Delta = Block_2.Elevation - Block_1.Elevation
        Block_1_2_Grade = Block_1_2_Delta / Block_1_2_Distance * 100
        Block_1_3_Distance = DistanceBetween(Block_1.Location, Block_3.Location)

    End Sub
    Private Sub UpdatePickedDistance2_3()
        If Block_3.ObjId.IsNull = True Then
            Block_2_3_Distance = 0.0
            Block_2_3_Delta = 0.0
            Block_2_3_Grade = 0.0
        Else
            Block_2_3_Distance = DistanceBetween(Block_2.Location, Block_3.Location)
            Block_2_3_Delta = Block_3.Elevation - Block_2.Elevation
            Block_2_3_Grade = Block_2_3_Delta / Block_2_3_Distance * 100
        End If

    End Sub
    Private Sub UpdatePickedDistance1_3()
        Block_1_3_Distance = DistanceBetween(Block_1.Location, Block_3.Location)
    End Sub

    Public Sub SavePlaceBlockData()
        Using vLock As DocumentLock = Core.Application.DocumentManager.MdiActiveDocument.LockDocument
            Dim dataKey As String = ""
            If Block_3.ObjId.IsNull = False Then
                dataKey = Block_1.ObjId.Handle.ToString & "-" & Block_3.ObjId.Handle.ToString
            Else
                dataKey = Block_1.ObjId.Handle.ToString & "-" & Block_2.ObjId.Handle.ToString
            End If
            WriteParameters(dataKey)
        End Using
    End Sub

    Private Sub WriteParameters(ByVal dataKey As String)
        Dim resBuf As New ResultBuffer()
        'Table of data for Place block values Data location PlaceBlock with key of Main Block

        'Previous block
        resBuf.Add(New TypedValue(DxfCode.Text, "Block_1.Elevation"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_1.Elevation))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_1_2_Grade"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_1_2_Grade))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_1_2_Delta"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_1_2_Delta))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_1_2_Distance"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_1_2_Distance))


        'Main block
        resBuf.Add(New TypedValue(DxfCode.Text, "Block_2.Elevation"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_2.Elevation))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_2_3_Grade"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_2_3_Grade))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_2_3_Delta"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_2_3_Delta))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_2_3_Distance"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_2_3_Distance))


        'Next block
        resBuf.Add(New TypedValue(DxfCode.Text, "Block_3.Elevation"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_3.Elevation))

        'Shared 
        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_1_3_Distance"))
        resBuf.Add(New TypedValue(DxfCode.Real, Block_1_3_Distance))

        'now the old label data
        resBuf.Add(New TypedValue(DxfCode.Text, "GT_LeaderLength"))
        resBuf.Add(New TypedValue(DxfCode.Real, LeaderLength))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_LeaderArrow"))
        resBuf.Add(New TypedValue(DxfCode.Real, LeaderArrow))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_TextSize"))
        resBuf.Add(New TypedValue(DxfCode.Real, TextSize))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_LabelGrade"))
        resBuf.Add(New TypedValue(DxfCode.Bool, IsLabelGrade))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_ShowPercent"))
        resBuf.Add(New TypedValue(DxfCode.Bool, ShowPercent))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_ShowAtSymbol"))
        resBuf.Add(New TypedValue(DxfCode.Bool, ShowAtSymbol))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_ShowDelta"))
        resBuf.Add(New TypedValue(DxfCode.Bool, ShowDelta))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_ShowDistance"))
        resBuf.Add(New TypedValue(DxfCode.Bool, ShowDistance))


        'the other variables
        resBuf.Add(New TypedValue(DxfCode.Text, "GT_GradeOption"))
        resBuf.Add(New TypedValue(DxfCode.Text, GradeOption))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Default_Distance"))
        resBuf.Add(New TypedValue(DxfCode.Real, Default_Distance))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Default_Grade"))
        resBuf.Add(New TypedValue(DxfCode.Real, Default_Grade))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_isPL"))
        resBuf.Add(New TypedValue(DxfCode.Bool, IsPolyline))

        resBuf.Add(New TypedValue(DxfCode.Text, "UseBlock"))
        resBuf.Add(New TypedValue(DxfCode.Text, UseBlock))

        'block 2 fixed
        resBuf.Add(New TypedValue(DxfCode.Text, "Block_2.Location_fixed"))
        resBuf.Add(New TypedValue(DxfCode.Bool, Block_2.IsFixed))


        'write the ObjIDs

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_1"))
        resBuf.Add(New TypedValue(DxfCode.Handle, Block_1.ObjId.Handle))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_2"))
        resBuf.Add(New TypedValue(DxfCode.Handle, Block_2.ObjId.Handle))

        resBuf.Add(New TypedValue(DxfCode.Text, "GT_Block_3"))
        resBuf.Add(New TypedValue(DxfCode.Handle, Block_3.ObjId.Handle))

        'THE LABLE GRADE object ID
        resBuf.Add(New TypedValue(DxfCode.Text, "GT_NewlyAdded1_2GradeLabel"))
        resBuf.Add(New TypedValue(DxfCode.Text, NewlyAdded1_2GradeLabel))
        resBuf.Add(New TypedValue(DxfCode.Text, "GT_NewlyAdded2_3GradeLabel"))
        resBuf.Add(New TypedValue(DxfCode.Text, NewlyAdded2_3GradeLabel))


        'the POLYLINE object ID
        resBuf.Add(New TypedValue(DxfCode.Text, "GT_ReferenceLine"))
        resBuf.Add(New TypedValue(DxfCode.Handle, ReferenceLineObjId.Handle))


        Util.Write_To_Dictionary("PlaceBlock", dataKey, resBuf)
    End Sub
    Public Function RestorePreviousPlaceBlockData() As Boolean
        Dim dataKey As String = ""

        If Block_3.ObjId <> ObjectId.Null Then
            dataKey = Block_1.ObjId.Handle.ToString + "-" + Block_3.ObjId.Handle.ToString
        Else
            dataKey = Block_1.ObjId.Handle.ToString + "-" + Block_2.ObjId.Handle.ToString
        End If

        Dim foundData As ResultBuffer = Nothing
        Try
            foundData = Util.Read_From_Dictionary("PlaceBlock", dataKey)
        Catch
        End Try

        If foundData IsNot Nothing Then
            UnloadParametersForDialog(foundData)
            If (GradeOption = "Interpolate") Or (GradeOption = "Hold Distance") Or (GradeOption = "Hold Elevation") Then
                If Block_2.ObjId.IsNull = False Then
                    Block_3.ObjId = Block_2.ObjId
                    Block_3.Location = Block_2.Location

                    GetBlockOrAeccPointInformation(Block_2)

                    NewlyAddedBlock2 = Block_2.ObjId
                    Block_2.IsFixed = False

                End If
            Else
                NewlyAddedBlock2 = ObjectId.Null

                Block_3.ObjId = ObjectId.Null
                Block_2_3_Grade = 0.0
                Block_2_3_Distance = 0.0
                Block_2_3_Delta = 0.0
                Block_3.Elevation = 0.0
                Block_3.Location = New Point3d

            End If
        End If

        GetBlockOrAeccPointInformation(Block_1)


        If (GradeOption = "Interpolate") Or (GradeOption = "Hold Distance") Or (GradeOption = "Hold Elevation") Then
            GetBlockOrAeccPointInformation(Block_3)

        End If
        If GradeOption = "No Break" Then
            GetBlockOrAeccPointInformation(Block_2)
            Block_2.Elevation = Math.Round(Block_2.Elevation, ElevRounding)

        End If
        If Block_2.ObjId.IsNull = True And ((GradeOption = "Interpolate") Or (GradeOption = "Hold Distance") Or (GradeOption = "Hold Elevation")) Then
            NewlyAddedBlock2 = ObjectId.Null
        End If

    End Function
    Public Sub UnloadParametersForDialog(ByRef foundData As ResultBuffer)
        Dim data As List(Of TypedValue) = foundData.AsArray().ToList()

        For i As Integer = 0 To data.Count - 1 Step 2
            Dim key As String = data(i).Value.ToString
            Select Case key
                Case "Block_1.Elevation"
                    Block_1.Elevation = CDbl(data(i + 1).Value)

                Case "GT_Block_1_2_Grade"
                    Block_1_2_Grade = CDbl(data(i + 1).Value)
                Case "GT_Block_1_2_Delta"
                    Block_1_2_Delta = CDbl(data(i + 1).Value)
                Case "GT_Block_1_2_Distance"
                    Block_1_2_Distance = CDbl(data(i + 1).Value)

                Case "Block_2.Elevation"
                    Block_2.Elevation = CDbl(data(i + 1).Value)
                Case "GT_Block_2_3_Grade"
                    Block_2_3_Grade = CDbl(data(i + 1).Value)
                Case "GT_Block_2_3_Delta"
                    Block_2_3_Delta = CDbl(data(i + 1).Value)
                Case "GT_Block_2_3_Distance"
                    Block_2_3_Distance = CDbl(data(i + 1).Value)

                Case "Block_3.Elevation"
                    Block_3.Elevation = CDbl(data(i + 1).Value)

                Case "GT_LeaderLength"
                    LeaderLength = CDbl(data(i + 1).Value)
                Case "GT_LeaderArrow"
                    LeaderArrow = CDbl(data(i + 1).Value)
                Case "GT_TextSize"
                    TextSize = CDbl(data(i + 1).Value)
                Case "GT_LabelGrade"
                    IsLabelGrade = CBool(data(i + 1).Value)
                Case "GT_ShowPercent"
                    ShowPercent = CBool(data(i + 1).Value)
                Case "GT_ShowAtSymbol"
                    ShowAtSymbol = CBool(data(i + 1).Value)
                Case "GT_ShowDelta"
                    ShowDelta = CBool(data(i + 1).Value)
                Case "GT_ShowDistance"
                    ShowDistance = CBool(data(i + 1).Value)
                Case "GT_GradeOption"
                    GradeOption = CStr(data(i + 1).Value)
                Case "GT_Block_2"
                    Block_2.ObjId = StringExtensions.ToObjectId(CStr(data(i + 1).Value))
                Case "GT_isPL"
                    IsPolyline = CBool(data(i + 1).Value)
                Case "Block_2.Location_fixed"
                    Block2fixed_AfterDialog = CBool(data(i + 1).Value)

                Case "GT_NewlyAdded1_2GradeLabel"
                    NewlyAdded1_2GradeLabel = CStr(data(i + 1).Value)
                Case "GT_NewlyAdded2_3GradeLabel"
                    NewlyAdded2_3GradeLabel = CStr(data(i + 1).Value)

                Case "GT_ReferenceLine"
                    ReferenceLineObjId = StringExtensions.ToObjectId(CStr(data(i + 1).Value))
            End Select

        Next
    End Sub
    Public Sub ApplyGradeOptionToVariables()
        If GradeOption = "No Break" Then
            Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
            Block_1_2_Delta = Block_2.Elevation - Block_1.Elevation
            Block_1_2_Grade = Block_1_2_Delta / Block_1_2_Distance * 100

            ClearBlock3Data()
        End If
        If GradeOption = "Hold Grade" Then
            Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
            Block_1_2_Delta = Block_1_2_Grade / 100 * Block_1_2_Distance
            Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta
            ClearBlock3Data()
        End If
        If GradeOption = "Hold Delta" Then
            Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
            Block_1_2_Grade = Block_1_2_Delta / Block_1_2_Distance * 100
            Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta
            ClearBlock3Data()
        End If


        'taking block 1, 2 and 3
        'grade 1-2 and grade 2-3 can be different determined by drawing reference line/pline
        Dim totalDistance1_2_3 As Double = 0.0
        Dim totalDelta1_2_3 As Double = 0.0

        If (GradeOption = "Interpolate") Or (GradeOption = "Hold Distance") Or (GradeOption = "Hold Elevation") Then
            If Block_2.IsFixed = True Then
                Block_1_2_Distance = DistanceBetween(Block_1.Location, Block_2.Location)
                Block_2_3_Distance = DistanceBetween(Block_2.Location, Block_3.Location)
                totalDistance1_2_3 = Block_1_2_Distance + Block_2_3_Distance

                Block_1_3_Distance = DistanceBetween(Block_1.Location, Block_3.Location)
                totalDelta1_2_3 = Block_3.Elevation - Block_1.Elevation

            Else
                totalDistance1_2_3 = DistanceBetween(Block_1.Location, Block_3.Location)
                totalDelta1_2_3 = Block_3.Elevation - Block_1.Elevation
            End If

        End If

        If GradeOption = "Interpolate" Then
            Block_1_2_Grade = totalDelta1_2_3 / totalDistance1_2_3 * 100

            Block_1_2_Delta = Block_1_2_Distance * (Block_1_2_Grade / 100)
            Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta

            If Block_2.IsFixed = False Then
                If IsPolyline = True And ReferenceLineObjId <> ObjectId.Null Then
                    'move the block 2 along the polyline
                    PolarAngleAlignment(Block_1.Location, Block_3.Location, ReferenceLineObjId, Block_1_2_Distance, Block_2.Location)

                Else
                    'move block 2 radially
                    Dim a As Double = AngleBetweenPoints(Block_1.Location, Block_3.Location)
                    Block_2.Location = PolarPoint(Block_1.Location, a, Block_1_2_Distance)
                End If
            End If
            Block_2_3_Grade = Block_1_2_Grade
            Block_2_3_Distance = totalDistance1_2_3 - Block_1_2_Distance
            Block_2_3_Delta = Block_2_3_Distance * (Block_2_3_Grade / 100)

        End If


        If GradeOption = "Hold Distance" Then

            If Block_2.IsFixed = False Then
                If IsPolyline = True And ReferenceLineObjId <> ObjectId.Null Then
                    'move the block 2 along the polyline
                    PolarAngleAlignment(Block_1.Location, Block_3.Location, ReferenceLineObjId, Block_1_2_Distance, Block_2.Location)
                Else
                    'move block 2 radially
                    Dim a As Double = AngleBetweenPoints(Block_1.Location, Block_3.Location)
                    Block_2.Location = PolarPoint(Block_1.Location, a, Block_1_2_Distance)
                End If
            End If

            Block_1_2_Delta = Block_1_2_Distance * (Block_1_2_Grade / 100)
            Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta

            Block_2_3_Delta = Block_3.Elevation - Block_2.Elevation

            Block_2_3_Distance = totalDistance1_2_3 - Block_1_2_Distance
            Block_2_3_Grade = Block_2_3_Delta / Block_2_3_Distance * 100
        End If


        If GradeOption = "Hold Elevation" Then
            Block_1_2_Delta = Block_2.Elevation - Block_1.Elevation

            If Block_2.IsFixed = False Then
                Block_1_2_Distance = Block_1_2_Delta / (Block_1_2_Grade / 100)

            End If

            If IsPolyline = True And ReferenceLineObjId <> ObjectId.Null Then
                'move the block 2 along the polyline
                PolarAngleAlignment(Block_1.Location, Block_3.Location, ReferenceLineObjId, Block_1_2_Distance, Block_2.Location)

            Else
                'move block 2 radially
                Dim a As Double = AngleBetweenPoints(Block_1.Location, Block_3.Location)
                Block_2.Location = PolarPoint(Block_1.Location, a, Block_1_2_Distance)
            End If


            Block_2_3_Delta = Block_3.Elevation - Block_2.Elevation
            Block_2_3_Distance = totalDistance1_2_3 - Block_1_2_Distance
            Block_2_3_Grade = Block_2_3_Delta / Block_2_3_Distance * 100

        End If

    End Sub
    Private Sub ClearBlock3Data()
        Block_3.ObjId = Nothing
        Block_3.Location = Nothing
        Block_2_3_Grade = 0.0
        Block_2_3_Distance = 0.0
        Block_2_3_Delta = 0.0
        Block_3.Elevation = 0.0
    End Sub
    Public Sub RemoveReferenceLine()
        If ReferenceLineObjId <> ObjectId.Null Then
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor
            Using vLock As DocumentLock = doc.LockDocument
                Using vTrans As Transaction = doc.TransactionManager.StartTransaction
                    Dim pline As Entity = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
                    pline.Unhighlight()
                    ReferenceLineObjId = ObjectId.Null
                    IsPolyline = False
                    ApplyGradeOptionToVariables()
                    vTrans.Commit()
                End Using
            End Using
            ReferenceLineObjId = ObjectId.Null
            IsPolyline = False
            ApplyGradeOptionToVariables()
        End If

    End Sub
    Public Sub Grades()

    End Sub
    Public Function DistanceBetween(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
        DistanceBetween = pt1.ToPoint2d.GetDistanceTo(pt2.ToPoint2d)
    End Function
    Public Sub UpdateTheBlocks()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Using vLock As DocumentLock = doc.LockDocument
            Using vTrans As Transaction = doc.TransactionManager.StartTransaction
                DebugProc.ddebug(1, "\n Function: GT_Update_The_Blocks, IsLayout: " + doc.IsInLayout.ToString)
                'set up a point get the block information
                Dim pt As GT_Block = New GT_Block(Block_1.ObjId)
                GetBlockOrAeccPointInformation(pt)
                If pt.Elevation.ApproximatelyEquals(Block_1.Elevation) = False Then
                    Block_1.SetElevation(ElevRounding)
                End If
                If Block_2.ObjId.IsNull = True Then
                    Block_2.IsFixed = False
                End If


                If NewlyAddedBlock2 <> ObjectId.Null And NewlyAddedBlock2 <> Block_2.ObjId Then
                    If Block_2.ObjId <> ObjectId.Null Then
                        If String.IsNullOrEmpty(NewlyAdded1_2GradeLabel) = False Then
                            DeleteARelationship(NewlyAdded1_2GradeLabel)
                            NewlyAdded1_2GradeLabel = ""
                        End If
                        If String.IsNullOrEmpty(NewlyAdded2_3GradeLabel) = False Then
                            DeleteARelationship(NewlyAdded2_3GradeLabel)
                            NewlyAdded2_3GradeLabel = ""
                        End If

                        Dim myEntity As Entity = NewlyAddedBlock2.GetObject(OpenMode.ForWrite)
                        myEntity.Erase()
                        NewlyAddedBlock2 = ObjectId.Null
                    End If
                End If

                If Block_2.ObjId.IsNull = False Then
                    'set up a point get the block information
                    Dim pt2 As GT_Block = New GT_Block(Block_2.ObjId)
                    GetBlockOrAeccPointInformation(pt2)
                    If Block_2.Elevation.ApproximatelyEquals(pt2.Elevation) = False Then

                        Block_2.SetElevation(ElevRounding)
                    End If
                    If DistanceBetween(Block_2.Location, pt2.Location) > 0.001 Then
                        MoveLocation(Block_2.ObjId, Block_2.Location.X, Block_2.Location.Y, Block_2.Location.Z)

                    End If
                End If
                If Block_2.ObjId.IsNull = True Then
                    If String.IsNullOrEmpty(NewlyAdded1_2GradeLabel) = False Then
                        DeleteARelationship(NewlyAdded1_2GradeLabel)
                        NewlyAdded1_2GradeLabel = ""
                    End If
                    If String.IsNullOrEmpty(NewlyAdded2_3GradeLabel) = False Then
                        DeleteARelationship(NewlyAdded2_3GradeLabel)
                        NewlyAdded2_3GradeLabel = ""
                    End If
                    Block_2.ObjId = MakeBlock2()
                    NewlyAddedBlock2 = Block_2.ObjId
                End If
                If Block_3.ObjId.IsNull = False And Block_3.Elevation <> 0.0 And Block_2_3_Distance <> 0.0 Then
                    Dim pt3 As GT_Block = New GT_Block(Block_3.ObjId)
                    GetBlockOrAeccPointInformation(pt3)

                    If pt3.Elevation.ApproximatelyEquals(Block_3.Elevation) = False Then
                        Block_3.SetElevation(ElevRounding)

                    End If
                End If
                If UseBlock <> "classic" Then
                    LabelGradeReactor(IsLabelGrade)
                Else
                    'must be classic use
                    LabelGradeClassic()
                End If

                If LoadOnStartup = 1 AndAlso ReferenceLineObjId = ObjectId.Null Then
                    'no reactors
                    'it is a dim point
                    If GradeOption = "Hold Grade" Then
                        AddRelationship(Block_1.ObjId, Block_2.ObjId, Block_1_2_Grade, 0.0)
                    End If

                    If GradeOption = "Hold Delta" Then
                        AddRelationship(Block_1.ObjId, Block_2.ObjId, 0.0, Block_1_2_Delta)
                    End If

                    If (GradeOption = "Hold Distance") Or (GradeOption = "Interpolate") Then
                        AddRelationship(Block_1.ObjId, Block_2.ObjId, Block_1_2_Grade, 0.0)
                    End If
                    If GradeOption = "No Break" Then
                        DeleteRelationship(Block_2.ObjId, "Elev")
                    End If

                    If GradeOption = "Hold Elevation" Then
                    End If

                End If

                vTrans.Commit()
            End Using
        End Using

    End Sub
    Private Sub DeleteRelationship(ByRef objId As ObjectId)
        Dim cmpKey As String = objId.Handle.ToString
        Dim rs As New ceRelationShip(cmpKey)
        rs.Delete()
    End Sub
    Private Sub DeleteRelationship(ByRef objId As ObjectId, ByVal subKey As String)
        Dim cmpKey As String = objId.Handle.ToString & "-" & subKey.ToUpper
        Try
            Dim rs As New ceRelationShip(cmpKey)
            rs.Delete()
        Catch ex As System.Exception
        End Try
    End Sub
    Public Sub AddRelationship(ByRef firstPtObjId As ObjectId, ByRef secondPtObjId As ObjectId, ByRef relSlope As Double, ByRef relDelta As Double)
        Dim firstType As String = firstPtObjId.ObjectClass.DxfName
        Dim secondType As String = secondPtObjId.ObjectClass.DxfName
        Dim optGrade = relSlope / 100
        If firstType = "AECC_COGO_POINT" And secondType = "AECC_COGO_POINT" Then
            '2 cg points
            Dim pt1 As Autodesk.AECC.Interop.Land.AeccPoint = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim pt2 As Autodesk.AECC.Interop.Land.AeccPoint = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim rs As ceRelationShip = New ceRelationShip(pt1, pt2, optGrade, relDelta)
            rs.WriteRelationship()
            rs.UpdateTarget()

        ElseIf firstType = "AECC_COGO_POINT" And secondType = "INSERT" Then
            Dim pt1 As Autodesk.AECC.Interop.Land.AeccPoint = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim pt2 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim rs As New ceRelationShip(pt1, pt2, "elev", optGrade, relDelta)
            rs.WriteRelationship()
            rs.UpdateTarget()

        ElseIf firstType = "INSERT" And secondType = "AECC_COGO_POINT" Then
            'cogo and block
            Dim pt1 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim pt2 As Autodesk.AECC.Interop.Land.AeccPoint = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim rs As ceRelationShip = New ceRelationShip(pt1, "elev", pt2, optGrade, relDelta)
            rs.WriteRelationship()
            rs.UpdateTarget()


        ElseIf firstType = "INSERT" And secondType = "INSERT" Then
            'two blocks
            Dim pt1 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim pt2 As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim rs As ceRelationShip = New ceRelationShip(pt1, "elev", pt2, "elev", optGrade, relDelta)
            rs.WriteRelationship()
            rs.UpdateTarget()


        End If
    End Sub
    Public Function MakeBlock2() As ObjectId
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument

        DebugProc.ddebug(1, "\n Function: PlaceBlK" + Block_1_2_Distance.ToString + " " + IsPolyline.ToString + " " + Block_2.ObjId.Handle.ToString + " clayer=" + Core.Application.GetSystemVariable("clayer").ToString + ",IsLayout=" + doc.IsInLayout.ToString)
        Dim CurLayer = Core.Application.GetSystemVariable("CLAYER").ToString
        Dim isLayout = doc.IsInLayout


        DebugProc.ddebug(1, "\n Function: PlaceBlK" + Block_1_2_Distance.ToString + " " + IsPolyline.ToString + " " + Block_2.ObjId.Handle.ToString + " clayer=" + CurLayer + ",IsLayout=" + isLayout.ToString)

        Dim myBlockName As String = "point"
        If String.IsNullOrEmpty(myBlockName) = True Then

        End If

        Dim ang As Double = 0.0
        If IsPolyline = True And ReferenceLineObjId <> ObjectId.Null Then
            ang = AngleBetweenPoints(Block_1.Location, Block_2.Location)
            ang += (System.Math.PI / 2)
        Else
            ang = AngleBetweenPoints(Block_1.Location, Block_2.Location)
        End If

        If Block_2.Location <> Nothing Then
            If doc.IsInLayout Then
                doc.Editor.SwitchToModelSpace()
            End If

            Util.Read_From_Dictionary_Value_String("Default Point Settings", "Default Point Group")

            If doc.IsInLayout Then
                doc.Editor.SwitchToPaperSpace()
            End If
            Block_2.IsFixed = False
            Return Nothing

        End If

    End Function

    Public Sub LabelGradeReactor(ByRef GT_IsLabelGrade As Boolean)

        'first update the labels
        If GT_IsLabelGrade = True Then
            ShowArrow = Not (LeaderLength <= 0)
            'remove the old one
            'dtype is a variable that will determines what function to use
            Dim block1Type As String = "", block2Type As String = "", block3Type As String = ""
            If Block_1.ObjId.IsNull = False Then block1Type = Block_1.ObjId.ObjectClass.DxfName
            If Block_2.ObjId.IsNull = False Then block2Type = Block_2.ObjId.ObjectClass.DxfName
            If Block_3.ObjId.IsNull = False Then block3Type = Block_3.ObjId.ObjectClass.DxfName

            If String.IsNullOrEmpty(NewlyAdded1_2GradeLabel) = False Then
                DeleteARelationship(NewlyAdded1_2GradeLabel)
                NewlyAdded1_2GradeLabel = ""
            End If
            If block1Type = "INSERT" And block2Type = "INSERT" Then
                If UseBlock = "leader" Then
                    NewlyAdded1_2GradeLabel = ceAddBlockToBlockSlopeLabel(Block_1.ObjId, Block_2.ObjId)
                Else
                    NewlyAdded1_2GradeLabel = ceAddBlockToBlockSlopeBlock(Block_1.ObjId, Block_2.ObjId)
                End If

            ElseIf block1Type = "AECC_COGO_POINT" And block2Type = "AECC_COGO_POINT" Then
                If UseBlock = "leader" Then
                    NewlyAdded1_2GradeLabel = ceAddPointToPointSlopeLabel(Block_1.ObjId, Block_2.ObjId, ShowArrow)
                Else
                    NewlyAdded1_2GradeLabel = ceAddPointToPointSlopeBlock(Block_1.ObjId, Block_2.ObjId)
                End If

            Else
                MsgBox("Unable to Add Reactor Slope")
            End If
            If (GradeOption = "Hold Distance") Or (GradeOption = "Hold Elevation") Or (GradeOption = "Interpolate") Then
                If block2Type = "INSERT" And block3Type = "INSERT" Then
                    If UseBlock = "leader" Then
                        NewlyAdded2_3GradeLabel = ceAddBlockToBlockSlopeLabel(Block_2.ObjId, Block_3.ObjId)
                    Else
                        NewlyAdded2_3GradeLabel = ceAddBlockToBlockSlopeBlock(Block_2.ObjId, Block_3.ObjId)
                    End If

                ElseIf block2Type = "AECC_COGO_POINT" And block3Type = "AECC_COGO_POINT" Then

                    If UseBlock = "leader" Then
                        NewlyAdded2_3GradeLabel = ceAddPointToPointSlopeLabel(Block_2.ObjId, Block_3.ObjId, True)
                    Else
                        NewlyAdded2_3GradeLabel = ceAddPointToPointSlopeBlock(Block_2.ObjId, Block_3.ObjId)

                    End If
                Else
                    MsgBox("Unable to Add Reactor Slope")
                End If
            Else
                If String.IsNullOrEmpty(NewlyAdded2_3GradeLabel) = False Then
                    DeleteARelationship(NewlyAdded2_3GradeLabel)
                    NewlyAdded2_3GradeLabel = ""
                End If
            End If
        End If

    End Sub
    Public Shared Function AddPointTOPointSlopeLabel(ByRef mypoint1 As Autodesk.AECC.Interop.Land.AeccPoint, ByRef mypoint2 As Autodesk.AECC.Interop.Land.AeccPoint, ByRef optDistance As Boolean, ByRef optGrade As Boolean, ByRef OptAtSymbol As Boolean, ByRef OptArrow As Boolean, ByRef OptSlope As Boolean, ByRef optDelta As Boolean, ByRef LeaderArrowSize As Double, ByRef LeaderLength As Double, ByRef TextSize As Double, ByRef MyAcadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity) As String
        Dim rs As ceRelationShip = New ceRelationShip(mypoint1, mypoint2, optDistance, optGrade, OptAtSymbol, OptArrow, OptSlope, optDelta, LeaderLength, LeaderArrowSize, TextSize, MyAcadEntity)
        rs.WriteRelationship()
        rs.UpdateTarget()
        Return rs.Key
    End Function

    Public Shared Function AddPointToPointSlopeBlock(ByRef mypoint1 As Autodesk.AECC.Interop.Land.AeccPoint, ByRef mypoint2 As Autodesk.AECC.Interop.Land.AeccPoint, ByRef optDistance As Boolean, ByRef optGrade As Boolean, ByRef OptAtSymbol As Boolean, ByRef OptArrow As Boolean, ByRef OptSlope As Boolean, ByRef optDelta As Boolean, ByRef LeaderArrowSize As Double, ByRef LeaderLength As Double, ByRef TextSize As Double, ByRef MyAcadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity) As String


        Dim rs As ceRelationShip = New ceRelationShip(mypoint1, mypoint2, optDistance, optGrade, OptAtSymbol, optDelta, TextSize, MyAcadEntity)
        If rs.IsBroken Then
            rs.RecreateDeletedEntities()
        End If
        rs.WriteRelationship()
        rs.UpdateTarget()
        Return rs.Key
    End Function

    Public Sub LabelGradeClassic()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument


        DebugProc.ddebug(1, "\n Function: GT_IsLabelGradepb_blk1_DIST clayer " + Core.Application.GetSystemVariable("clayer").ToString + Block_1.Elevation.ToString + Block_2.Elevation.ToString + Block_3.Elevation.ToString + "optlopt,IsLayout:" + doc.IsInLayout.ToString + " GT_IsLabelGrade " + IsLabelGrade.ToString)


        If IsLabelGrade = True Then
            'remove the old one
            If String.IsNullOrEmpty(NewlyAdded1_2GradeLabel) = False Then
                Dim objId As ObjectId = StringExtensions.ToObjectId(NewlyAdded1_2GradeLabel)
                If objId <> ObjectId.Null Then
                    Dim myEntity As Entity = objId.GetObject(OpenMode.ForWrite)
                    myEntity.Erase()
                End If

                NewlyAdded1_2GradeLabel = ""
            End If
            If String.IsNullOrEmpty(NewlyAdded2_3GradeLabel) = False Then
                Dim objId As ObjectId = StringExtensions.ToObjectId(NewlyAdded2_3GradeLabel)
                If objId <> ObjectId.Null Then
                    Dim myEntity As Entity = objId.GetObject(OpenMode.ForWrite)
                    myEntity.Erase()
                    NewlyAdded2_3GradeLabel = ""
                End If

                NewlyAdded2_3GradeLabel = ""
            End If
            If (GradeOption = "Hold Distance") Or (GradeOption = "Hold Elevation") Or (GradeOption = "Interpolate") Then

            End If

        End If
    End Sub
    Public Sub DisplayBearing(ByVal pt1 As Point3d, ByVal pt2 As Point3d, ByVal bearDist As Double)

        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim bearing As String = GetBearing(pt1, pt2)

        ed.WriteMessage(vbLf & " Bearing: " + bearing.ToString + " Distance: " + bearDist.ToString)

    End Sub
    Public Function GetBearing(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As String

        Dim bearing As Double = pt1.ToPoint2d.GetVectorTo(pt2.ToPoint2d).Angle

        If bearing < 0 Then
            bearing += 2 * System.Math.PI
        End If

        Dim bearingstring As String = ceApp.AcadCOMApp.ActiveDocument.Utility.AngleToString(bearing, Autodesk.AutoCAD.Interop.Common.AcAngleUnits.acDegreeMinuteSeconds, 4)
        'correct but replace dd
        If bearingstring.Substring(5, 1) = "d" Then
            bearingstring = bearingstring.Substring(1, 4) & "%d" & bearingstring.Substring(6)
        End If
        If bearingstring.Substring(4, 1) = "d" Then
            bearingstring = bearingstring.Substring(1, 3) & "%d" & bearingstring.Substring(5)
        End If
        Return bearingstring

    End Function
    Public Function PickThePline() As Boolean
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim AlignLineObjId As ObjectId = ed.GetAlignLinePolylineOrArc("\nPick the alignment, pline or arc: ")
        Using vLock As DocumentLock = doc.LockDocument
            Using vTrans As Transaction = doc.TransactionManager.StartTransaction
                If AlignLineObjId <> ObjectId.Null Then
                    If ReferenceLineObjId <> ObjectId.Null Then
                        Dim prevPline As Entity = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
                        prevPline.Unhighlight()
                    End If

                    ReferenceLineObjId = AlignLineObjId
                    Dim pline As Entity = ReferenceLineObjId.GetObject(OpenMode.ForWrite)
                    pline.Highlight()

                    DebugProc.ddebug(1, "\n Function: c:frmPBlk_gbnPL_OnClicked spot 2" + IsPolyline.ToString + " " + doc.IsInLayout.ToString)

                    If doc.IsInLayout Then
                        ed.SwitchToPaperSpace()
                    End If
                    ApplyGradeOptionToVariables()

                ElseIf ReferenceLineObjId.IsNull Then
                    IsPolyline = False
                    Return False
                End If
                vTrans.Commit()

            End Using
        End Using
        Return True
    End Function
    Public Function PolarAngleAlignment(ByRef pt1 As Point3d, ByRef pt2 As Point3d, ByRef refLine As ObjectId, ByRef distAlongLine As Double, ByRef outPoint As Point3d) As Double
        'pt 1 is fixed
        'pt 2 is being moved
        'distance along the line is fixed
        'move pt 2 that distance along the polyline

        Dim pl As Curve
        Dim distAtPt1 As Double, distAtPt2 As Double
        Dim targetDist As Double

        pl = refLine.GetObject(OpenMode.ForRead)
        distAtPt1 = pl.GetDistAtPoint(pl.GetClosestPointTo(pt1, True))
        distAtPt2 = pl.GetDistAtPoint(pl.GetClosestPointTo(pt2, True))


        If distAtPt1 < distAtPt2 Then
            targetDist = distAtPt1 + distAlongLine
        Else
            targetDist = distAtPt1 - distAlongLine
        End If


        'finding a point at a distance along the 2d or 3d polyline
        outPoint = pl.GetPointAtDist(targetDist)
        Return (AngleBetweenPoints(pt1, pt2))

    End Function
    Public Sub HoldElevation()

        Block_1_2_Grade = Grade1_2Field.Grade
        Block_2_3_Grade = Grade2_3Field.Grade

        If Block_3.Elevation = 0.0 Then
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
    Public Sub CloseFields2_3()
        Default_Grade = Grade1_2Field.Grade
        Block_1_2_Grade = Grade1_2Field.Grade
        Block_2_3_Grade = Grade2_3Field.Grade

        If Block_2.IsFixed = True Then
            Block_2.IsFixed = False
            Original_Distance = Block_1_3_Distance
        End If

        Block_2.Elevation = Block_3.Elevation
        Block_2.Location = Block_3.Location
        Block_2.ObjId = Block_3.ObjId

        Block_1_2_Distance = Original_Distance
        Block_1_2_Delta = Block_2.Elevation - Block_1.Elevation
        Block_1_2_Grade = Block_1_2_Delta / Block_1_2_Distance * 100

        Block_2_3_Distance = 0.0
        Block_2_3_Delta = 0.0
        Block_2_3_Grade = 0.0
        Block_3.Elevation = 0.0

        Grade1_2Field.Grade = Block_1_2_Grade
        Grade2_3Field.Grade = 0.0

    End Sub
    Public Sub Interpolate()

        Original_Distance = Block_1_2_Distance + Block_2_3_Distance
        Block_3.ObjId = Block_2.ObjId

        Block_1_2_Grade = Grade1_2Field.Grade
        Block_2_3_Grade = Grade2_3Field.Grade
        Block_3.Elevation = Block_2.Elevation
        Block_3.Location = Block_2.Location
        Block_2.ObjId = ObjectId.Null


        'if dist = to the total dist then set to default
        If Block_1_2_Distance = Original_Distance Then Block_1_2_Distance = Default_Distance
        Block_2_3_Distance = Original_Distance - Block_1_2_Distance

        If Block_3.Elevation = 0.0 Then Block_3.Elevation = Block_2.Elevation
        Block_1_2_Grade = Math.Round((Block_3.Elevation - Block_1.Elevation) / Original_Distance * 100, SlopeRounding)
        Block_2_3_Grade = Block_1_2_Grade
        Grade1_2Field.Grade = Block_1_2_Grade
        Grade2_3Field.Grade = Block_2_3_Grade
        Block_1_2_Delta = Block_1_2_Distance * (Block_1_2_Grade / 100)
        Block_2.Elevation = Block_1.Elevation + Block_1_2_Delta

        Block_2_3_Delta = Block_2_3_Distance * (Block_2_3_Grade / 100)
        Block_3.Elevation = Block_2.Elevation + Block_2_3_Delta

    End Sub
    Public Sub Recalc_Elev3_using_Elev2_and_Grade_2_3()
        Block_2_3_Delta = Block_2_3_Distance * (Block_2_3_Grade / 100)
        Block_3.Elevation = Block_2.Elevation + Block_2_3_Delta

    End Sub
    Public Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
        Block_2_3_Delta = Block_3.Elevation - Block_2.Elevation
        Block_2_3_Grade = Block_2_3_Delta / Block_2_3_Distance * 100
        Grade2_3Field.Grade = Block_2_3_Grade

    End Sub
    Private Sub GetBlockOrAeccPointInformation(ByRef gtBlk As GT_Block)
        Using acTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
            If gtBlk.ObjId.ObjectClass.DxfName = "AECC_COGO_POINT" Then

                Dim cp As Autodesk.Civil.DatabaseServices.CogoPoint = gtBlk.ObjId.GetObject(OpenMode.ForRead)
                gtBlk.Elevation = cp.Elevation
                gtBlk.Location = New Point3d(cp.Easting, cp.Northing, cp.Elevation)
            ElseIf gtBlk.ObjId.ObjectClass.DxfName = RXObject.GetClass(GetType(BlockReference)).DxfName Then
                Dim blkRef As BlockReference = gtBlk.ObjId.GetObject(OpenMode.ForRead)
                gtBlk.Elevation = blkRef.Position.Z
                gtBlk.Location = blkRef.Position
            ElseIf gtBlk.ObjId.ObjectClass.DxfName = "AECC_POINT" Then
                gtBlk.ObjId.GetObject(OpenMode.ForRead)
            End If
        End Using
    End Sub
    Private Sub MoveLocation(ByRef objId As ObjectId, ByRef easting As Double, ByRef northing As Double, ByRef elevation As Double)
        If objId.ObjectClass.DxfName = "AECC_COGO_POINT" Then
            Dim cp As Autodesk.AECC.Interop.Land.AeccPoint = objId.GetObject(OpenMode.ForWrite).AcadObject
            cp.Elevation = elevation
            cp.Northing = northing
            cp.Easting = easting
        ElseIf objId.ObjectClass.DxfName = RXObject.GetClass(GetType(BlockReference)).DxfName Then
            Dim blkRef As BlockReference = objId.GetObject(OpenMode.ForWrite)
            blkRef.Position = New Point3d(easting, northing, elevation)

        End If
    End Sub

    Private Function ceAddBlockToBlockSlopeLabel(ByRef blk1ObjId As ObjectId, ByRef blk2ObjId As ObjectId) As String

        Dim polylineEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
        If ReferenceLineObjId.IsNull = False Then

            polylineEnt = ReferenceLineObjId.GetObject(OpenMode.ForWrite).AcadObject

        End If


        Dim blk1Pt As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk1ObjId.OldIdPtr.ToInt64)
        Dim blk2Pt As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk2ObjId.OldIdPtr.ToInt64)


        'Blocks need to have an arrow in the relationship class.
        Dim myPoint As ceRelationShip = New ceRelationShip(blk1Pt, "elev", blk2Pt, "elev", ShowDistance, ShowPercent, ShowAtSymbol, True, True, ShowDelta, LeaderLength, LeaderArrow, TextSize, polylineEnt)

        myPoint.WriteRelationship()
        myPoint.UpdateTarget()
        Return myPoint.Key
    End Function
    Private Function ceAddBlockToBlockSlopeBlock(ByRef blk1ObjId As ObjectId, ByRef blk2ObjId As ObjectId) As String

        Dim polylineEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
        If ReferenceLineObjId.IsNull = False Then

            polylineEnt = ReferenceLineObjId.GetObject(OpenMode.ForWrite).AcadObject

        End If


        Dim blk1Pt As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk1ObjId.OldIdPtr.ToInt64)
        Dim blk2Pt As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk2ObjId.OldIdPtr.ToInt64)


        Dim myPoint As ceRelationShip = New ceRelationShip(blk1Pt, "elev", blk2Pt, "elev", ShowDistance, ShowPercent, ShowAtSymbol, ShowDelta, TextSize, polylineEnt)

        myPoint.WriteRelationship()
        myPoint.UpdateTarget()
        Return myPoint.Key
    End Function
    Private Function ceAddPointToPointSlopeLabel(ByRef blk1ObjId As ObjectId, ByRef blk2ObjId As ObjectId, ByVal arrowOption As Boolean) As String

        Dim polylineEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
        If ReferenceLineObjId.IsNull = False Then
            polylineEnt = ReferenceLineObjId.GetObject(OpenMode.ForWrite).AcadObject
        End If

        Dim blk1Pt As Autodesk.AECC.Interop.Land.AeccPoint = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk1ObjId.OldIdPtr.ToInt64)
        Dim blk2Pt As Autodesk.AECC.Interop.Land.AeccPoint = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk2ObjId.OldIdPtr.ToInt64)

        Dim myPoint As ceRelationShip = New ceRelationShip(blk1Pt, blk2Pt, ShowDistance, ShowPercent, ShowAtSymbol, ShowArrow, True, ShowDelta, LeaderLength, LeaderArrow, TextSize, polylineEnt)
        myPoint.WriteRelationship()
        myPoint.UpdateTarget()
        Return myPoint.Key
    End Function
    Private Function ceAddPointToPointSlopeBlock(ByRef pt1ObjId As ObjectId, ByRef pt2ObjId As ObjectId) As String

        Dim polylineEnt As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
        If ReferenceLineObjId.IsNull = False Then
            polylineEnt = ReferenceLineObjId.GetObject(OpenMode.ForWrite).AcadObject
        End If

        Dim pt1Pt As Autodesk.AECC.Interop.Land.AeccPoint = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(pt1ObjId.OldIdPtr.ToInt64)
        Dim pt2Pt As Autodesk.AECC.Interop.Land.AeccPoint = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(pt2ObjId.OldIdPtr.ToInt64)

        Dim myPoint As ceRelationShip = New ceRelationShip(pt1Pt, pt2Pt, ShowDistance, ShowPercent, ShowAtSymbol, ShowDelta, TextSize, polylineEnt)
        myPoint.WriteRelationship()
        myPoint.UpdateTarget()
        Return myPoint.Key
    End Function

#End Region

End Class
