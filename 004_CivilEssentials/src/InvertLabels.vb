' Exposes a LISP function that registers an invert label link. It reads object ids and label
' settings from the argument list, builds an InvertLabelLinkedItem, adds it to the shared link
' manager and then calls SaveToDatabase. Option Compare Text makes the string tests below
' case-insensitive.
Option Compare Text
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class InvertLabels

    <LispFunction("NET_InvertLabelAddLink")>
    Function NET_AddLink(args As ResultBuffer) As ResultBuffer
        Try
            ' Expected order is label object id, MText id, profile view id or nil, then settings 3
            ' to 10; fewer than eleven values throws, and the caller gets nil.
            Dim vals As List(Of TypedValue) = args.AsArray.ToList
            Dim pipeInvertLabelAttObjId As ObjectId = DirectCast(vals(0).Value, ObjectId)
            Dim pipeInvertLabelMTxtObjId As ObjectId = DirectCast(vals(1).Value, ObjectId)
            Dim profileViewObjId As New ObjectId
            If vals(2).Value IsNot Nothing Then
                profileViewObjId = DirectCast(vals(2).Value, ObjectId)
            End If

            Dim pipeInvertLabelInfo As New InvertLabelInformation
            If vals(3).Value IsNot Nothing Then pipeInvertLabelInfo.RotationAngle = vals(3).Value.ToString.ToDouble
            If vals(4).Value IsNot Nothing Then pipeInvertLabelInfo.DirectionAdjustment = vals(4).Value.ToString.ToDouble
            ' Flags 5 and 8 are set by the text True, flags 6, 7 and 9 by the text 1, and any
            ' other value leaves them False.
            If vals(5).Value IsNot Nothing Then pipeInvertLabelInfo.UsePipeDirectionAsSuffix = vals(5).Value.ToString = "True"
            If vals(6).Value IsNot Nothing Then pipeInvertLabelInfo.UseIncludePipeSize = vals(6).Value.ToString = "1"
            If vals(7).Value IsNot Nothing Then pipeInvertLabelInfo.IncludeSpaces = vals(7).Value.ToString = "1"
            If vals(8).Value IsNot Nothing Then pipeInvertLabelInfo.IsLabelInPlan = vals(8).Value.ToString = "True"
            If vals(9).Value IsNot Nothing Then pipeInvertLabelInfo.IsLabelInProfile = vals(9).Value.ToString = "1"
            If vals(10).Value IsNot Nothing Then pipeInvertLabelInfo.SuffixText = vals(10).Value.ToString

            Dim lnkItem As New InvertLabelLinkedItem
            lnkItem.Type = LinkedItem.LinkType.InvertLabel
            lnkItem.ParentObjId = pipeInvertLabelAttObjId
            ' The profile view id fills both ChildObjId and ProfViewObjId, and with no profile
            ' view both hold the null ObjectId.
            lnkItem.ChildObjId = profileViewObjId
            lnkItem.MtextObjId = pipeInvertLabelMTxtObjId
            lnkItem.InvertLabelInfo = pipeInvertLabelInfo
            lnkItem.ProfViewObjId = profileViewObjId

            Initialization.m_linkManager.CreateLink(lnkItem)
            Initialization.m_linkManager.SaveToDatabase()

            Return New ResultBuffer(New TypedValue(CInt(LispDataType.Text), "Success"))
        Catch ex As Exception
            Return New ResultBuffer(New TypedValue(CInt(LispDataType.Nil)))
        End Try
    End Function

End Class
