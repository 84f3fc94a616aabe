Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop

Imports Autodesk.AECC
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand


''' <summary>
''' Test class. It hooks the closed event of a picked survey point, then edits points through COM to
''' watch the handler run.
''' </summary>
Public Class qCL_Reactors
    Public g_oCivil3D As AeccApplication
    Public g_oCivil3DDoc As IAeccDocument
    Public g_oCivil3DDb As IAeccDatabase

    Public q_OnceCloseUp As Boolean

    ''' <summary>
    ''' Caches the Civil 3D COM application, the active document and its database in the public
    ''' fields. It returns False, after a message, only when ceApp gives no application.
    ''' </summary>
    Public Function Civil3DObtained() As Boolean

        Dim g_oAcad As AcadApplication
        g_oAcad = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, AcadApplication)
        g_oCivil3D = ceApp.AeccCOMApp

        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Civil3DObtained = False
            Exit Function
        End If

        g_oCivil3DDoc = g_oCivil3D.ActiveDocument
        g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database

        Civil3DObtained = True

    End Function


    Public Sub AddPlObjEvent1()

        'Enable Next Object Clicked Function
        q_OnceCloseUp = False
        Dim oResult As Object
        Dim bRet As Boolean
        bRet = Civil3DObtained()
        oResult = New Object()
        Dim ObjoID As DBObject


        ObjoID = solleRen_ObjOnScr("AECC_COGO_POINT", "COGO")

        Dim nPt As AeccPoint
        nPt = New AeccPoint()

        nPt = solleRen_Imp2AeccPoint(ObjoID)
        Dim database As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim myDBObject As DBObject = Nothing
        myDBObject = ObjoID
        Dim tr As Transaction = Nothing
        Try
            tr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
            ' The handler goes on the object opened in this transaction, and the Update below
            ' changes the point so that the closed event fires.
            Dim OpenObject As DBObject = tr.GetObject(myDBObject.ObjectId, OpenMode.ForRead)
            RemoveHandler OpenObject.ObjectClosed, AddressOf qF_ObjectClosed
            AddHandler OpenObject.ObjectClosed, AddressOf qF_ObjectClosed

            ' Do something with the Interop objects - force a change on the Point 
            ' To trigger the Closed event 
            nPt.Update()

            'It is good practice to commmit your transactions as soon as possible,
            'rather than waiting for Dispose to be called.
            tr.Commit()
            tr.Dispose()
        Catch ex As System.Exception
            MsgBox("Error creating point reactor: " & ex.Message)
            myDBObject = Nothing
            If Not tr.IsDisposed Then
                tr.Dispose()
            End If
        Finally
            If Not tr.IsDisposed Then
                tr.Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Runs on every close of the hooked object. The first call after AddPlObjEvent1 only sets
    ''' q_OnceCloseUp, and the next call unhooks the handler, picks two points and writes a fixed
    ''' description into each.
    ''' </summary>
    Public Sub qF_ObjectClosed(ByVal senderObj As Object, ByVal evtArgs As ObjectClosedEventArgs)

        MsgBox("qF_ObjectClosedStarted")

        If q_OnceCloseUp = True Then

            RemoveHandler DirectCast(senderObj, DBObject).ObjectClosed, AddressOf qF_ObjectClosed

            Dim oResult As Object
            oResult = New Object()
            Dim ObjoID As DBObject


            ObjoID = solleRen_ObjOnScr("AECC_COGO_POINT", "COGO")

            Dim nPt As AeccPoint
            nPt = New AeccPoint()

            nPt = solleRen_Imp2AeccPoint(ObjoID)

            nPt.RawDescription = "TRANSACTION TO DB 1"
            nPt.Update()


            oResult = New Object()
            ObjoID = solleRen_ObjOnScr("AECC_COGO_POINT", "COGO")

            nPt = New AeccPoint()

            nPt = solleRen_Imp2AeccPoint(ObjoID)

            nPt.RawDescription = "TRANSACTION TO DB 2"

            nPt.Update()

        End If

        ' The flag is set after the branch so that the first run makes no edits.
        q_OnceCloseUp = True

        MsgBox("qF_ObjectClosedClosed")

    End Sub

End Class
