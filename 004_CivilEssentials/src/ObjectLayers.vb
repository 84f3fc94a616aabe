' Reads and writes the layer names that the active Civil 3D drawing's object layer settings assign
' to pipes, pipe labels, structures and structure labels. Each getter looks up one setting by its
' SettingsObjectLayerType value and returns its LayerName as a string. Each setter takes a new
' name from the first value of the ResultBuffer and assigns it to the matching setting inside a
' transaction on the working database. The calls share no state and can be made in any order.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Module ObjectLayers
    'Pipe network
    Public Function _Getpipe(myLispArgs As ResultBuffer) As String
        ' The argument buffer is not read; the result comes only from the active document's
        ' settings.
        Dim oDoc = CivilApplication.ActiveDocument
        Dim myLayer = oDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Autodesk.Civil.Settings.SettingsObjectLayerType.Pipe)
        Return myLayer.LayerName.ToString
    End Function
    Public Function _GetPipeLabellingLayer(myLispArgs As ResultBuffer) As String
        Dim oDoc = CivilApplication.ActiveDocument
        ' This is the same lookup as _Getpipe, with PipeLabel in place of Pipe; the four getters
        ' differ only in this enum value.
        Dim myLayer = oDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Autodesk.Civil.Settings.SettingsObjectLayerType.PipeLabel)
        Return myLayer.LayerName.ToString
    End Function
    Public Function _GetStructureLayer(myLispArgs As ResultBuffer) As String
        Dim oDoc = CivilApplication.ActiveDocument
        Dim myLayer = oDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Autodesk.Civil.Settings.SettingsObjectLayerType.Structure)
        Return myLayer.LayerName.ToString
    End Function
    Public Function _GetStructureLabellingLayer(myLispArgs As ResultBuffer) As String
        Dim oDoc = CivilApplication.ActiveDocument
        Dim myLayer = oDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Autodesk.Civil.Settings.SettingsObjectLayerType.StructureLabel)
        Return myLayer.LayerName.ToString
    End Function

    ''' <summary>
    ''' Assigns the first argument as the layer name of the Pipe object layer setting and returns
    ''' "done".
    ''' </summary>
    Public Function _Setpipe(myLispArgs As ResultBuffer) As String
        Dim myDb = HostApplicationServices.WorkingDatabase
        Dim oDoc = CivilApplication.ActiveDocument
        ' Only element 0 is used, and any extra values are ignored; an empty or missing buffer
        ' throws here, before the Try, so the message box handler does not catch it.
        Dim str As String = myLispArgs.AsArray().ElementAt(0).Value.ToString
        Try
            ' The name change is made while a transaction is open and is committed with it.
            Using tr As Transaction = myDb.TransactionManager.StartTransaction
                Dim myLayer = oDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Autodesk.Civil.Settings.SettingsObjectLayerType.Pipe)
                myLayer.LayerName = str
                tr.Commit()
            End Using
        Catch ex As Exception
            ' Any exception from the lookup, the assignment or the commit ends up here, and the
            ' user sees only this message.
            MsgBox("Make sure the layer exist")
        End Try
        ' "done" is returned both after a commit and after a caught exception, so the caller
        ' cannot tell whether the layer changed.
        Return "done"
    End Function
    Public Function _SetpipeLabellingLayer(myLispArgs As ResultBuffer) As String
        Dim myDb = HostApplicationServices.WorkingDatabase
        Dim oDoc = CivilApplication.ActiveDocument
        Dim str As String = myLispArgs.AsArray().ElementAt(0).Value.ToString
        Try
            Using tr As Transaction = myDb.TransactionManager.StartTransaction
                ' This follows _Setpipe step for step, for the PipeLabel setting.
                Dim myLayer = oDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Autodesk.Civil.Settings.SettingsObjectLayerType.PipeLabel)
                myLayer.LayerName = str
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Make sure the layer exist")
        End Try
        Return "done"
    End Function
    Public Function _SetStructureLayer(myLispArgs As ResultBuffer) As String
        Dim myDb = HostApplicationServices.WorkingDatabase
        Dim oDoc = CivilApplication.ActiveDocument
        Dim str As String = myLispArgs.AsArray().ElementAt(0).Value.ToString
        Try
            Using tr As Transaction = myDb.TransactionManager.StartTransaction
                ' This follows _Setpipe step for step, for the Structure setting.
                Dim myLayer = oDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Autodesk.Civil.Settings.SettingsObjectLayerType.Structure)
                myLayer.LayerName = str
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Make sure the layer exist")
        End Try
        Return "done"
    End Function
    Public Function _SetStructureLayerLabellingLayer(myLispArgs As ResultBuffer) As String
        Dim myDb = HostApplicationServices.WorkingDatabase
        Dim oDoc = CivilApplication.ActiveDocument
        Dim str As String = myLispArgs.AsArray().ElementAt(0).Value.ToString
        Try
            Using tr As Transaction = myDb.TransactionManager.StartTransaction
                ' This follows _Setpipe step for step, for the StructureLabel setting.
                Dim myLayer = oDoc.Settings.DrawingSettings.ObjectLayerSettings.GetObjectLayerSetting(Autodesk.Civil.Settings.SettingsObjectLayerType.StructureLabel)
                myLayer.LayerName = str
                tr.Commit()
            End Using
        Catch ex As Exception
            MsgBox("Make sure the layer exist")
        End Try
        Return "done"
    End Function

End Module
