Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Class qCL_Reactors

    ''' <summary>
    ''' False after setup. The first ObjectClosed call only sets it to True, and the second call
    ''' unhooks the handler and runs the point updates.
    ''' </summary>
    Public q_OnceCloseUp As Boolean


    ''Defintion of variables
    Public g_oCivil3D As Autodesk.AECC.Interop.UiLand.AeccApplication
    Public g_oCivil3DDoc As Autodesk.AECC.Interop.UiLand.IAeccDocument
    Public g_oCivil3DDb As Autodesk.AECC.Interop.Land.IAeccDatabase

    ''Prepare
    Public Function Civil3DObtained() As Boolean
        ' Returns False after a message box when no Civil 3D COM application is available.
        ' Otherwise it fills the three public fields from the active document.
        Dim acApp As Autodesk.AutoCAD.Interop.AcadApplication
        acApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication

        g_oCivil3D = ceApp.AeccCOMApp

        If g_oCivil3D Is Nothing Then
            MsgBox("Error creating appliaction exit.")
            Return False

        Else
            g_oCivil3DDoc = g_oCivil3D.ActiveDocument
            g_oCivil3DDb = g_oCivil3D.ActiveDocument.Database
            Return True
        End If

    End Function

    Public Sub AddPlObjEvent1()
        q_OnceCloseUp = False

        ''Obtained the required connection to .NET an ActiveX
        Civil3DObtained()

        ''Variables
        Dim oPointCOMObj As Object = New Object()

        ''Ask for the point
        oPointCOMObj = qM_PickAndConvert.solleRen_ObjOnScr("AECC_COGO_POINT", "COGO")

        ''Transform it into a xl.Land point
        Dim oNETCivil3D_pointForCode As Autodesk.AECC.Interop.Land.AeccPoint
        oNETCivil3D_pointForCode = New Autodesk.AECC.Interop.Land.AeccPoint
        oNETCivil3D_pointForCode = qM_PickAndConvert.solleRen_Imp2AeccPoint(oPointCOMObj)

        'handle of the current document (drawing)
        Dim mdiActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        'declare a Database object pointer, assign the drawing database that it must read from
        Dim actualDrawingDatabase As Autodesk.AutoCAD.DatabaseServices.Database = mdiActiveDocument.Database

        'define empty DB objects
        Dim dbObject As Autodesk.AutoCAD.DatabaseServices.DBObject = Nothing
        ' Late-bound cast from the picked object. It runs outside the Try, so a non-DBObject pick
        ' throws straight to the caller.
        dbObject = oPointCOMObj
        Dim dbObjectForWrite As Autodesk.AutoCAD.DatabaseServices.DBObject = Nothing
        Dim transactionWrite As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing

        Try
            '-------------------------------------------------
            '-- PART1: Update a COGOpoint 
            '-------------------------------------------------

            'open a transaction for changing
            Dim mDocument As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            transactionWrite = mDocument.TransactionManager.StartTransaction

            ' Opened ForRead only to reach the object and attach the handler.
            dbObjectForWrite = transactionWrite.GetObject(dbObject.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            'NOTE: This must be done within the transaction that modifies the object.
            RemoveHandler dbObjectForWrite.ObjectClosed, AddressOf qF_ObjectClosed
            AddHandler dbObjectForWrite.ObjectClosed, AddressOf qF_ObjectClosed

            'Do an update to the point
            oNETCivil3D_pointForCode.Update()

            ' The handler stays attached after the transaction ends and keeps firing on later
            ' closes of this object.
            transactionWrite.Commit()

            'Dispose of the transaction
            transactionWrite.Dispose()

        Catch oEx As Exception
            MsgBox("Error creating point reactor: " & oEx.Message)
            dbObject = Nothing
            If Not transactionWrite.IsDisposed Then
                transactionWrite.Dispose()
            End If
        Finally
            If Not transactionWrite.IsDisposed Then
                'Dispose transaction
                transactionWrite.Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Handler for the picked point's close event. The second call unhooks it, asks the user to
    ''' pick two points and writes a fixed raw description to each.
    ''' </summary>
    Public Sub qF_ObjectClosed(ByVal senderObj As Object, ByVal evtArgs As Autodesk.AutoCAD.DatabaseServices.ObjectClosedEventArgs)

        MsgBox("qF_ObjectClosedStarted")

        ' Skipped on the first call because the flag is only set at the end of this method.
        If q_OnceCloseUp Then

            RemoveHandler DirectCast(senderObj, DBObject).ObjectClosed, AddressOf qF_ObjectClosed

            '-------------------------------------------------
            '-- PART2: Update a COGOpoint 
            '-------------------------------------------------

            ''Variables
            Dim oPointCOMObj As Object = New Object()

            ''Ask for the point
            oPointCOMObj = qM_PickAndConvert.solleRen_ObjOnScr("AECC_COGO_POINT", "COGO")

            ''Transform it into a xl.Land point
            Dim oNETCivil3D_pointForCode As Autodesk.AECC.Interop.Land.AeccPoint
            oNETCivil3D_pointForCode = New Autodesk.AECC.Interop.Land.AeccPoint
            oNETCivil3D_pointForCode = qM_PickAndConvert.solleRen_Imp2AeccPoint(oPointCOMObj)

            ' The change is written to the drawing only by the Update call that follows.
            oNETCivil3D_pointForCode.RawDescription = "TRANSACTION TO DB 1"

            oNETCivil3D_pointForCode.Update()


            '-------------------------------------------------
            '-- PART3: Update a COGOpoint 
            '-------------------------------------------------

            ''Variables
            Dim oPointCOMObj2 As Object = New Object()

            ''Ask for the point
            oPointCOMObj2 = qM_PickAndConvert.solleRen_ObjOnScr("AECC_COGO_POINT", "COGO")

            ''Transform it into a xl.Land point
            Dim oNETCivil3D_pointForCode2 As Autodesk.AECC.Interop.Land.AeccPoint
            oNETCivil3D_pointForCode2 = New Autodesk.AECC.Interop.Land.AeccPoint
            oNETCivil3D_pointForCode2 = qM_PickAndConvert.solleRen_Imp2AeccPoint(oPointCOMObj2)

            oNETCivil3D_pointForCode2.RawDescription = "TRANSACTION TO DB 2"

            oNETCivil3D_pointForCode2.Update()

        End If

        ' Set after the block so that the very first close passes through without prompting.
        q_OnceCloseUp = True

        MsgBox("qF_ObjectClosedClosed")
    End Sub

End Class
