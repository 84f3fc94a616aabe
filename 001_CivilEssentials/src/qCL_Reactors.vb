Imports Autodesk.AECC.Interop.Land

''' <remarks> Current Document and Database objects acquired from autocad and civil 3d</remarks>
Public Class qCL_Reactors
#Region "Variables"
    ''' <summary>
    ''' Set False before the handler is hooked, so the first ObjectClosed call only arms it and
    ''' the next call unhooks it and rewrites point descriptions.
    ''' </summary>
    Public q_OnceCloseUp As Boolean

    'AutoCAD Current Document and Database Objs
    'current document break down
    Public g_oCivil3D As Autodesk.AECC.Interop.UiLand.AeccApplication
    Public g_oCivil3DDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
    Public g_oCivil3DDb As Autodesk.AECC.Interop.Land.IAeccDatabase

#End Region 'Variables

#Region "Civil3DStartup"
    ''' <summary>
    ''' Returns False after a message when the Civil 3D COM application is Nothing; otherwise the
    ''' document and the database both come from the same active document.
    ''' </summary>
    Public Function Civil3DObtained() As Boolean
        Dim oAcadApp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication

        g_oCivil3D = CType(ceApp.AeccCOMApp, Autodesk.AECC.Interop.UiLand.AeccApplication)

        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Return False
        End If

        g_oCivil3DDoc = g_oCivil3D.ActiveDocument

        g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database

        Return True

    End Function 'Civil3DObtained

#End Region 'Civil3DStartup

    Public Sub AddPlObjEvent1()
        q_OnceCloseUp = False
        Civil3DObtained()

        Dim qA_PointObj As New Object
        Dim qObj_Point As Object = qM_PickAndConvert.solleRen_ObjOnScr("AECC_COGO_POINT", "COGO")

        Dim qC3D_Point As New AeccPoint
        qC3D_Point = qM_PickAndConvert.solleRen_Imp2AeccPoint(qObj_Point)
        Dim qA_AcDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim qDB_Point As Autodesk.AutoCAD.DatabaseServices.Database = qA_AcDoc.Database

        Dim qObjDBObj As Autodesk.AutoCAD.DatabaseServices.DBObject = Nothing
        qObjDBObj = qObj_Point
        Dim qA_Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing

        Try
            qA_Trans = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()

            ' ObjectClosed is hooked on the point as opened in this transaction, so
            ' qF_ObjectClosed runs when that open is closed.
            Dim qA_OpenObj As Autodesk.AutoCAD.DatabaseServices.DBObject = qA_Trans.GetObject(qObjDBObj.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            RemoveHandler qA_OpenObj.ObjectClosed, AddressOf qF_ObjectClosed
            AddHandler qA_OpenObj.ObjectClosed, AddressOf qF_ObjectClosed

            'start a transaction, then exit it and check if modified false has been fired
            qC3D_Point.Update()
            qA_Trans.Commit()
            qA_Trans.Dispose()

        Catch ex As Exception
            MsgBox("Error creating point reactor: " & ex.Message)
            qObjDBObj = Nothing
            If Not qA_Trans.IsDisposed Then
                qA_Trans.Dispose()
            End If
        Finally
            ' Dispose only if not already done, because both the Try path and the Catch path may
            ' have disposed it.
            If Not qA_Trans.IsDisposed Then
                qA_Trans.Dispose()
            End If
        End Try

    End Sub

    Public Sub qF_ObjectClosed(senderObj As Object, evtArgs As Autodesk.AutoCAD.DatabaseServices.ObjectClosedEventArgs)
        'first modified is set to true, then objectClosed event is fired
        MsgBox("qF_ObjectClosedStarted")
        ' The first call skips this block and only sets the flag below. The next call unhooks the
        ' handler, picks a COGO point on screen twice, and each Update writes its new description.
        If q_OnceCloseUp = True Then 'CloseUp event to change
            RemoveHandler DirectCast(senderObj, Autodesk.AutoCAD.DatabaseServices.DBObject).ObjectClosed, AddressOf qF_ObjectClosed
            Dim qA_PointObj As New Object
            Dim qObj_Point As Object = qM_PickAndConvert.solleRen_ObjOnScr("AECC_COGO_POINT", "COGO")

            Dim qC3D_Point As New AeccPoint
            qC3D_Point = qM_PickAndConvert.solleRen_Imp2AeccPoint(qObj_Point)
            qC3D_Point.RawDescription = "TRANSACTION TO DB 1"
            qC3D_Point.Update()

            qA_PointObj = New Object
            qObj_Point = qM_PickAndConvert.solleRen_ObjOnScr("AECC_COGO_POINT", "COGO")

            qC3D_Point = New AeccPoint
            qC3D_Point = qM_PickAndConvert.solleRen_Imp2AeccPoint(qObj_Point)
            qC3D_Point.RawDescription = "TRANSACTION TO DB 2"
            qC3D_Point.Update()

        End If
        ' Set after the check so the first close never edits a point.
        q_OnceCloseUp = True
        MsgBox("qF_ObjectClosedClosed")
    End Sub

End Class 'qCL_Reactors

'This project is for creating a reactor for a civil 3d point
