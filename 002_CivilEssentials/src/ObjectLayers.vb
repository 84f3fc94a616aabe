' Reads and writes the layer names held in the active Civil 3D drawing's object layer settings. It
' covers four entries, picked by casting the numbers 25, 26, 43 and 44 to SettingsObjectLayerType.
' A getter and a setter that use the same number form a pair, so changing the number in one
' without the other makes them address different entries. Getters ignore their ResultBuffer and
' return the stored name. Setters take the new name from the buffer's first value and assign it
' inside a transaction on the working database, and report a failure only through a message box.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Reflection

Module ObjectLayers


    ''' <summary>
    ''' The argument buffer is never read; the result is whatever name the setting for entry 25
    ''' holds at the moment of the call.
    ''' </summary>
    Public Function _Getpipe(ByVal myLispArgs As ResultBuffer) As String

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim setdoc As Autodesk.Civil.Settings.SettingsDrawing = civdoc.Settings.DrawingSettings
        ' GetObjectLayerSetting returns the setting object for the cast entry and
        ' LayerName.ToString yields its name; _Setpipe writes this same entry 25.
        Dim layerName As String = setdoc.ObjectLayerSettings.GetObjectLayerSetting(CType(25, Autodesk.Civil.Settings.SettingsObjectLayerType)).LayerName.ToString
        Return layerName

    End Function
    ''' <summary>
    ''' Same lookup as _Getpipe but for entry 26, the entry _SetpipeLabellingLayer writes.
    ''' </summary>
    Public Function _GetPipeLabellingLayer(ByVal myLispArgs As ResultBuffer) As String

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim setdoc As Autodesk.Civil.Settings.SettingsDrawing = civdoc.Settings.DrawingSettings
        Dim layerName As String = setdoc.ObjectLayerSettings.GetObjectLayerSetting(CType(26, Autodesk.Civil.Settings.SettingsObjectLayerType)).LayerName.ToString
        Return layerName

    End Function
    ''' <summary>
    ''' Same lookup for entry 43, the entry _SetStructureLayer writes.
    ''' </summary>
    Public Function _GetStructureLayer(ByVal myLispArgs As ResultBuffer) As String

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim setdoc As Autodesk.Civil.Settings.SettingsDrawing = civdoc.Settings.DrawingSettings
        Dim layerName As String = setdoc.ObjectLayerSettings.GetObjectLayerSetting(CType(43, Autodesk.Civil.Settings.SettingsObjectLayerType)).LayerName.ToString
        Return layerName

    End Function
    ''' <summary>
    ''' Same lookup for entry 44, the entry _SetStructureLayerLabellingLayer writes.
    ''' </summary>
    Public Function _GetStructureLabellingLayer(ByVal myLispArgs As ResultBuffer) As String

        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim setdoc As Autodesk.Civil.Settings.SettingsDrawing = civdoc.Settings.DrawingSettings
        Dim layerName As String = setdoc.ObjectLayerSettings.GetObjectLayerSetting(CType(44, Autodesk.Civil.Settings.SettingsObjectLayerType)).LayerName.ToString
        Return layerName

    End Function


    ''' <summary>
    ''' Sets entry 25's layer name from the first buffer value, so a later _Getpipe call returns it.
    ''' </summary>
    Public Function _Setpipe(ByVal myLispArgs As ResultBuffer) As String

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        ' The argument is read before the Try, so a null buffer, or an empty one where
        ' ElementAt(0) finds no element, throws to the caller instead of reaching the message box.
        Dim args As TypedValue() = myLispArgs.AsArray
        ' Any value type is accepted because ToString converts it, so an integer 12 would become
        ' the name "12".
        Dim layerName As String = args.ElementAt(0).Value.ToString
        Try
            ' Any exception inside the block skips Commit, and the Using disposes the uncommitted
            ' transaction before control reaches the Catch.
            Using t As Transaction = db.TransactionManager.StartTransaction
                Dim setdoc As Autodesk.Civil.Settings.SettingsDrawing = civdoc.Settings.DrawingSettings
                setdoc.ObjectLayerSettings.GetObjectLayerSetting(CType(25, Autodesk.Civil.Settings.SettingsObjectLayerType)).LayerName = layerName
                t.Commit()

            End Using
        Catch ex As System.Exception
            ' Every exception gets this same message whatever its cause, and execution then falls
            ' through to the return.
            MsgBox("Make sure the layer exist")
        End Try

        ' Returned after success and after a caught failure alike, so the caller cannot tell them
        ' apart from the result.
        Return "done"
    End Function
    ''' <summary>
    ''' Same steps as _Setpipe, writing entry 26 instead.
    ''' </summary>
    Public Function _SetpipeLabellingLayer(ByVal myLispArgs As ResultBuffer) As String

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim args As TypedValue() = myLispArgs.AsArray
        Dim layerName As String = args.ElementAt(0).Value.ToString
        Try
            Using t As Transaction = db.TransactionManager.StartTransaction
                Dim setdoc As Autodesk.Civil.Settings.SettingsDrawing = civdoc.Settings.DrawingSettings
                setdoc.ObjectLayerSettings.GetObjectLayerSetting(CType(26, Autodesk.Civil.Settings.SettingsObjectLayerType)).LayerName = layerName
                t.Commit()

            End Using
        Catch ex As System.Exception
            MsgBox("Make sure the layer exist")
        End Try

        Return "done"
    End Function
    ''' <summary>
    ''' Same steps, writing entry 43, which _GetStructureLayer reads back.
    ''' </summary>
    Public Function _SetStructureLayer(ByVal myLispArgs As ResultBuffer) As String

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim args As TypedValue() = myLispArgs.AsArray
        Dim layerName As String = args.ElementAt(0).Value.ToString
        Try
            Using t As Transaction = db.TransactionManager.StartTransaction
                Dim setdoc As Autodesk.Civil.Settings.SettingsDrawing = civdoc.Settings.DrawingSettings
                setdoc.ObjectLayerSettings.GetObjectLayerSetting(CType(43, Autodesk.Civil.Settings.SettingsObjectLayerType)).LayerName = layerName
                t.Commit()

            End Using
        Catch ex As System.Exception
            MsgBox("Make sure the layer exist")
        End Try

        Return "done"
    End Function
    ''' <summary>
    ''' Same steps, writing entry 44, which _GetStructureLabellingLayer reads back.
    ''' </summary>
    Public Function _SetStructureLayerLabellingLayer(ByVal myLispArgs As ResultBuffer) As String

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim civdoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Dim args As TypedValue() = myLispArgs.AsArray
        Dim layerName As String = args.ElementAt(0).Value.ToString
        Try
            Using t As Transaction = db.TransactionManager.StartTransaction
                Dim setdoc As Autodesk.Civil.Settings.SettingsDrawing = civdoc.Settings.DrawingSettings
                setdoc.ObjectLayerSettings.GetObjectLayerSetting(CType(44, Autodesk.Civil.Settings.SettingsObjectLayerType)).LayerName = layerName
                t.Commit()

            End Using
        Catch ex As System.Exception
            MsgBox("Make sure the layer exist")
        End Try

        Return "done"
    End Function

End Module
