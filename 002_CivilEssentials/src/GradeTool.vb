' Holds the state of an interactive grading calculation between two or three picked drawing
' objects, COGO points or block references, and writes the results back into the drawing. The pick
' methods fill the GT_Block holders with elevation and plan location, and the UpdatePickedDistance
' routines turn these into distances, deltas and percent grades. ApplyGradeOptionToVariables then
' solves the unknown values according to GradeOption. UpdateBlocks applies a change in a fixed
' order: recompute, push elevations and positions to the drawing and create block 2 or grade
' labels as needed, then store the parameters in a dictionary record keyed by the object handles.
' RestorePreviousPlaceBlockData reads that record back with the same key, so the block ids must be
' set first, and the dialog methods need CreateGradeFields to have run.
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AECC.Interop.Land
Imports System.Math
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' All calculation state lives in public properties, so callers can read or change any value
''' between calls. Most methods read and write these shared fields directly instead of passing
''' values, which makes the order of calls significant.
''' </summary>
Public Class GradeTool

    'Grade Tool object keeps track of settings
    Public Property UseBlock As String
    ''' <summary>
    ''' Read from the LoadOnStartup section of the settings file with a default of 2.
    ''' UpdateTheBlocks writes grade relationships only when this value is exactly 1.
    ''' </summary>
    Public Property LoadOnStartup As Integer

    ''' <summary>
    ''' Reference end of the calculation. The 1-2 values below run from Block_1 to Block_2: grades
    ''' are percents, deltas are later elevation minus earlier elevation, and distances are plan
    ''' distances from DistanceBetween.
    ''' </summary>
    Public Property Block_1 As GT_Block
    Public Property Block_1_2_Grade As Double
    Public Property Block_1_2_Delta As Double
    Public Property Block_1_2_Distance As Double
    Public Property Block_1_3_Distance As Double

    ''' <summary>
    ''' Block_2 is the object whose elevation is solved, and in three-point modes also its position.
    ''' Its IsFixed flag tells ApplyGradeOptionToVariables whether the picked location must be kept.
    ''' </summary>
    Public Property Block_2 As GT_Block
    Public Property Block_2_3_Grade As Double
    Public Property Block_2_3_Delta As Double
    Public Property Block_2_3_Distance As Double

    ''' <summary>
    ''' Far end used by the Interpolate, Hold Distance and Hold Elevation options. The two-point
    ''' options reset it through ClearBlock3Data.
    ''' </summary>
    Public Property Block_3 As GT_Block

    ''' <summary>
    ''' When false, LabelGradeReactor returns at once and LabelGradeClassic skips its erase steps,
    ''' so no grade labels are created or replaced.
    ''' </summary>
    Public Property IsLabelGrade As Boolean
    Public Property ShowDistance As Boolean
    Public Property ShowPercent As Boolean
    Public Property ShowGrade As Boolean
    Public Property ShowAtSymbol As Boolean
    Public Property ShowDelta As Boolean
    ''' <summary>
    ''' A length of zero or less turns ShowArrow off in LabelGradeReactor.
    ''' </summary>
    Public Property LeaderLength As Double
    Public Property LeaderArrow As Double
    Public Property TextSize As Double
    ''' <summary>
    ''' Curve chosen in PickThePline. When it is set and IsPolyline is true, block 2 is placed along
    ''' this curve by PolarAngleAlignment instead of on the straight line from block 1 to block 3.
    ''' While any curve is held, UpdateTheBlocks writes no relationships.
    ''' </summary>
    Public Property ReferenceLineObjId As ObjectId
    Public Property IsPolyline As Boolean
    ''' <summary>
    ''' Compared as exact text against "No Break", "Hold Grade", "Hold Delta", "Interpolate", "Hold
    ''' Distance" and "Hold Elevation". Any other value leaves every option branch of
    ''' ApplyGradeOptionToVariables untouched.
    ''' </summary>
    Public Property GradeOption As String
    ''' <summary>
    ''' Filled from the saved Block_2.Location_fixed entry. Restoring sets only this flag and does
    ''' not copy it into Block_2.IsFixed.
    ''' </summary>
    Public Property Block2fixed_AfterDialog As Boolean
    ''' <summary>
    ''' Id of a block 2 that this tool created or marked during a restore. UpdateTheBlocks erases
    ''' that object, together with its labels, once a different Block_2 takes its place.
    ''' </summary>
    Public Property NewlyAddedBlock2 As ObjectId
    ''' <summary>
    ''' Keys returned by the relationship builders for the 1-2 and 2-3 labels. An empty string means
    ''' there is no label to delete before a new one is made.
    ''' </summary>
    Public Property NewlyAdded1_2GradeLabel As String
    Public Property NewlyAdded2_3GradeLabel As String
    Public Property ShowArrow As Boolean


    ''' <summary>
    ''' Fallbacks used when a split point has to be invented. Interpolate uses Default_Distance when
    ''' block 2 lies at the full length, and HoldElevation seeds both distance and grade from these
    ''' values.
    ''' </summary>
    Public Property Default_Distance As Double
    Public Property Default_Grade As Double
    ''' <summary>
    ''' Total plan length from block 1 to block 3. Interpolate and CloseFields2_3 capture it so the
    ''' 2-3 distance can be taken as this total minus the 1-2 distance.
    ''' </summary>
    Public Property Original_Distance As Double

    Public Property IsDirty As Boolean


    'Dialog box fields
    Public Property WhichField As String
    ''' <summary>
    ''' Created by CreateGradeFields. HoldElevation, CloseFields2_3, Interpolate and
    ''' Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3 read or write these fields, so that
    ''' method must run before any of them.
    ''' </summary>
    Public Property Grade1_2Field As frmGradeTool.GradeClass
    Public Property Grade2_3Field As frmGradeTool.GradeClass
    ''' <summary>
    ''' Decimal places: SlopeRounding for percent grades in Interpolate and the grade fields,
    ''' ElevRounding for the SetElevation calls and for the No Break restore.
    ''' </summary>
    Public Property SlopeRounding As Integer = 4
    Public Property ElevRounding As Integer = 3
    Public Property DistanceRounding As Integer = 3


    ''' <summary>
    ''' Loads the display and label settings from menusettings.ini, creates empty holders for the
    ''' three blocks and sets the default split distance and grade.
    ''' </summary>
    Public Sub New()
        'Constructor

        Dim sIniFile$
        Dim curDB As Database = GetCurDwg()
        Try
            ' A failed lookup raises an AutoCAD exception. It is caught here, and the empty path
            ' is then passed to every ReadSetting call.
            sIniFile = HostApplicationServices.Current.FindFile("menusettings.ini", curDB, FindFileHint.Default)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            sIniFile = ""
        End Try

        ' The three GT_Block holders exist before any pick, so later code can assign their fields
        ' without checking for Nothing.
        Block_1 = New GT_Block
        Block_2 = New GT_Block
        Block_3 = New GT_Block
        UseBlock = ReadSetting("Grade Tool", "Use Block or Leader", sIniFile, "block")

        ' Flags are stored as the text "1"; any other stored text reads as False. The ShowPercent
        ' flag comes from the "Show Grade" entry and defaults to on, while distance, @ and delta
        ' default to off.
        ShowDistance = (ReadSetting("Grade Tool", "Show Distance", sIniFile, "0") = "1")
        ShowPercent = (ReadSetting("Grade Tool", "Show Grade", sIniFile, "1") = "1")
        ShowAtSymbol = (ReadSetting("Grade Tool", "Show @", sIniFile, "0") = "1")

        ShowDelta = (ReadSetting("Grade Tool", "Show Delta", sIniFile, "0") = "1")

        LeaderLength = ReadSetting("Grade Tool", "Leader Length", sIniFile, "7.5").ToDouble
        LeaderArrow = ReadSetting("Grade Tool", "Leader Arrow", sIniFile, "1").ToDouble
        TextSize = ReadSetting("Grade Tool", "Text Size", sIniFile, "1").ToDouble

        ' LoadOnStartup is read from its own section rather than "Grade Tool", so it can be shared
        ' with other settings under that section name.
        LoadOnStartup = ReadSetting("LoadOnStartup", "LoadReactors", sIniFile, "2").ToInteger

        ' Starting values for new splits: a 10 unit distance and a 3 percent grade.
        Default_Distance = 10.0
        Default_Grade = 3.0


    End Sub

    ''' <summary>
    ''' Reads one entry with IniReader. A Nothing result, meaning the entry was not found, is
    ''' replaced by defaultval; any other result is returned as it was read.
    ''' </summary>
    Private Function ReadSetting(section As String, entry As String, filename As String, defaultval As String) As String
        'Loads a setting from the ini file. Returns a default value if no ini or if setting no found.

        Dim inif As New Org.Mentalis.Files.IniReader(filename)

        Dim kvp As Object = inif.ReadString(section, entry)
        If kvp Is Nothing Then Return defaultval
        Return kvp

    End Function

    ''' <summary>
    ''' Wraps each text box and its two labels in a GradeClass that rounds grades to SlopeRounding
    ''' places. These wrappers are what the dialog methods use to read and show grades.
    ''' </summary>
    Public Sub CreateGradeFields(ByRef txtGrade1_2 As TextBox, ByRef lblGrade1_2 As Label, ByRef lblGrade1_2b As Label, ByRef txtGrade2_3 As TextBox, ByRef lblGrade2_3a As Label, ByRef lblGrade2_3b As Label)
        Grade1_2Field = New frmGradeTool.GradeClass(txtGrade1_2, lblGrade1_2, lblGrade1_2b, Me.SlopeRounding)
        Grade2_3Field = New frmGradeTool.GradeClass(txtGrade2_3, lblGrade2_3a, lblGrade2_3b, Me.SlopeRounding)

    End Sub

    ''' <summary>
    ''' The order matters. Values are solved first, then pushed to the drawing; UpdateTheBlocks can
    ''' create block 2 and new label keys. Only then are the values saved, so the stored record
    ''' holds those new ids. The graphics flush makes the edits show at once.
    ''' </summary>
    Public Sub UpdateBlocks()

        Me.ApplyGradeOptionToVariables()
        Me.UpdateTheBlocks()
        Me.SavePlaceBlockData()
        Autodesk.AutoCAD.Internal.Utils.FlushGraphics()

    End Sub

    ''' <summary>
    ''' Reloads the values saved for the current block pair. The record is found by the ids held at
    ''' the moment of the call.
    ''' </summary>
    Public Sub Reset()
        'Reset all the fields
        Me.RestorePreviousPlaceBlockData()

    End Sub

    ''' <summary>
    ''' Public entry point that forwards all four defaults to PlaceBlockCore.
    ''' </summary>
    Public Sub PlaceBlock(ByRef defaultOption As String, ByRef defaultSlope As Double, ByRef defaultDistance As Double, ByRef defaultDelta As String)
        PlaceBlockCore(defaultOption, defaultSlope, defaultDistance, defaultDelta)
    End Sub

    ''' <summary>
    ''' Chooses between PlaceBlock and NewPlaceBlock from the major version number of the running
    ''' host. The ByRef defaults are passed through unchanged.
    ''' </summary>
    Public Sub PlaceBlockCore(ByRef defaultOption As String, ByRef defaultSlope As Double, ByRef defaultDistance As Double, ByRef defaultDelta As String)
        If (Autodesk.AutoCAD.ApplicationServices.Core.Application.Version.Major = 18.1) Then
            Me.PlaceBlock(defaultOption, defaultSlope, defaultDistance, defaultDelta)
        Else
            Me.NewPlaceBlock(defaultOption, defaultSlope, defaultDistance, defaultDelta)
        End If
    End Sub

    ''' <summary>
    ''' Runs the interactive pick cycle. Each pass picks block 1 and block 2 with the given option,
    ''' slope and distance as starting values, then clears block 3 and solves the grade.
    ''' </summary>
    Public Sub NewPlaceBlock(ByRef defaultOption As String, ByRef defaultSlope As Double, ByRef defaultDistance As Double, ByRef defaultDelta As String)


        ' The loop has no exit test of its own. It ends only when PickBlock1 or PickBlock2 returns
        ' False.
        Do
            ' Every pass drops the reference curve, so a new pair starts with straight-line
            ' placement.
            Me.ReferenceLineObjId = ObjectId.Null
            Me.IsPolyline = False
            ' The caller's defaults are seeded before the picks. Picking a pair then replaces
            ' distance and grade with the measured values through UpdatePickedDistance1_2.
            Me.Block_1_2_Distance = defaultDistance
            Me.Block_1_2_Grade = defaultSlope
            Me.GradeOption = defaultOption
            Me.ShowDistance = False 'temporarily off
            Me.ShowAtSymbol = False 'temporarily off
            Me.ShowDelta = False 'temporarily off

            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' When the session is in a layout, the editor is switched to paper space before the
            ' prompts.
            If acDoc.IsInLayout() Then
                acDoc.Editor.SwitchToPaperSpace()
            End If

            If Not PickBlock1() Then
                Exit Sub
            End If

            If Not PickBlock2() Then
                Exit Sub
            End If
            ' Block 3 and the 2-3 values are emptied after each pair, so a three-point option
            ' starts from a clean far end.
            Me.Block_3.ObjId = ObjectId.Null
            Me.Block_2_3_Grade = 0.0
            Me.Block_2_3_Distance = 0.0
            Me.Block_2_3_Delta = 0.0
            Me.Block_3.Elevation = 0.0
            Me.Block_3.Location = New Point3d()
            ' GradeOption is set again from the default before solving, and
            ' ApplyGradeOptionToVariables then derives the remaining values from the picked pair.
            Me.GradeOption = defaultOption
            Me.ApplyGradeOptionToVariables()


        Loop
    End Sub

    ''' <summary>
    ''' Prompts for block 1 and loads its elevation and location. Returns True when Block_1 holds an
    ''' id after the prompt.
    ''' </summary>
    Public Function PickBlock1() As Boolean
        'Primary block - the one in the reference 
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = Doc.Editor
        
        ' The document lock and transaction cover the database reads made while the picked object
        ' is inspected. The transaction is committed whether or not anything was picked.
        Using Doc.LockDocument()

            Using Tr As Transaction = Doc.TransactionManager.StartTransaction()
                Dim bc1ObjId As ObjectId = ed.GetBlock("Select first block: ")

                If bc1ObjId <> ObjectId.Null Then
                    Me.Block_1.ObjId = bc1ObjId
                    Me.GetBlockOrAeccPointInformation(Me.Block_1)

                    ' Clearing NewlyAddedBlock2 and the label keys detaches objects made for an
                    ' earlier pair, so UpdateTheBlocks will not erase or replace them for this
                    ' one.
                    Me.NewlyAddedBlock2 = ObjectId.Null
                    Me.NewlyAdded1_2GradeLabel = ""
                    Me.NewlyAdded2_3GradeLabel = ""
                    ' Uses the current Block_2 values, which may still belong to the previous pair
                    ' until PickBlock2 runs.
                    Me.UpdatePickedDistance1_2()
                End If
                Tr.Commit()
            End Using
        End Using

        Return Not Me.Block_1.ObjId = ObjectId.Null

    End Function

    ''' <summary>
    ''' Prompts for block 2 and measures it against block 1, and against block 3 if one is held.
    ''' </summary>
    Public Function PickBlock2() As Boolean
        'This is the non-fixed block that is being evaluated dynamically
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = Doc.Editor
        
        Using Doc.LockDocument()

            Using Tr As Transaction = Doc.TransactionManager.StartTransaction()
                ' The pick result is assigned directly, so a cancelled prompt leaves Block_2 null
                ' and the method returns False.
                Me.Block_2.ObjId = ed.GetBlock("Select next block: ")

                If Not Me.Block_2.ObjId.IsNull Then
                    Me.GetBlockOrAeccPointInformation(Me.Block_2)
                    ' In the three-point options, a picked block 2 is marked fixed so its location
                    ' is kept; ApplyGradeOptionToVariables then measures through it instead of
                    ' moving it.
                    Me.Block_2.IsFixed = (Me.GradeOption = "Interpolate" Or Me.GradeOption = "Hold Distance" Or Me.GradeOption = "Hold Elevation")

                    Me.NewlyAddedBlock2 = ObjectId.Null
                    Me.NewlyAdded1_2GradeLabel = ""
                    Me.NewlyAdded2_3GradeLabel = ""

                    ' Both spans are refreshed because block 2 is an end point of each.
                    ' UpdatePickedDistance2_3 zeroes the 2-3 values when no block 3 is held.
                    Me.UpdatePickedDistance1_2()
                    Me.UpdatePickedDistance2_3()

                End If

                Tr.Commit()
            End Using
        End Using

        Return Not Me.Block_2.ObjId.IsNull

    End Function

    ''' <summary>
    ''' Prompts for block 3 and refreshes the spans that end at it. Returns True when Block_3 holds
    ''' an id.
    ''' </summary>
    Public Function PickBlock3() As Boolean

        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = Doc.Editor
        
        Using Doc.LockDocument()

            Using Tr As Transaction = Doc.TransactionManager.StartTransaction()

                Me.Block_3.ObjId = ed.GetBlock("Select next block: ")

                If Me.Block_3.ObjId <> ObjectId.Null Then
                    Me.GetBlockOrAeccPointInformation(Me.Block_3)
                    ' The 2-3 span is measured from the current Block_2 location and elevation.
                    Me.UpdatePickedDistance2_3()
                    Me.UpdatePickedDistance1_3()
                End If

                Tr.Commit()
            End Using
        End Using

        Return Not Me.Block_3.ObjId = ObjectId.Null

    End Function

    ''' <summary>
    ''' Derives the 1-2 values from the stored locations and elevations. For example, elevations 100
    ''' and 101.5 with a plan distance of 50 give a delta of 1.5 and a grade of 3. These are Double
    ''' divisions, so a zero distance gives Infinity or NaN rather than an exception.
    ''' </summary>
    Private Sub UpdatePickedDistance1_2()
        Me.Block_1_2_Distance = Me.DistanceBetween(Me.Block_1.Location, Me.Block_2.Location)
        Me.Block_1_2_Delta = Me.Block_2.Elevation - Me.Block_1.Elevation
        Me.Block_1_2_Grade = Me.Block_1_2_Delta / Me.Block_1_2_Distance * 100.0
        Me.Block_1_3_Distance = Me.DistanceBetween(Me.Block_1.Location, Me.Block_3.Location)
    End Sub

    ''' <summary>
    ''' With no block 3, all 2-3 values are zeroed. Otherwise they are measured from block 2 to
    ''' block 3 the same way as the 1-2 span.
    ''' </summary>
    Private Sub UpdatePickedDistance2_3()
        If Me.Block_3.ObjId.IsNull Then
            Me.Block_2_3_Distance = 0.0
            Me.Block_2_3_Delta = 0.0
            Me.Block_2_3_Grade = 0.0
        Else
            Me.Block_2_3_Distance = Me.DistanceBetween(Me.Block_2.Location, Me.Block_3.Location)
            Me.Block_2_3_Delta = Me.Block_3.Elevation - Me.Block_2.Elevation
            Me.Block_2_3_Grade = Me.Block_2_3_Delta / Me.Block_2_3_Distance * 100.0
        End If
    End Sub

    ''' <summary>
    ''' Refreshes only the straight 1-3 plan distance that Block_1_3_Distance stores.
    ''' </summary>
    Private Sub UpdatePickedDistance1_3()
        Me.Block_1_3_Distance = Me.DistanceBetween(Me.Block_1.Location, Me.Block_3.Location)

    End Sub

    ''' <summary>
    ''' Stores the current parameters under a key made of block handles. Block 1 is paired with
    ''' block 3 when one is held, otherwise with block 2.
    ''' </summary>
    Public Sub SavePlaceBlockData()
        'Save information from the main dialog in the ceDictionary so that it can be read back in at a later date. 
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
      
        ' The document lock covers the dictionary write made through Util.Write_To_Dictionary.
        Using Doc.LockDocument()
            
            Dim dataKey As String = ""

            ' Handles are joined with a dash. For example, handles 1A2 and 3F give the key
            ' "1A2-3F"; RestorePreviousPlaceBlockData builds its key the same way.
            If Me.Block_3.ObjId <> ObjectId.Null Then
                dataKey = Me.Block_1.ObjId.Handle.ToString & "-" & Me.Block_3.ObjId.Handle.ToString
            Else
                dataKey = Me.Block_1.ObjId.Handle.ToString & "-" & Me.Block_2.ObjId.Handle.ToString
            End If
            Me.WriteParameters(dataKey)
        
        End Using

    End Sub

    ''' <summary>
    ''' Builds a ResultBuffer of name/value pairs, always a text name followed by its value. The
    ''' value uses DXF group codes: 1 for text, 40 for reals, 290 for booleans and 5 for handles.
    ''' UnloadParametersForDialog relies on this strict pairing.
    ''' </summary>
    Private Sub WriteParameters(ByVal dataKey As String)
        'Save all the GradeTool parameters to the dictionary. Probably should turn the constructor and save methods into an interface and use that everywhere.

        Dim rb As New ResultBuffer
        ' Elevations and the span values are saved so a later restore can show the same numbers
        ' without recomputing them.
        rb.Add(New TypedValue(1, "Block_1.Elevation"))
        rb.Add(New TypedValue(40, Block_1.Elevation))
        rb.Add(New TypedValue(1, "GT_Block_1_2_Grade"))
        rb.Add(New TypedValue(40, Block_1_2_Grade))
        rb.Add(New TypedValue(1, "GT_Block_1_2_Delta"))
        rb.Add(New TypedValue(40, Block_1_2_Delta))
        rb.Add(New TypedValue(1, "GT_Block_1_2_Distance"))
        rb.Add(New TypedValue(40, Block_1_2_Distance))

        rb.Add(New TypedValue(1, "Block_2.Elevation"))
        rb.Add(New TypedValue(40, Block_2.Elevation))
        rb.Add(New TypedValue(1, "GT_Block_2_3_Grade"))
        rb.Add(New TypedValue(40, Block_2_3_Grade))
        rb.Add(New TypedValue(1, "GT_Block_2_3_Delta"))
        rb.Add(New TypedValue(40, Block_2_3_Delta))
        rb.Add(New TypedValue(1, "GT_Block_2_3_Distance"))
        rb.Add(New TypedValue(40, Block_2_3_Distance))

        rb.Add(New TypedValue(1, "Block_3.Elevation"))
        rb.Add(New TypedValue(40, Block_3.Elevation))

        rb.Add(New TypedValue(1, "GT_Block_1_3_Distance"))
        rb.Add(New TypedValue(40, Block_1_3_Distance))

        'GT_AddPointToPointSlope parameters
        rb.Add(New TypedValue(1, "GT_LeaderLength"))
        rb.Add(New TypedValue(40, LeaderLength))
        rb.Add(New TypedValue(1, "GT_LeaderArrow"))
        rb.Add(New TypedValue(40, LeaderArrow))
        rb.Add(New TypedValue(1, "GT_TextSize"))
        rb.Add(New TypedValue(40, TextSize))
        rb.Add(New TypedValue(1, "GT_LabelGrade"))
        rb.Add(New TypedValue(290, IsLabelGrade))
        rb.Add(New TypedValue(1, "GT_ShowPercent"))
        rb.Add(New TypedValue(290, ShowPercent))
        rb.Add(New TypedValue(1, "GT_ShowAtSymbol"))
        rb.Add(New TypedValue(290, ShowAtSymbol))
        rb.Add(New TypedValue(1, "GT_ShowDelta"))
        rb.Add(New TypedValue(290, ShowDelta))
        rb.Add(New TypedValue(1, "GT_ShowDistance"))
        rb.Add(New TypedValue(290, ShowDistance))
        rb.Add(New TypedValue(1, "GT_GradeOption"))
        rb.Add(New TypedValue(1, GradeOption))
        rb.Add(New TypedValue(1, "GT_Default_Distance"))
        rb.Add(New TypedValue(40, Default_Distance))
        rb.Add(New TypedValue(1, "GT_Default_Grade"))
        rb.Add(New TypedValue(40, Default_Grade))

        ' The reference curve state and the label style are saved alongside the grade values.
        rb.Add(New TypedValue(1, "GT_isPL"))
        rb.Add(New TypedValue(290, IsPolyline))

        rb.Add(New TypedValue(1, "UseBlock"))
        rb.Add(New TypedValue(1, UseBlock))

        rb.Add(New TypedValue(1, "Block_2.Location_fixed"))
        rb.Add(New TypedValue(290, Block_2.IsFixed))

        ' Object ids are saved as handles under code 5, because handles stay valid in the drawing
        ' between sessions. A null id writes the handle of ObjectId.Null.
        rb.Add(New TypedValue(1, "GT_Block_1"))
        rb.Add(New TypedValue(5, Block_1.ObjId.Handle))
        rb.Add(New TypedValue(1, "GT_Block_2"))
        rb.Add(New TypedValue(5, Block_2.ObjId.Handle))
        rb.Add(New TypedValue(1, "GT_Block_3"))
        rb.Add(New TypedValue(5, Block_3.ObjId.Handle))
        ' The label keys are saved so a restored session can delete the labels it made earlier.
        rb.Add(New TypedValue(1, "GT_NewlyAdded1_2GradeLabel"))
        rb.Add(New TypedValue(1, NewlyAdded1_2GradeLabel))
        rb.Add(New TypedValue(1, "GT_NewlyAdded2_3GradeLabel"))
        rb.Add(New TypedValue(1, NewlyAdded2_3GradeLabel))
        rb.Add(New TypedValue(1, "GT_ReferenceLine"))
        rb.Add(New TypedValue(5, ReferenceLineObjId.Handle))


        ' The record goes into the "PlaceBlock" section under the handle key.
        Util.Write_To_Dictionary("PlaceBlock", dataKey, rb)

    End Sub

    ''' <summary>
    ''' Reads the record for the current pair back into the object. It then refreshes the block
    ''' positions and elevations from the drawing while keeping the saved values that the dialog
    ''' edits.
    ''' </summary>
    Public Function RestorePreviousPlaceBlockData() As Boolean
        'Get information from the ceDictionary ObjectID list but don't write it to the variable fields. Only get the information if it contains both object id's for block1 and block3

        Dim dataKey As String = ""
        ' Builds the same key as SavePlaceBlockData, so Block_1 and either Block_3 or Block_2 must
        ' already hold the ids used when saving.
        If Me.Block_3.ObjId <> ObjectId.Null Then
            dataKey = Me.Block_1.ObjId.Handle.ToString & "-" & Me.Block_3.ObjId.Handle.ToString
        Else
            dataKey = Me.Block_1.ObjId.Handle.ToString & "-" & Me.Block_2.ObjId.Handle.ToString
        End If


        Dim foundData As ResultBuffer = Nothing
        ' Any read failure is swallowed and treated as "no saved data". The drawing refresh below
        ' still runs in that case.
        Try
            foundData = Util.Read_From_Dictionary("PlaceBlock", dataKey)
        Catch
        End Try

        Dim Block_2_elev As Double
        Dim Block_2_pt As Point3d
        ' The saved values replace the current ones first; the code after this block then decides
        ' which of them to trust.
        If Not foundData Is Nothing Then
            Me.UnloadParametersForDialog(foundData)

            ' In the three-point options, the restored Block_2 id is moved into the Block_3 slot,
            ' so the far end becomes the saved block. Block_2 keeps the saved elevation and
            ' location and is marked as a tool-made block that may be moved.
            If (Me.GradeOption = "Interpolate" Or Me.GradeOption = "Hold Distance" Or Me.GradeOption = "Hold Elevation") Then
                If Not Me.Block_2.ObjId.IsNull Then

                    ' The saved elevation and location are held in locals because reading the
                    ' object from the drawing would overwrite them. They are put back right after
                    ' the read.
                    Block_2_elev = Me.Block_2.Elevation
                    Block_2_pt = Me.Block_2.Location
                    Me.Block_3.ObjId = Me.Block_2.ObjId
                    Me.Block_3.Location = Me.Block_2.Location
                    Me.GetBlockOrAeccPointInformation(Me.Block_2)
                    Me.Block_2.Elevation = Block_2_elev
                    Me.Block_2.Location = Block_2_pt
                    Me.NewlyAddedBlock2 = Me.Block_2.ObjId
                    Me.Block_2.IsFixed = False

                End If
            Else
                ' The two-point options empty every block 3 value, matching ClearBlock3Data.
                Me.NewlyAddedBlock2 = ObjectId.Null
                Me.Block_3.ObjId = ObjectId.Null
                Me.Block_2_3_Grade = 0.0
                Me.Block_2_3_Distance = 0.0
                Me.Block_2_3_Delta = 0.0
                Me.Block_3.Elevation = 0.0
                Me.Block_3.Location = New Point3d()
            End If
        End If


        'gtblk class will get elev for 1, 2, 3
        Me.GetBlockOrAeccPointInformation(Me.Block_1)
        ' Block 3 is re-read from the drawing only in the three-point options; otherwise its
        ' cleared values are kept.
        If (Me.GradeOption = "Interpolate" Or Me.GradeOption = "Hold Distance" Or Me.GradeOption = "Hold Elevation") Then
            Me.GetBlockOrAeccPointInformation(Me.Block_3)
        End If
        ' For No Break, block 2 is re-read from the drawing but keeps the saved elevation, so the
        ' dialog value wins over the drawing value.
        Dim storeElevation As Double = Me.Block_2.Elevation
        If (Me.GradeOption = "No Break") Then
            Me.GetBlockOrAeccPointInformation(Me.Block_2)
            Me.Block_2.Elevation = storeElevation
            ' The saved elevation is rounded to ElevRounding places. For example, 101.23456
            ' becomes 101.235 with the default of 3.
            Me.Block_2.Elevation = System.Math.Round(storeElevation, ElevRounding)
        End If

        ' With no block 2 in a three-point option, nothing is marked as tool-made, so
        ' UpdateTheBlocks will not erase an object.
        If Me.Block_2.ObjId.IsNull And (Me.GradeOption = "Interpolate" Or Me.GradeOption = "Hold Distance" Or Me.GradeOption = "Hold Elevation") Then
            Me.NewlyAddedBlock2 = ObjectId.Null
        End If
    End Function

    ''' <summary>
    ''' Walks the saved name/value pairs and assigns each recognised name to its property.
    ''' </summary>
    Public Sub UnloadParametersForDialog(ByRef foundData As ResultBuffer)
        'Unload the saved data into the GradeTool object.

        Dim listFoundData As List(Of TypedValue) = foundData.AsArray().ToList

        ' Steps two entries at a time: the even index holds the name and the next index holds the
        ' value. The buffer must therefore contain whole pairs.
        For i As Integer = 0 To listFoundData.Count - 1 Step 2

            ' Values are assigned through late-bound conversion from the stored TypedValue, so
            ' each entry must have been saved with the matching type.
            Select Case listFoundData(i).Value.ToString

                Case "Block_1.Elevation"
                    Me.Block_1.Elevation = listFoundData(i + 1).Value
                Case "GT_Block_1_2_Grade"
                    Me.Block_1_2_Grade = listFoundData(i + 1).Value
                Case "GT_Block_1_2_Delta"
                    Me.Block_1_2_Delta = listFoundData(i + 1).Value
                Case "GT_Block_1_2_Distance"
                    Me.Block_1_2_Distance = listFoundData(i + 1).Value
                Case "Block_2.Elevation"
                    Me.Block_2.Elevation = listFoundData(i + 1).Value

                Case "GT_Block_2_3_Grade"
                    Me.Block_2_3_Grade = listFoundData(i + 1).Value
                Case "GT_Block_2_3_Delta"
                    Me.Block_2_3_Delta = listFoundData(i + 1).Value
                Case "GT_Block_2_3_Distance"
                    Me.Block_2_3_Distance = listFoundData(i + 1).Value

                Case "Block_3.Elevation"
                    Me.Block_3.Elevation = listFoundData(i + 1).Value

                Case "GT_LeaderLength"
                    Me.LeaderLength = listFoundData(i + 1).Value
                Case "GT_LeaderArrow"
                    Me.LeaderArrow = listFoundData(i + 1).Value
                Case "GT_TextSize"
                    Me.TextSize = listFoundData(i + 1).Value
                Case "GT_LabelGrade"
                    Me.IsLabelGrade = listFoundData(i + 1).Value
                Case "GT_ShowPercent"
                    Me.ShowPercent = listFoundData(i + 1).Value
                Case "GT_ShowAtSymbol"
                    Me.ShowAtSymbol = listFoundData(i + 1).Value
                Case "GT_ShowDelta"
                    Me.ShowDelta = listFoundData(i + 1).Value
                Case "GT_ShowDistance"
                    Me.ShowDistance = listFoundData(i + 1).Value
                Case "GT_GradeOption"
                    Me.GradeOption = listFoundData(i + 1).Value
                ' Handles are turned back into ids with the ToObjectId extension. Only block 2 and
                ' the reference curve are restored this way.
                Case "GT_Block_2"
                    Me.Block_2.ObjId = CStr(listFoundData(i + 1).Value).ToObjectId
                Case "GT_isPL"
                    Me.IsPolyline = listFoundData(i + 1).Value
                ' The saved fixed flag goes to Block2fixed_AfterDialog, not to Block_2.IsFixed.
                Case "Block_2.Location_fixed"
                    Me.Block2fixed_AfterDialog = listFoundData(i + 1).Value

                Case "GT_NewlyAdded1_2GradeLabel"
                    Me.NewlyAdded1_2GradeLabel = listFoundData(i + 1).Value
                Case "GT_NewlyAdded2_3GradeLabel"
                    Me.NewlyAdded2_3GradeLabel = listFoundData(i + 1).Value

                Case "GT_ReferenceLine"
                    Me.ReferenceLineObjId = CStr(listFoundData(i + 1).Value).ToObjectId

                ' Saved names without a case, such as GT_Block_1, GT_Block_3, UseBlock,
                ' GT_Block_1_3_Distance and the two defaults, are skipped.
                Case Else

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Solves the unknown values for the current GradeOption. The two-point options (No Break, Hold
    ''' Grade and Hold Delta) each clear block 3. The three-point options first find a total length
    ''' and a total elevation change from block 1 to block 3, then place block 2 and split the
    ''' change.
    ''' </summary>
    Public Sub ApplyGradeOptionToVariables()
        'Changes things based on the GradeOption
        'Perhaps all of the gradeoption possibilities should be coded into objects

        If Me.GradeOption = "No Break" Then
            'fields for block2 grade, elev are not live - update them here (add it at end of program, too)
            Me.Block_1_2_Distance = Me.DistanceBetween(Me.Block_1.Location, Me.Block_2.Location)
            ' No Break takes both elevations as given and only measures the grade between them.
            Me.Block_1_2_Delta = Me.Block_2.Elevation - Me.Block_1.Elevation
            Me.Block_1_2_Grade = Me.Block_1_2_Delta / Me.Block_1_2_Distance * 100.0
            Me.ClearBlock3Data()
        End If


        ' Hold Grade keeps the grade and moves block 2's elevation. For example, a 2 percent grade
        ' over 25 units gives a delta of 0.5, so 100 at block 1 puts block 2 at 100.5.
        If Me.GradeOption = "Hold Grade" Then
            Me.Block_1_2_Distance = Me.DistanceBetween(Me.Block_1.Location, Me.Block_2.Location)
            Me.Block_1_2_Delta = Me.Block_1_2_Grade / 100.0 * Me.Block_1_2_Distance
            Me.Block_2.Elevation = Me.Block_1.Elevation + Me.Block_1_2_Delta
            Me.ClearBlock3Data()
        End If

        ' Hold Delta keeps the elevation difference and measures the grade. For example, a delta
        ' of 0.75 over 30 units gives 2.5 percent.
        If Me.GradeOption = "Hold Delta" Then
            Me.Block_1_2_Distance = Me.DistanceBetween(Me.Block_1.Location, Me.Block_2.Location)
            Me.Block_1_2_Grade = Me.Block_1_2_Delta / Me.Block_1_2_Distance * 100.0
            Me.Block_2.Elevation = Me.Block_1.Elevation + Me.Block_1_2_Delta
            Me.ClearBlock3Data()
        End If

        ' These totals stay 0 for options outside the three-point group.
        Dim InterpolateDist As Double = 0
        Dim InterpolateDelta As Double = 0
        If Me.GradeOption = "Interpolate" Or Me.GradeOption = "Hold Distance" Or Me.GradeOption = "Hold Elevation" Then
            ' A fixed block 2 keeps its location, so the total length follows the path through it:
            ' the 1-2 span plus the 2-3 span. An unfixed block 2 is placed on the 1-3 line, so the
            ' straight 1-3 distance is used.
            If Me.Block_2.IsFixed Then
                Me.Block_1_2_Distance = Me.DistanceBetween(Me.Block_1.Location, Me.Block_2.Location)
                Me.Block_2_3_Distance = Me.DistanceBetween(Me.Block_2.Location, Me.Block_3.Location)
                InterpolateDist = Me.Block_1_2_Distance + Me.Block_2_3_Distance
                Me.Block_1_3_Distance = Me.DistanceBetween(Me.Block_1.Location, Me.Block_3.Location)
                InterpolateDelta = Me.Block_3.Elevation - Me.Block_1.Elevation
            Else
                ' For example, block 1 at 100 and block 3 at 102, 80 units apart in plan, give a
                ' total length of 80 and a total delta of 2.
                InterpolateDist = Me.DistanceBetween(Me.Block_1.Location, Me.Block_3.Location)
                InterpolateDelta = Me.Block_3.Elevation - Me.Block_1.Elevation
            End If
        End If

        ' Interpolate uses one constant grade from block 1 to block 3. With the totals 80 and 2
        ' the grade is 2.5 percent; a 1-2 distance of 20 then gives a 1-2 delta of 0.5, block 2 at
        ' 100.5, and a 2-3 span of 60 rising 1.5.
        If Me.GradeOption = "Interpolate" Then

            'need to keep an eye on which block moves here

            Me.Block_1_2_Grade = InterpolateDelta / InterpolateDist * 100.0
            Me.Block_1_2_Delta = Me.Block_1_2_Distance * (Me.Block_1_2_Grade / 100.0)
            Me.Block_2.Elevation = Me.Block_1.Elevation + Me.Block_1_2_Delta
            ' Only an unfixed block 2 is moved: along the reference curve when one is active,
            ' otherwise on the bearing from block 1 toward block 3 at the 1-2 distance.
            If Not Me.Block_2.IsFixed Then
                If Me.IsPolyline And Me.ReferenceLineObjId <> ObjectId.Null Then
                    ' Block_2.Location is passed ByRef, so the point PolarAngleAlignment produces
                    ' is written back into the property after the call.
                    Me.PolarAngleAlignment(Me.Block_1.Location, Me.Block_3.Location, Me.ReferenceLineObjId, Me.Block_1_2_Distance, Me.Block_2.Location)
                Else
                    Dim Degrees As Double = AngleBetweenPoints(Me.Block_1.Location, Me.Block_3.Location)
                    Me.Block_2.Location = PolarPoint(Me.Block_1.Location, Degrees, Me.Block_1_2_Distance)
                End If
            End If

            ' The 2-3 span shares the 1-2 grade and takes the rest of the total length.
            Me.Block_2_3_Grade = Me.Block_1_2_Grade
            Me.Block_2_3_Distance = InterpolateDist - Me.Block_1_2_Distance
            Me.Block_2_3_Delta = Me.Block_2_3_Distance * (Me.Block_2_3_Grade / 100.0)

        End If

        ' Hold Distance keeps the 1-2 distance and the 1-2 grade, and the 2-3 span absorbs the
        ' rest. For example, totals 80 and 2 with a 20 unit span at 1 percent put block 2 at 100.2
        ' and give a 2-3 grade of 1.8 over 60, which is 3 percent.
        If Me.GradeOption = "Hold Distance" Then
            If Not Me.Block_2.IsFixed Then
                If Me.IsPolyline And Me.ReferenceLineObjId <> ObjectId.Null Then

                    Me.PolarAngleAlignment(Me.Block_1.Location, Me.Block_3.Location, Me.ReferenceLineObjId, Me.Block_1_2_Distance, Me.Block_2.Location)
                Else
                    Dim Degrees As Double = AngleBetweenPoints(Me.Block_1.Location, Me.Block_3.Location)
                    Me.Block_2.Location = PolarPoint(Me.Block_1.Location, Degrees, Me.Block_1_2_Distance)
                End If
            End If

            ' Block 2's elevation follows from the held grade before the 2-3 values are derived
            ' from it.
            Me.Block_1_2_Delta = Me.Block_1_2_Distance * (Me.Block_1_2_Grade / 100.0)
            Me.Block_2.Elevation = Me.Block_1.Elevation + Me.Block_1_2_Delta

            Me.Block_2_3_Delta = Me.Block_3.Elevation - Me.Block_2.Elevation
            Me.Block_2_3_Distance = InterpolateDist - Me.Block_1_2_Distance
            Me.Block_2_3_Grade = Me.Block_2_3_Delta / Me.Block_2_3_Distance * 100.0
        End If


        ' Hold Elevation keeps block 2's elevation and solves how far along it must sit. For
        ' example, block 1 at 100, block 2 at 101 and a 2 percent grade give a 1-2 distance of 50.
        If Me.GradeOption = "Hold Elevation" Then
            Me.Block_1_2_Delta = Me.Block_2.Elevation - Me.Block_1.Elevation
            If Not Me.Block_2.IsFixed Then
                ' A fixed block 2 keeps its measured distance instead; only an unfixed one gets a
                ' distance from the grade.
                Me.Block_1_2_Distance = Me.Block_1_2_Delta / (Me.Block_1_2_Grade / 100.0)
            End If

            ' Unlike the other three-point options, block 2 is placed here whether or not it is
            ' fixed.
            If Me.IsPolyline And Me.ReferenceLineObjId <> ObjectId.Null Then
                Me.PolarAngleAlignment(Me.Block_1.Location, Me.Block_3.Location, Me.ReferenceLineObjId, Me.Block_1_2_Distance, Me.Block_2.Location)
            Else
                Dim Degrees As Double = AngleBetweenPoints(Me.Block_1.Location, Me.Block_3.Location)
                Me.Block_2.Location = PolarPoint(Me.Block_1.Location, Degrees, Me.Block_1_2_Distance)
            End If

            ' With block 3 at 102 and a total length of 80, the 50 unit example leaves a 2-3 span
            ' of 30 rising 1, a grade of about 3.333 percent.
            Me.Block_2_3_Delta = Block_3.Elevation - Me.Block_2.Elevation
            
            Me.Block_2_3_Distance = InterpolateDist - Me.Block_1_2_Distance
            Me.Block_2_3_Grade = Me.Block_2_3_Delta / Me.Block_2_3_Distance * 100.0

        End If


    End Sub

    ''' <summary>
    ''' Empties every block 3 value. Block_3.ObjId becomes ObjectId.Null and Block_3.Location
    ''' becomes the origin, because Nothing gives a structure its default value.
    ''' </summary>
    Private Sub ClearBlock3Data()
        'These steps will prevent a giant series of computations required to remove block 3 from being required in MyEvents_ObjectmodifyEvents

        Me.Block_3.ObjId = Nothing
        Me.Block_3.Location = Nothing
        Me.Block_2_3_Grade = 0
        Me.Block_2_3_Distance = 0
        Me.Block_2_3_Delta = 0
        Me.Block_3.Elevation = 0

    End Sub

    ''' <summary>
    ''' Unhighlights the held reference curve, forgets it and re-solves, so block 2 is placed on the
    ''' straight 1-3 line again.
    ''' </summary>
    Public Sub RemoveReferenceLine()
        'Grading Form "Unpick Poly" button
        If Not Me.ReferenceLineObjId = ObjectId.Null Then
            Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = Doc.Editor
            
            Using Doc.LockDocument()

                Using Tr As Transaction = Doc.TransactionManager.StartTransaction()

                    ' The entity is opened for write inside the locked transaction so its
                    ' highlight can be removed.
                    Dim acReflineEnt As Entity = Me.ReferenceLineObjId.GetObject(OpenMode.ForWrite)
                    acReflineEnt.Unhighlight()
                    Me.ReferenceLineObjId = ObjectId.Null
                    Me.IsPolyline = False
                    ' The re-solve runs while the transaction is open and again after it closes,
                    ' on the cleared state.
                    Me.ApplyGradeOptionToVariables()


                    Tr.Commit()
                End Using
            End Using

            Me.ReferenceLineObjId = ObjectId.Null
            Me.IsPolyline = False
            Me.ApplyGradeOptionToVariables()
        End If

    End Sub

    Public Sub Grades()
        'All of this is covered with Defaults in UpdateForm_Grading
    End Sub

    ''' <summary>
    ''' Measures in plan only: both points are dropped to 2D, so elevation has no effect. For
    ''' example, (0,0,5) and (3,4,100) are 5 apart.
    ''' </summary>
    Public Function DistanceBetween(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As Double
        'Functions get their value this way
        '5-23-12 changed to get better 2 point inserted blocks distance for grading tool
        Return pt1.ToPoint2d.GetDistanceTo(pt2.ToPoint2d)
    End Function

    ''' <summary>
    ''' Pushes the solved values into the drawing inside one locked transaction. It syncs
    ''' elevations, moves or creates block 2, replaces the grade labels and, when enabled, records
    ''' grade relationships.
    ''' </summary>
    Public Sub UpdateTheBlocks()
        'Any changes that have to be made to Block_1, Block_2 or between them must go in this Subroutine

        'I think this command is being run twice for every change because the new reactors change the point / block 2. 

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor
        
        Using acDoc.LockDocument()

            Using Tr As Transaction = acDoc.TransactionManager.StartTransaction()

                DebugProc.ddebug(1, "\n Function: GT_Update_The_Blocks, IsLayout: " & acDoc.IsInLayout().ToString)
                ' A fresh GT_Block reads block 1's current drawing values, so the comparison is
                ' against the drawing, not the cached fields.
                Dim TempBlock As New GT_Block(Me.Block_1.ObjId)
                Me.GetBlockOrAeccPointInformation(TempBlock)
                ' SetElevation is called only when the solved elevation differs from the drawing
                ' value, which avoids edits when nothing changed.
                If Not TempBlock.Elevation.ApproximatelyEquals(Me.Block_1.Elevation) Then

                    Me.Block_1.SetElevation(Me.ElevRounding)

                End If

                'This block changes with the dialog. Once it's here, it doesn't go back to nothing. Anything that gets changed is lost 
                If Me.Block_2.ObjId.IsNull Then
                    ' A missing block 2 cannot be fixed; the block that MakeBlock2 creates below
                    ' starts unfixed.
                    Me.Block_2.IsFixed = False
                End If


                ' When the tool made an earlier block 2 and a different block 2 is now in use,
                ' that earlier object and its label relationships are removed. The keys are
                ' cleared so nothing is deleted twice.
                If Me.NewlyAddedBlock2 <> ObjectId.Null And Me.NewlyAddedBlock2 <> Me.Block_2.ObjId Then

                    If Me.Block_2.ObjId <> ObjectId.Null Then

                        If Not String.IsNullOrEmpty(Me.NewlyAdded1_2GradeLabel) Then
                            DeleteARelationship(Me.NewlyAdded1_2GradeLabel)
                            Me.NewlyAdded1_2GradeLabel = "" 'we've deleted the block so we can clear out this id number
                        End If
                        If Not String.IsNullOrEmpty(Me.NewlyAdded2_3GradeLabel) Then
                            DeleteARelationship(Me.NewlyAdded2_3GradeLabel)
                            Me.NewlyAdded2_3GradeLabel = "" 'we've deleted the block so we can clear out this id number
                        End If

                        Me.NewlyAddedBlock2.GetObject(OpenMode.ForWrite).Erase()
                        Me.NewlyAddedBlock2 = ObjectId.Null

                    End If
                End If

                ' An existing block 2 is synced to the solved values: elevation through
                ' SetElevation, position through MoveLocation. A move happens only if the plan
                ' offset exceeds 0.001 units.
                If Not Me.Block_2.ObjId.IsNull Then

                    Dim TempBlock2 As New GT_Block(Me.Block_2.ObjId)
                    Me.GetBlockOrAeccPointInformation(TempBlock2)
                    If Not Me.Block_2.Elevation.ApproximatelyEquals(TempBlock2.Elevation) Then
                        Me.Block_2.SetElevation(ElevRounding)
                    End If

                    If Me.DistanceBetween(Me.Block_2.Location, TempBlock2.Location) > 0.001 Then
                        Me.MoveLocation(Me.Block_2.ObjId, Me.Block_2.Location.X, Me.Block_2.Location.Y, Me.Block_2.Location.Z)
                    End If
                End If

                ' With no block 2, its old labels are deleted and a new one is created. Its id is
                ' remembered as tool-made, so a later change can erase it again.
                If Me.Block_2.ObjId.IsNull Then
                    If Not String.IsNullOrEmpty(Me.NewlyAdded1_2GradeLabel) Then
                        DeleteARelationship(Me.NewlyAdded1_2GradeLabel)
                        Me.NewlyAdded1_2GradeLabel = "" 'we've deleted the block so we can clear out this id number
                    End If
                    If Not String.IsNullOrEmpty(Me.NewlyAdded2_3GradeLabel) Then
                        DeleteARelationship(Me.NewlyAdded2_3GradeLabel)
                        Me.NewlyAdded2_3GradeLabel = "" 'we've deleted the block so we can clear out this id number
                    End If
                    Me.Block_2.ObjId = Me.MakeBlock2()
                    Me.NewlyAddedBlock2 = Me.Block_2.ObjId
                End If

                ' Block 3 is synced only when it has an id, a non-zero elevation and a non-zero
                ' 2-3 distance.
                If Not Me.Block_3.ObjId.IsNull And Not (Me.Block_3.Elevation = 0.0) And Not (Me.Block_2_3_Distance = 0.0) Then
                    Dim TempBlock3 As New GT_Block(Me.Block_3.ObjId)
                    Me.GetBlockOrAeccPointInformation(TempBlock3)
                    If Not TempBlock3.Elevation.ApproximatelyEquals(Me.Block_3.Elevation) Then
                        Me.Block_3.SetElevation(ElevRounding)
                    End If
                End If
                ' "classic" takes the LabelGradeClassic path. Every other style, including "block"
                ' and "leader", goes through LabelGradeReactor, which itself returns at once when
                ' IsLabelGrade is false.
                If UseBlock <> "classic" Then
                    Me.LabelGradeReactor(Me.IsLabelGrade)
                Else
                    Me.LabelGradeClassic()
                End If


                If Me.LoadOnStartup = 1 Then 'This is to prevent junk reactors from being triggered if "Load Reactors on Startup" is not set to "Startup"
                    'This loop updates the slopes and the deltas
                    If Me.ReferenceLineObjId = ObjectId.Null Then

                        'Save relationships
                        If Me.GradeOption = "Hold Grade" Then
                            ' Relationships store the grade in percent or the delta, with the
                            ' unused one passed as 0. Hold Grade, Hold Distance and Interpolate
                            ' store the grade; Hold Delta stores the delta.
                            AddRelationship(Me.Block_1.ObjId, Me.Block_2.ObjId, Me.Block_1_2_Grade, 0.0)
                        End If


                        If Me.GradeOption = "Hold Delta" Then
                            AddRelationship(Me.Block_1.ObjId, Me.Block_2.ObjId, 0.0, Me.Block_1_2_Delta)
                        End If


                        If Me.GradeOption = "Hold Distance" Or Me.GradeOption = "Interpolate" Then
                            AddRelationship(Me.Block_1.ObjId, Me.Block_2.ObjId, Me.Block_1_2_Grade, 0.0)
                        End If

                        ' No Break removes the block 2 relationship keyed with the "Elev" suffix,
                        ' so a stored grade or delta no longer drives its elevation.
                        If Me.GradeOption = "No Break" Then
                            'delete any relationship on the elevation
                            DeleteRelationship(Me.Block_2.ObjId, "Elev")
                        End If

                        If Me.GradeOption = "Hold Elevation" Then
                        End If
                    End If
                End If
                Tr.Commit()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Deletes the relationship keyed by the bare handle text of the object.
    ''' </summary>
    Private Sub DeleteRelationship(ByRef objId As ObjectId)
        Dim myRel As New ceRelationShip(objId.Handle.ToString)
        myRel.Delete()
    End Sub

    ''' <summary>
    ''' Deletes the relationship keyed by handle plus suffix. For example, handle 2B7 with "Elev"
    ''' gives "2B7-ELEV". Any exception, such as one for a missing relationship, is ignored.
    ''' </summary>
    Private Sub DeleteRelationship(ByRef objId As ObjectId, subKey As String)

        Dim sKey As String = objId.Handle.ToString & "-" & subKey.ToUpper
        Try
            Dim myRel As New ceRelationShip(sKey)
            myRel.Delete()
        Catch ex As System.Exception
            'do nothing
        End Try

    End Sub

    ''' <summary>
    ''' Records a grade or delta link from the first object to the second and applies it at once.
    ''' Each branch builds the relationship, writes it and then updates the target, in that order.
    ''' </summary>
    Public Sub AddRelationship(ByRef firstPtObjId As ObjectId, ByRef secondPtObjId As ObjectId, ByRef relSlope As Double, ByRef relDelta As Double)
        Dim ssName As String = firstPtObjId.ObjectClass.DxfName
        Dim stName As String = secondPtObjId.ObjectClass.DxfName
        ' The relationship takes a decimal grade; for example, 2.5 percent becomes 0.025.
        Dim DecGradeFromPercent As Double = relSlope / 100.0
        ' Only four pairings are handled: point to point, point to block, block to point and block
        ' to block. Block references take part through their "elev" value. Any other pair of DXF
        ' names adds nothing.
        If ssName = "AECC_COGO_POINT" And stName = "AECC_COGO_POINT" Then
            Dim source As AeccPoint = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim target As AeccPoint = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject

            Dim Rel As New ceRelationShip(source, target, DecGradeFromPercent, relDelta)
            Rel.WriteRelationship()
            Rel.UpdateTarget()

        ElseIf ssName = "AECC_COGO_POINT" And stName = "INSERT" Then

            Dim source As AeccPoint = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim target As AcadBlockReference = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject

            Dim Rel As New ceRelationShip(source, target, "elev", DecGradeFromPercent, relDelta)
            Rel.WriteRelationship()
            Rel.UpdateTarget()
        ElseIf ssName = "INSERT" And stName = "AECC_COGO_POINT" Then

            Dim source As AcadBlockReference = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim target As AeccPoint = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject

            Dim Rel As New ceRelationShip(source, "elev", target, DecGradeFromPercent, relDelta)
            Rel.WriteRelationship()
            Rel.UpdateTarget()

        ElseIf ssName = "INSERT" And stName = "INSERT" Then

            Dim sourceentity As AcadBlockReference = firstPtObjId.GetObject(OpenMode.ForWrite).AcadObject
            Dim targetentity As AcadBlockReference = secondPtObjId.GetObject(OpenMode.ForWrite).AcadObject

            Dim Rel As New ceRelationShip(sourceentity, "elev", targetentity, "elev", DecGradeFromPercent, relDelta)
            Rel.WriteRelationship()
            Rel.UpdateTarget()

        End If

    End Sub

    ''' <summary>
    ''' When Block_2 has a location, this switches to model space while it reads the default point
    ''' group from the settings dictionary, then returns to paper space if the session is in a
    ''' layout. It also marks Block_2 as not fixed.
    ''' </summary>
    Public Function MakeBlock2() As ObjectId

        'If the 2nd block happens to be inserted where there is a line or two lines meeting, make use of it for the elevation
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        DebugProc.ddebug(1, "\n Function: PlaceBlK" & Me.Block_1_2_Distance.ToString & " " & Me.IsPolyline.ToString & " " & Me.Block_2.ObjId.Handle.ToString & " clayer=" & Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("clayer").ToString & ",IsLayout=" & Doc.IsInLayout().ToString)

        Dim currlayer As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER").ToString
        Dim IsLayout As Boolean = Doc.IsInLayout()

        DebugProc.ddebug(1, "\n Function: PlaceBlK" & Me.Block_1_2_Distance.ToString & " " & Me.IsPolyline.ToString & " " & Me.Block_2.ObjId.Handle.ToString & " clayer=" & currlayer & ",IsLayout=" & IsLayout.ToString)

        'Point style - we need to have a preference option for this permanent and perhaps a temporary version above and beyond that 
        Dim gradingBlock2Style As String = "point"
        If String.IsNullOrEmpty(gradingBlock2Style) Then
            gradingBlock2Style = "point"
        End If

        ' With an active reference curve, PI / 2 is added to the angle from block 1 to block 2;
        ' otherwise the plain angle is kept.
        Dim Block2Degrees As Double = 0
        If Me.IsPolyline And Me.ReferenceLineObjId <> ObjectId.Null Then
            'get line degree direction
            Block2Degrees = AngleBetweenPoints(Me.Block_1.Location, Me.Block_2.Location)
            Block2Degrees = Block2Degrees + (PI / 2)
        Else
            Block2Degrees = AngleBetweenPoints(Me.Block_1.Location, Me.Block_2.Location)
        End If

        'Block 2 (the freebie)
        If Me.Block_2.Location <> Nothing Then

            Dim bc2Scale As Double = 1.0#
            Dim bc2rot As Double = 0#

            If Doc.IsInLayout() Then
                Doc.Editor.SwitchToModelSpace()
            End If


            Dim defaultGroup As String = Util.Read_From_Dictionary_Value_String("Default Point Settings", "Default Point Group")


            If Doc.IsInLayout() Then
                Doc.Editor.SwitchToPaperSpace()
            End If

            Me.Block_2.IsFixed = False

        End If

    End Function

    ''' <summary>
    ''' Replaces the 1-2 grade label, and the 2-3 label in three-point options, with
    ''' relationship-driven labels. Leader or block labels are chosen by UseBlock, and the label
    ''' kind is chosen by the object types involved.
    ''' </summary>
    Public Sub LabelGradeReactor(ByRef GT_IsLabelGrade As Boolean)
        'this belongs in the pre-modeless grading procedure

        'this code runs after everything else because it doesn't like any point changes until the delta & distance fields have been updated
        'It is not necessary to make another function label grade to fix that

        If Not GT_IsLabelGrade Then Exit Sub

        ' The arrow is drawn only for a positive leader length.
        Me.ShowArrow = (Not Me.LeaderLength <= 0.0)
        Dim block1ent As String = ""
        Dim block2ent As String = ""
        Dim block3ent As String = ""

        ' DXF names are read only for ids that are set; an empty name never matches a supported
        ' pair, so it falls through to the message.
        If Not Me.Block_1.ObjId.IsNull Then
            block1ent = Me.Block_1.ObjId.ObjectClass.DxfName
        End If
        If Not Me.Block_2.ObjId.IsNull Then
            block2ent = Me.Block_2.ObjId.ObjectClass.DxfName
        End If
        If Not Me.Block_3.ObjId.IsNull Then
            block3ent = Me.Block_3.ObjId.ObjectClass.DxfName
        End If


        ' The old 1-2 label is deleted before a new one is made, so one pair keeps a single label.
        If Not String.IsNullOrEmpty(Me.NewlyAdded1_2GradeLabel) Then
            DeleteARelationship(Me.NewlyAdded1_2GradeLabel)
            Me.NewlyAdded1_2GradeLabel = "" 'we've deleted the block so we can clear out this id number
        End If
        ' Only two block references or two COGO points can be labelled; mixed pairs show a message
        ' and get no 1-2 label.
        If block1ent = "INSERT" And block2ent = "INSERT" Then
            ' Only the exact text "leader" makes leader labels; any other UseBlock value makes
            ' block labels.
            If Me.UseBlock = "leader" Then
                Me.NewlyAdded1_2GradeLabel = ceAddBlockToBlockSlopeLabel(Me.Block_1.ObjId, Me.Block_2.ObjId)
            Else
                Me.NewlyAdded1_2GradeLabel = ceAddBlockToBlockSlopeBlock(Me.Block_1.ObjId, Me.Block_2.ObjId)
            End If
        ElseIf block1ent = "AECC_COGO_POINT" And block2ent = "AECC_COGO_POINT" Then
            If Me.UseBlock = "leader" Then
                Me.NewlyAdded1_2GradeLabel = ceAddPointToPointSlopeLabel(Me.Block_1.ObjId, Me.Block_2.ObjId, Me.ShowArrow)
            Else
                Me.NewlyAdded1_2GradeLabel = ceAddPointToPointSlopeBlock(Me.Block_1.ObjId, Me.Block_2.ObjId)
            End If
        Else
            'we don't support reactors when mixed object types
            MsgBox("Unable to Add Reactor Slope")
        End If

        'Block 2-3 Labels
        If (Me.GradeOption = "Hold Distance" Or Me.GradeOption = "Hold Elevation" Or Me.GradeOption = "Interpolate") Then
            ' The 2-3 label follows the same type and style rules, using block 2 and block 3.
            If block2ent = "INSERT" And block3ent = "INSERT" Then
                If Me.UseBlock = "leader" Then
                    Me.NewlyAdded2_3GradeLabel = ceAddBlockToBlockSlopeLabel(Me.Block_2.ObjId, Me.Block_3.ObjId)
                Else
                    Me.NewlyAdded2_3GradeLabel = ceAddBlockToBlockSlopeBlock(Me.Block_2.ObjId, Me.Block_3.ObjId)
                End If
            ElseIf block2ent = "AECC_COGO_POINT" And block3ent = "AECC_COGO_POINT" Then
                If Me.UseBlock = "leader" Then
                    ' Point-to-point leader labels for the 2-3 span always request an arrow,
                    ' whatever the leader length.
                    Me.NewlyAdded2_3GradeLabel = ceAddPointToPointSlopeLabel(Me.Block_2.ObjId, Me.Block_3.ObjId, True)
                Else
                    Me.NewlyAdded2_3GradeLabel = ceAddPointToPointSlopeBlock(Me.Block_2.ObjId, Me.Block_3.ObjId)
                End If
            Else
                MsgBox("Unable to Add Reactor Slope")
            End If
        Else


            ' In the two-point options, any 2-3 label left over from a three-point run is deleted.
            If Not String.IsNullOrEmpty(Me.NewlyAdded2_3GradeLabel) Then
                DeleteARelationship(Me.NewlyAdded2_3GradeLabel)
                Me.NewlyAdded2_3GradeLabel = "" 'we've deleted the block so we can clear out this id number
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a leader-style slope label between two COGO points with the given display options,
    ''' writes and applies it, and returns its key.
    ''' </summary>
    Public Shared Function AddPointTOPointSlopeLabel(ByRef mypoint1 As AeccPoint, ByRef mypoint2 As AeccPoint, ByRef optDistance As Boolean, ByRef optGrade As Boolean, ByRef OptAtSymbol As Boolean, ByRef OptArrow As Boolean, ByRef OptSlope As Boolean, ByRef optDelta As Boolean, ByRef LeaderArrowSize As Double, ByRef LeaderLength As Double, ByRef TextSize As Double, ByRef MyAcadEntity As AcadEntity) As String
        Dim Rel As New ceRelationShip(mypoint1, mypoint2, optDistance, optGrade, OptAtSymbol, OptArrow, OptSlope, optDelta, LeaderLength, LeaderArrowSize, TextSize, MyAcadEntity)

        Rel.WriteRelationship()
        Rel.UpdateTarget()
        AddPointTOPointSlopeLabel = Rel.Key()

    End Function

    ''' <summary>
    ''' Builds a block-style slope label between two COGO points and returns its key.
    ''' </summary>
    Public Shared Function AddPointToPointSlopeBlock(ByRef mypoint1 As AeccPoint, ByRef mypoint2 As AeccPoint, ByRef optDistance As Boolean, ByRef optGrade As Boolean, ByRef OptAtSymbol As Boolean, ByRef OptArrow As Boolean, ByRef OptSlope As Boolean, ByRef optDelta As Boolean, ByRef LeaderArrowSize As Double, ByRef LeaderLength As Double, ByRef TextSize As Double, ByRef MyAcadEntity As AcadEntity) As String
        Dim Rel As New ceRelationShip(mypoint1, mypoint2, optDistance, optGrade, OptAtSymbol, optDelta, TextSize, MyAcadEntity)

        ' A relationship flagged as broken has its deleted entities recreated before it is
        ' written, so the label is whole again.
        If Rel.IsBroken Then
            Rel.RecreateDeletedEntities()
        End If
        Rel.WriteRelationship()
        Rel.UpdateTarget()
        AddPointToPointSlopeBlock = Rel.Key

    End Function

    ''' <summary>
    ''' Handles grade labels when UseBlock is "classic". The stored label strings are treated as
    ''' object id text and their entities are erased directly, rather than passed to
    ''' DeleteARelationship.
    ''' </summary>
    Public Sub LabelGradeClassic()

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        DebugProc.ddebug(1, "\n Function: GT_IsLabelGradepb_blk1_DIST clayer " & Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("clayer").ToString & Me.Block_1.Elevation.ToString & Me.Block_2.Elevation.ToString & Me.Block_3.Elevation.ToString & "optlopt,IsLayout:" & acDoc.IsInLayout().ToString & " GT_IsLabelGrade " & Me.IsLabelGrade.ToString)


        If Me.IsLabelGrade Then
            If Not String.IsNullOrEmpty(Me.NewlyAdded1_2GradeLabel) Then
                ' A string that converts to a null id is not erased, but the stored key is still
                ' cleared.
                Dim myrel As ObjectId = Me.NewlyAdded1_2GradeLabel.ToObjectId
                If Not myrel = ObjectId.Null Then
                    Dim acEntityA As Entity = myrel.GetObject(OpenMode.ForWrite)
                    acEntityA.Erase()
                End If
                Me.NewlyAdded1_2GradeLabel = "" 'we've deleted the block so we can clear out this id number
            End If
            If Not String.IsNullOrEmpty(Me.NewlyAdded2_3GradeLabel) Then
                Dim myrel As ObjectId = Me.NewlyAdded2_3GradeLabel.ToObjectId
                If Not myrel = ObjectId.Null Then
                    Dim acEntityA As Entity = myrel.GetObject(OpenMode.ForWrite)
                    acEntityA.Erase()
                    Me.NewlyAdded2_3GradeLabel = "" 'we've deleted the block so we can clear out this id number
                End If
                Me.NewlyAdded2_3GradeLabel = "" 'we've deleted the block so we can clear out this id number
            End If

            If Me.GradeOption = "Hold Distance" Or Me.GradeOption = "Hold Elevation" Or Me.GradeOption = "Interpolate" Then

            End If

        End If



    End Sub

    ''' <summary>
    ''' Writes the bearing from pt1 to pt2 and the given distance to the command line.
    ''' </summary>
    Public Sub DisplayBearing(ByVal pt1 As Point3d, ByVal pt2 As Point3d, ByVal bearDist As Double)
        'made to work only with points
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = Doc.Editor

        Dim dispBear As String = Me.GetBearing(pt1, pt2)
        ed.WriteMessage(vbLf & " Bearing: " & dispBear.ToString & " Distance: " & bearDist.ToString)
    End Sub

    ''' <summary>
    ''' Turns the plan angle from pt1 to pt2 into degree-minute-second text with four places of
    ''' precision, using the COM utility of the active document.
    ''' </summary>
    Public Function GetBearing(ByVal pt1 As Point3d, ByVal pt2 As Point3d) As String
        'gets rid of quote mark in second position of bearing string

        Dim bear1 As Double = pt1.ToPoint2d.GetVectorTo(pt2.ToPoint2d).Angle
        Dim useUCSBearing As Boolean = False

        If useUCSBearing Then
            ' Calculate the angle between the points
            ' in the current UCS.
            bear1 = pt1.GetVectorTo(pt2).AngleOnPlane(New Plane())
        End If

        ' A negative angle is moved into the 0 to 2 * PI range before it is formatted.
        If bear1 < 0 Then
            bear1 += 2 * PI
        End If

        Dim bear1str As String = ceApp.AcadCOMApp.ActiveDocument.Utility.AngleToString(bear1, AcAngleUnits.acDegreeMinuteSeconds, 4)

        ' When the sixth character is "d", the first character is dropped and "%" is put before
        ' the "d". The next test handles the same pattern one place earlier; after a rewrite, that
        ' position holds "%", so the second test does not fire.
        If bear1str.Substring(5, 1) = "d" Then
            bear1str = bear1str.Substring(1, 4) & "%" & "d" & bear1str.Substring(6)
        End If

        If bear1str.Substring(4, 1) = "d" Then
            bear1str = bear1str.Substring(1, 3) & "%" & "d" & bear1str.Substring(5)
        End If

        Return bear1str

    End Function

    ''' <summary>
    ''' Lets the user choose a reference curve for placing block 2, highlighting it in place of any
    ''' earlier one. Returns False only when nothing was picked and no curve was held before.
    ''' </summary>
    Public Function PickThePline() As Boolean
        'Pick an alignment or polyline to reference with the grade tool option "hold delta". 
        'So you pick a line and choose snap then select that you would like to keep the delta between two points. Just more control over how things are performed. 
        'PROBLEM with A COGO POINTS FROM AN ALIGNMENT
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = Doc.Editor

        ' The prompt runs before the document is locked.
        Dim ReferenceLineObjIdtemp As ObjectId = ed.GetAlignLinePolylineOrArc("\nPick the alignment, pline or arc: ")


        Using Doc.LockDocument()

            Using Tr As Transaction = Doc.TransactionManager.StartTransaction()

                If Not ReferenceLineObjIdtemp = ObjectId.Null Then

                    ' The previous curve is unhighlighted, so only the current reference curve
                    ' stays highlighted.
                    If Me.ReferenceLineObjId <> ObjectId.Null Then
                        Dim acReflineEnt As Entity = Me.ReferenceLineObjId.GetObject(OpenMode.ForWrite)
                        acReflineEnt.Unhighlight()
                    End If

                    Me.ReferenceLineObjId = ReferenceLineObjIdtemp
                    Dim acReflineEntH As Entity = Me.ReferenceLineObjId.GetObject(OpenMode.ForWrite)
                    acReflineEntH.Highlight()
                    DebugProc.ddebug(1, "\n Function: c:frmPBlk_gbnPL_OnClicked spot 2" & Me.IsPolyline.ToString & " " & Doc.IsInLayout().ToString)
                    'can't be picking a pline in a layout because then an additional vport
                    If Doc.IsInLayout Then
                        ed.SwitchToPaperSpace()
                    End If
                    ' Re-solving at once places block 2 on the new curve when IsPolyline is also
                    ' set.
                    Me.ApplyGradeOptionToVariables()


                Else


                    ' Returning here skips Commit, so the transaction is disposed without
                    ' committing. When a curve was already held, it is kept and the method goes on
                    ' to return True.
                    If Me.ReferenceLineObjId.IsNull Then
                        Me.IsPolyline = False 'If a polyline has been picked or thrown out the ReferenceLineObjId will have been set to nothing
                        Return False
                    End If

                End If
                Tr.Commit()
            End Using
        End Using
        Return True
    End Function


    ''' <summary>
    ''' Places outPoint on refLine at distAlongLine from pt1's projection, measured toward pt2's
    ''' projection. Returns the angle from pt1 to pt2.
    ''' </summary>
    Public Function PolarAngleAlignment(ByRef pt1 As Point3d, ByRef pt2 As Point3d, ByRef refLine As ObjectId, ByRef distAlongLine As Double, ByRef outPoint As Point3d) As Double

        Dim Curve As Curve = refLine.GetObject(OpenMode.ForRead) 'making the line read

        ' Both points are projected onto the curve, extended if needed, and their stations are
        ' measured from the curve start.
        Dim dist1 As Double = Curve.GetDistAtPoint(Curve.GetClosestPointTo(pt1, True)) 'distance1 on the line
        Dim dist2 As Double = Curve.GetDistAtPoint(Curve.GetClosestPointTo(pt2, True)) ' distance2 on the line

        Dim newDist As Double
        ' The step goes toward pt2. For example, stations 10 and 60 with a 20 unit step give
        ' station 30; stations 60 and 10 give station 40.
        If dist1 < dist2 Then
            newDist = dist1 + distAlongLine
        Else
            newDist = dist1 - distAlongLine
        End If

        ' outPoint is ByRef, so the caller's variable receives the new point.
        outPoint = Curve.GetPointAtDist(newDist)

        Dim bear = AngleBetweenPoints(pt1, pt2)

        Return bear
    End Function


    ''' <summary>
    ''' Takes both grades from the dialog fields. When block 3 has no elevation yet, it rebuilds a
    ''' three-point split from the defaults.
    ''' </summary>
    Public Sub HoldElevation()

        Me.Block_1_2_Grade = Me.Grade1_2Field.Grade
        Me.Block_2_3_Grade = Me.Grade2_3Field.Grade

        ' A zero elevation is read as "block 3 not set". For example, block 2 at 101 becomes block
        ' 3 at 101; a 10 unit, 3 percent span from block 1 at 100 puts block 2 at 100.3; with an
        ' original distance of 50, the 2-3 span is 40 rising 0.7, which is 1.75 percent.
        If Me.Block_3.Elevation = 0 Then
            Me.Block_3.Elevation = Me.Block_2.Elevation
            Me.Block_1_2_Distance = Me.Default_Distance
            Me.Block_1_2_Grade = Me.Default_Grade
            Me.Grade1_2Field.Grade = Me.Block_1_2_Grade
            Me.Block_1_2_Delta = Me.Block_1_2_Distance * (Me.Block_1_2_Grade / 100.0)
            Me.Block_2.Elevation = Me.Block_1.Elevation + Me.Block_1_2_Delta
            Me.Block_2_3_Distance = Me.Original_Distance - Me.Block_1_2_Distance
            Me.Block_2_3_Delta = Me.Block_3.Elevation - Me.Block_2.Elevation
            Me.Block_2_3_Grade = Me.Block_2_3_Delta / Me.Block_2_3_Distance * 100.0
            Me.Grade2_3Field.Grade = Me.Block_2_3_Grade
        End If


    End Sub

    ''' <summary>
    ''' Collapses a three-point setup back to two points. Block 3 takes block 2's place, and the 1-2
    ''' span becomes the full original distance.
    ''' </summary>
    Public Sub CloseFields2_3()
        'Needs to be revalidated. 

        Me.Default_Grade = Me.Grade1_2Field.Grade
        Me.Block_1_2_Grade = Me.Grade1_2Field.Grade
        Me.Block_2_3_Grade = Me.Grade2_3Field.Grade

        ' A fixed block 2 is released, and the straight 1-3 distance is captured as the original
        ' distance before block 2 is replaced.
        If Me.Block_2.IsFixed Then
            Me.Block_2.IsFixed = False
            'Calculate 1_3 distance and store it in the variable "Original Distance"
            Me.Original_Distance = Me.Block_1_3_Distance

        End If
        ' Block 2 takes block 3's elevation, location and id.
        Me.Block_2.Elevation = Me.Block_3.Elevation
        Me.Block_2.Location = Me.Block_3.Location
        Me.Block_2.ObjId = Me.Block_3.ObjId

        ' The grade is measured over the full length. For example, block 1 at 100 and block 3 at
        ' 102 over 80 units give 2.5 percent, and all 2-3 values drop to 0.
        Me.Block_1_2_Distance = Me.Original_Distance
        Me.Block_1_2_Delta = Me.Block_2.Elevation - Me.Block_1.Elevation
        Me.Block_1_2_Grade = Me.Block_1_2_Delta / Me.Block_1_2_Distance * 100.0
        Me.Block_2_3_Distance = 0.0
        Me.Block_2_3_Delta = 0.0
        Me.Block_2_3_Grade = 0.0
        Me.Block_3.Elevation = 0.0
        Me.Grade1_2Field.Grade = Me.Block_1_2_Grade
        Me.Grade2_3Field.Grade = Me.Block_2_3_Grade

    End Sub

    ''' <summary>
    ''' Turns a two-point setup into three points. The picked block 2 becomes block 3, and a new
    ''' block 2 is placed between them on one constant grade.
    ''' </summary>
    Public Sub Interpolate()
        'Does this mean that Block 1_2_distance and Blk1_3_distance do not change or are their changes only being discarded. 
        'It might be more trouble than it is worth and it might completely duplicate the functionality of the field code editor. 

        'fix distance stored between 1 and 3 and between 2 and 3
        Me.Original_Distance = Me.Block_1_2_Distance + Me.Block_2_3_Distance

        'change block2's settings and remove blk 2
        Me.Block_3.ObjId = Me.Block_2.ObjId
        Me.Block_1_2_Grade = Me.Grade1_2Field.Grade
        Me.Block_2_3_Grade = Me.Grade2_3Field.Grade
        Me.Block_3.Elevation = Me.Block_2.Elevation
        Me.Block_3.Location = Me.Block_2.Location
        ' Block 2's id is cleared, so the next UpdateTheBlocks creates a new block 2 through
        ' MakeBlock2.
        Me.Block_2.ObjId = ObjectId.Null

        ' When the 1-2 span already covers the whole length (a 2-3 distance of 0), the default
        ' distance is used. For example, 80 and 0 give spans of 10 and 70.
        If Me.Block_1_2_Distance = Me.Original_Distance Then
            'this mostly just affects the default setting
            Me.Block_1_2_Distance = Me.Default_Distance
        End If
        ' The 2-3 span is what remains of the original distance.
        Me.Block_2_3_Distance = Me.Original_Distance - Me.Block_1_2_Distance

        If Me.Block_3.Elevation = 0 Then
            Me.Block_3.Elevation = Me.Block_2.Elevation
        End If

        Dim blk1_3_Delta As Double = Me.Block_3.Elevation - Me.Block_1.Elevation
        ' The constant grade is rounded to SlopeRounding places. For example, a rise of 2 over 80
        ' gives 2.5, and 2.0267 over 80 gives 2.5334.
        Dim Interpolated_Grade As Double = Round(blk1_3_Delta / Me.Original_Distance * 100, Me.SlopeRounding)
        Me.Block_1_2_Grade = Interpolated_Grade
        Me.Block_2_3_Grade = Interpolated_Grade
        Me.Grade1_2Field.Grade = Me.Block_1_2_Grade
        Me.Grade2_3Field.Grade = Me.Block_2_3_Grade
        ' The elevations are rebuilt from the rounded grade. From block 1 at 100 with spans 10 and
        ' 70 at 2.5 percent, block 2 is 100.25 and block 3 is 102; rounding can shift block 3
        ' slightly from its picked value.
        Me.Block_1_2_Delta = Me.Block_1_2_Distance * (Me.Block_1_2_Grade / 100.0)
        Me.Block_2.Elevation = Me.Block_1.Elevation + Me.Block_1_2_Delta
        Me.Block_2_3_Delta = Me.Block_2_3_Distance * (Me.Block_2_3_Grade / 100.0)
        Me.Block_3.Elevation = Me.Block_2.Elevation + Me.Block_2_3_Delta

    End Sub

    ''' <summary>
    ''' Moves block 3's elevation to match the 2-3 grade. For example, 40 units at 1.75 percent from
    ''' 100.3 gives 101.
    ''' </summary>
    Public Sub Recalc_Elev3_using_Elev2_and_Grade_2_3()
        Me.Block_2_3_Delta = Me.Block_2_3_Distance * (Me.Block_2_3_Grade / 100.0)
        Me.Block_3.Elevation = Me.Block_2.Elevation + Me.Block_2_3_Delta
    End Sub

    ''' <summary>
    ''' Derives the 2-3 delta and grade from the two elevations and shows the grade in the dialog.
    ''' For example, 100.3 to 101 over 40 gives 1.75 percent.
    ''' </summary>
    Public Sub Recalc_Grade_2_3_and_Delta_2_3_using_Elev_2_and_Elev3()
        'this might not be necessary
        Me.Block_2_3_Delta = Me.Block_3.Elevation - Me.Block_2.Elevation
        Me.Block_2_3_Grade = Me.Block_2_3_Delta / Me.Block_2_3_Distance * 100.0
        Me.Grade2_3Field.Grade = Me.Block_2_3_Grade
    End Sub

    ''' <summary>
    ''' Copies elevation and location from the drawing object into gtBlk. A COGO point's location is
    ''' built from its easting, northing and elevation; a block reference uses its insertion point.
    ''' </summary>
    Private Sub GetBlockOrAeccPointInformation(ByRef gtBlk As GT_Block)
        Dim dbDoc As Database = HostApplicationServices.WorkingDatabase()
        ' The transaction is only read from and is disposed without committing.
        Using dbDoc.TransactionManager.StartTransaction

            ' Object types other than COGO points and block references leave gtBlk's elevation and
            ' location as they were.
            If gtBlk.ObjId.ObjectClass.DxfName = "AECC_COGO_POINT" Then
                Dim PtBase As Autodesk.Civil.DatabaseServices.CogoPoint = gtBlk.ObjId.GetObject(OpenMode.ForRead)
                gtBlk.Elevation = PtBase.Elevation
                gtBlk.Location = New Point3d(PtBase.Easting, PtBase.Northing, PtBase.Elevation)

            ElseIf gtBlk.ObjId.ObjectClass.DxfName = RXObject.GetClass(GetType(BlockReference)).DxfName Then
                Dim FtrBase As BlockReference = gtBlk.ObjId.GetObject(OpenMode.ForRead)
                gtBlk.Elevation = FtrBase.Position.Z
                gtBlk.Location = FtrBase.Position

            ElseIf gtBlk.ObjId.ObjectClass.DxfName = "AECC_POINT" Then

                Dim obj As Object = gtBlk.ObjId.GetObject(OpenMode.ForRead)
                Dim testme As String = ""
                Dim notme As BlockReference = TryCast(obj, BlockReference)
                Dim nota As String = ""

            End If

        End Using
    End Sub

    ''' <summary>
    ''' Moves a COGO point, through its COM object, or a block reference to the given coordinates.
    ''' Other object types are left alone.
    ''' </summary>
    Private Sub MoveLocation(ByRef objId As ObjectId, ByRef easting As Double, ByRef northing As Double, ByRef elevation As Double)
        If objId.ObjectClass.DxfName = "AECC_COGO_POINT" Then
            ' The object is opened for write in the caller's transaction, and its COM wrapper
            ' takes the new values.
            Dim tempCogList As AeccPoint = objId.GetObject(OpenMode.ForWrite).AcadObject
            tempCogList.Elevation = elevation
            tempCogList.Northing = northing
            tempCogList.Easting = easting

        ElseIf objId.ObjectClass.DxfName = RXObject.GetClass(GetType(BlockReference)).DxfName Then
            Dim FtrBase As BlockReference = objId.GetObject(OpenMode.ForWrite)
            FtrBase.Position = New Point3d(easting, northing, elevation)

        End If
    End Sub

    ''' <summary>
    ''' Creates a leader-style grade label between two block references, driven by their "elev"
    ''' values. Returns the relationship key that the caller stores for later deletion.
    ''' </summary>
    Private Function ceAddBlockToBlockSlopeLabel(ByRef blk1ObjId As ObjectId, ByRef blk2ObjId As ObjectId) As String

        'Adds a grade label between block 1 and block 2. This is executed within a transaction. 

        Dim blk1comObj As AcadBlockReference = Nothing
        Dim blk2comObj As AcadBlockReference = Nothing
        Dim refline As AcadEntity = Nothing

        ' An active reference curve is passed to the relationship as a COM entity, opened for
        ' write.
        If Not Me.ReferenceLineObjId.IsNull Then
            refline = Me.ReferenceLineObjId.GetObject(OpenMode.ForWrite).AcadObject
        End If

        ' The COM objects are looked up from the old-style id pointers of the ObjectIds.
        blk1comObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk1ObjId.OldIdPtr.ToInt64())
        blk2comObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk2ObjId.OldIdPtr.ToInt64())

        ' Distance, percent, @ and delta follow the current display flags, while the arrow and
        ' slope options are always on.
        Dim Rel As New ceRelationShip(blk1comObj, "elev", blk2comObj, "elev", Me.ShowDistance, Me.ShowPercent, Me.ShowAtSymbol, True, True, Me.ShowDelta, Me.LeaderLength, Me.LeaderArrow, Me.TextSize, refline)

        Rel.WriteRelationship()
        Rel.UpdateTarget()
        ceAddBlockToBlockSlopeLabel = Rel.Key

    End Function

    ''' <summary>
    ''' Creates a block-style grade label between two block references and returns its key. This
    ''' variant takes no leader length or arrow size.
    ''' </summary>
    Private Function ceAddBlockToBlockSlopeBlock(ByRef blk1ObjId As ObjectId, ByRef blk2ObjId As ObjectId) As String

        'Adds a grade label between block 1 and block 2. This is executed within a transaction. 

        Dim blk1comObj As AcadBlockReference = Nothing
        Dim blk2comObj As AcadBlockReference = Nothing
        Dim refline As AcadEntity = Nothing

        If Not Me.ReferenceLineObjId.IsNull Then
            refline = Me.ReferenceLineObjId.GetObject(OpenMode.ForWrite).AcadObject
        End If

        blk1comObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk1ObjId.OldIdPtr.ToInt64())
        blk2comObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk2ObjId.OldIdPtr.ToInt64())

        ' Leader and arrow settings are not passed, matching the block-style relationship
        ' constructor.
        Dim Rel As New ceRelationShip(blk1comObj, "elev", blk2comObj, "elev", Me.ShowDistance, Me.ShowPercent, Me.ShowAtSymbol, Me.ShowDelta, Me.TextSize, refline)

        Rel.WriteRelationship()
        Rel.UpdateTarget()
        ceAddBlockToBlockSlopeBlock = Rel.Key

    End Function

    ''' <summary>
    ''' Creates a leader-style grade label between two COGO points. The arrow follows arrowOption,
    ''' and the key is returned.
    ''' </summary>
    Private Function ceAddPointToPointSlopeLabel(ByRef blk1ObjId As ObjectId, ByRef blk2ObjId As ObjectId, ByVal arrowOption As Boolean) As String

        'Adds a grade label between block 1 and block 2. This is executed within a transaction. 

        Dim blk1comObj As AeccPoint = Nothing
        Dim blk2comObj As AeccPoint = Nothing
        Dim refline As AcadEntity = Nothing

        If Not Me.ReferenceLineObjId.IsNull Then
            refline = Me.ReferenceLineObjId.GetObject(OpenMode.ForWrite).AcadObject
        End If

        blk1comObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk1ObjId.OldIdPtr.ToInt64())
        blk2comObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(blk2ObjId.OldIdPtr.ToInt64())

        ' The slope option is always on; leader length, arrow size and text size come from the
        ' settings.
        Dim Rel As New ceRelationShip(blk1comObj, blk2comObj, Me.ShowDistance, Me.ShowPercent, Me.ShowAtSymbol, Me.ShowArrow, True, Me.ShowDelta, Me.LeaderLength, Me.LeaderArrow, Me.TextSize, refline)

        Rel.WriteRelationship()
        Rel.UpdateTarget()
        ceAddPointToPointSlopeLabel = Rel.Key

    End Function

    ''' <summary>
    ''' Creates a block-style grade label between two COGO points and returns its key.
    ''' </summary>
    Private Function ceAddPointToPointSlopeBlock(ByRef pt1ObjId As ObjectId, ByRef pt2ObjId As ObjectId) As String

        'Adds a grade label between block 1 and block 2. This is executed within a transaction. 

        Dim pt1comObj As AeccPoint = Nothing
        Dim pt2comObj As AeccPoint = Nothing
        Dim refline As AcadEntity = Nothing

        If Not Me.ReferenceLineObjId.IsNull Then
            refline = Me.ReferenceLineObjId.GetObject(OpenMode.ForWrite).AcadObject
        End If

        pt1comObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(pt1ObjId.OldIdPtr.ToInt64())
        pt2comObj = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(pt2ObjId.OldIdPtr.ToInt64())

        ' Only the display flags, the text size and the optional reference curve are passed.
        Dim Rel As New ceRelationShip(pt1comObj, pt2comObj, Me.ShowDistance, Me.ShowPercent, Me.ShowAtSymbol, Me.ShowDelta, Me.TextSize, refline)

        Rel.WriteRelationship()
        Rel.UpdateTarget()
        ceAddPointToPointSlopeBlock = Rel.Key

    End Function

End Class
