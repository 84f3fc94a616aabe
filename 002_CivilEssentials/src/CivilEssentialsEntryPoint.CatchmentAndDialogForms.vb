' Exposes AutoLISP-callable functions and two commands on the plugin's entry-point class. Two
' shared functions open a catchment read-only inside a transaction, resolve text-override field
' expressions against it, and return the results as LISP strings, or nil after an AutoCAD runtime
' error. The dialog wrappers each create a WinForms dialog, most pass it the LISP argument array
' through qGL_Data, show it modally, read qGL_RetVal once it closes, and then dispose it. The
' parcel and COGO point functions read user-defined property values through the COM and .NET Civil
' APIs and pack name/value pairs into a ResultBuffer through the clsResultBuffer helpers.
Imports System
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AECC.Interop.Land
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Imports System.Windows.Forms
Imports ACAD_Hyperlink = Autodesk.AutoCAD.DatabaseServices.Hyperlink
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application


Imports ceApp = CivilEssentials.CivilEssentialsEntryPoint
Imports ceModeless = CivilEssentials.Modeless
Imports ceEnums = CivilEssentials.CivilEssentialsEnums
Imports ceResultBuffer = CivilEssentials.clsResultBuffer
Imports ceConversions = CivilEssentials.clsConversions
Imports lxm = CivilEssentials.clsLINQtoXML

Partial Public Class CivilEssentialsEntryPoint

    ' RTxxx resultBuffer values

    <LispFunction("NET_SeldadorCatchmentCoefficient")> _
    Public Shared Function CatchmentCoefficient(ByVal args As ResultBuffer) As ResultBuffer
        ' The first argument must be the catchment's ObjectId. This conversion sits outside the
        ' Try, so a missing argument list raises to the LISP caller instead of returning nil.
        Dim lArgs As List(Of TypedValue) = args.AsArray.ToList

        Try
            Dim occId As ObjectId = DirectCast(lArgs(0).Value, ObjectId)
            Dim awDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            ' The transaction is only opened so that GetObject can read the catchment. Leaving the
            ' Using block disposes it without a commit, and nothing is written.
            Using awDb.TransactionManager.StartTransaction
                Dim theCatchment As Catchment = occId.GetObject(OpenMode.ForRead)
                Dim defaultBuffer As ResultBuffer = Nothing
                ' GetTextOverrideValue resolves the bracketed field expression into its display
                ' text, which is returned as a single string. The value is formatted text, not a
                ' number.
                defaultBuffer = New ResultBuffer(New TypedValue(Convert.ToInt32(RTSTR), theCatchment.GetTextOverrideValue("<[Runoff Coefficient(P3|RN|AP|GC|UN|OF)]>")))
                Return defaultBuffer
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        ' Reached only after an AutoCAD runtime exception, for example when the id is not a
        ' catchment. Other exception types are not caught and propagate instead.
        Return New ResultBuffer(New TypedValue(RTNIL))

    End Function

    <LispFunction("NET_SeldadorCatchmentInformation")> _
    Public Shared Function CatchmentInformation(ByVal args As ResultBuffer) As ResultBuffer
        ' Same argument contract as CatchmentCoefficient: element 0 is the catchment ObjectId, and
        ' any further arguments are ignored.
        Dim lArgs As List(Of TypedValue) = args.AsArray.ToList

        Try
            Dim occId As ObjectId = DirectCast(lArgs(0).Value, ObjectId)
            Dim awDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using awDb.TransactionManager.StartTransaction
                Dim theCatchment As Catchment = occId.GetObject(OpenMode.ForRead)
                Dim defaultBuffer As New ResultBuffer
                ' If a resolved property value contained this sequence, the split below would
                ' yield extra entries, and every later field would shift position in the returned
                ' list.
                Dim delim = "|]&&[|"
                ' The eleven expressions are joined into one template so that a single
                ' GetTextOverrideValue call resolves them all. The letter prefix keeps each piece
                ' non-empty even when its value resolves to nothing, so RemoveEmptyEntries drops
                ' no field and the output keeps A to K order. C and D are the same area in square
                ' metres and in square feet.
                Dim props = String.Join(delim, {"A<[Name(CP)]>",
                                                "B<[Description(CP)]>",
                                                "C<[2D Area of Catchment(Usq_m|P2|RN|AP|GC|UN|Sn|OF)]>",
                                                "D<[2D Area of Catchment(Usq_ft|P2|RN|AP|GC|UN|Sn|OF)]>",
                                                "E<[Containing Catchment Group]>",
                                                "F<[Reference Pipe Network]>",
                                                "G<[Reference Pipe Network Structure]>",
                                                "H<[Reference Surface]>",
                                                "I<[Runoff Coefficient(P3|RN|AP|GC|UN|OF)]>",
                                                "J<[Time Of Concentration Method(CP)]>",
                                                "K<[Time of Concentration(min|P3|RN)]>"
                                                })
                Dim theResult As String = theCatchment.GetTextOverrideValue(props)
                ' String.Split with {delim} splits on the whole six-character delimiter, so each
                ' tagged field is one entry. Empty pieces are dropped.
                Dim resultLines As List(Of String) = theResult.Split({delim}, StringSplitOptions.RemoveEmptyEntries).ToList
                For Each resultLine In resultLines
                    ' Trim, then Remove(0, 1) drops the letter tag that prefixes each field. For
                    ' example, "A<[Name(CP)]>" resolving to "AC-1" yields "C-1". Each field
                    ' loses only its tag letter.
                    defaultBuffer.Add(New TypedValue(Convert.ToInt32(RTSTR), resultLine.Trim.Remove(0, 1)))
                Next
                ' The returned list holds one string per field in template order, for example
                ' name, description, metric area, imperial area, and so on through the time of
                ' concentration.
                Return defaultBuffer

            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        ' Reached only after an AutoCAD runtime exception is caught; the LISP caller then receives
        ' nil.
        Return New ResultBuffer(New TypedValue(RTNIL))

    End Function


    ''' <summary>
    ''' Dialog wrapper pattern: the raw LISP arguments go into qGL_Data before the dialog is shown,
    ''' and qGL_RetVal is read only after ShowModalDialog returns, because the dialog fills it while
    ''' it is open. This variant assigns to the function name, so after an exception the message box
    ''' is shown and the caller receives Nothing.
    ''' </summary>
    <LispFunction("net_frmFromDesc")> _
       Public Function CE_frmFromDesc(ByVal args As ResultBuffer) As ResultBuffer
        Dim dlg As frmFromDesc
        dlg = New frmFromDesc
        dlg.qGL_Data = args.AsArray

        Try
            ' ShowModalDialog blocks the LISP evaluation until the user closes the form.
            Application.ShowModalDialog(dlg)
            CE_frmFromDesc = dlg.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ' Dispose runs in Finally, so the form is released whether the dialog returned
            ' normally or threw.
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
            dlg = Nothing
        End Try

    End Function
    <LispFunction("net_frmVolGridTic3d")> _
    Public Function CE_frmVolGridTic3d(ByVal args As ResultBuffer)
        Dim dlg As frmVolGridTic3d
        dlg = New frmVolGridTic3d
        dlg.qGL_Data = args.AsArray

        Try
            Application.ShowModalDialog(dlg)
            CE_frmVolGridTic3d = dlg.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
            dlg = Nothing
        End Try

    End Function

    <LispFunction("net_frmVolprism3d")> _
    Public Function CE_frmVolPrism3d(ByVal args As ResultBuffer)
        Dim dlg As frmVolprism3d
        dlg = New frmVolprism3d
        dlg.qGL_Data = args.AsArray

        Try
            Application.ShowModalDialog(dlg)
            CE_frmVolPrism3d = dlg.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
            dlg = Nothing
        End Try

    End Function
    <LispFunction("net_frmasbuilt3d")> _
     Public Function CE_frmasbuilt3d(ByVal args As ResultBuffer)
        Dim dlg As frmAsbuilt3d
        dlg = New frmAsbuilt3d
        dlg.qGL_Data = args.AsArray

        Try
            Application.ShowModalDialog(dlg)
            CE_frmasbuilt3d = dlg.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
            dlg = Nothing
        End Try

    End Function


    ''' <summary>
    ''' This wrapper passes no arguments to the dialog and has no Try, so an exception raised while
    ''' the dialog is shown propagates to the LISP caller without a message box.
    ''' </summary>
    <LispFunction("net_frmSurf")> _
    Public Function CE_frmSurf(ByVal args As ResultBuffer)
        Dim dlg As frmSurf
        Dim dlgRetVal As New ResultBuffer
        dlg = New frmSurf

        Application.ShowModalDialog(dlg)
        ' The empty ResultBuffer created above is replaced by the dialog's result. That result can
        ' be Nothing if the form never set it.
        dlgRetVal = dlg.qGL_RetVal

        If dlg IsNot Nothing Then
            dlg.Dispose()
        End If
        dlg = Nothing

        Return dlgRetVal
    End Function


    <LispFunction("net_frmRiver")> _
    Public Function CE_frmRiver(ByVal args As ResultBuffer)
        Dim dlg As frmRiver
        Dim dlgRetVal As New ResultBuffer

        dlg = New frmRiver

        dlg.qGL_Data = args.AsArray

        Application.ShowModalDialog(dlg)
        dlgRetVal = dlg.qGL_RetVal

        If dlg IsNot Nothing Then
            dlg.Dispose()
        End If
        dlg = Nothing

        Return dlgRetVal
    End Function

    <LispFunction("net_frmInput")> _
    Public Function CE_frmInput(ByVal args As ResultBuffer)
        Dim dlg As frmInput
        Dim dlgRetVal As New ResultBuffer

        dlg = New frmInput

        dlg.qGL_Data = args.AsArray

        Application.ShowModalDialog(dlg)
        dlgRetVal = dlg.qGL_RetVal

        If dlg IsNot Nothing Then
            dlg.Dispose()
        End If
        dlg = Nothing

        Return dlgRetVal
    End Function

    <LispFunction("net_frmOpt")> _
    Public Function CE_frmOpt(ByVal args As ResultBuffer)
        Dim dlg As frmOpt
        Dim dlgRetVal As New ResultBuffer

        dlg = New frmOpt
        dlg.qGL_Data = args.AsArray
        Application.ShowModalDialog(dlg)

        ' Get the result value
        dlgRetVal = dlg.qGL_RetVal

        ' Free the dialog
        If dlg IsNot Nothing Then
            dlg.Dispose()
        End If
        dlg = Nothing

        'Return result value
        Return dlgRetVal

    End Function
    <LispFunction("net_frmZfromCL")> _
       Public Function CE_frmZfromCL(ByVal args As ResultBuffer)
        Dim dlg As frmZfromCL
        Dim dlgRetVal As New ResultBuffer

        ' Instantiate the dialog
        dlg = New frmZfromCL

        ' Show the dialog
        Application.ShowModalDialog(dlg)

        ' Get the result value
        dlgRetVal = dlg.qGL_RetVal

        ' Free the dialog
        If dlg IsNot Nothing Then
            dlg.Dispose()
        End If
        dlg = Nothing

        'Return result value
        Return dlgRetVal

    End Function

    <LispFunction("net_frmO3P")> _
    Public Function CE_frmO3P(ByVal args As ResultBuffer)
        Dim dlg As frmO3P
        Dim dlgRetVal As New ResultBuffer
        ' Instantiate the dialog and pass the argument list in
        ' a public member.
        dlg = New frmO3P
        dlg.qGL_Data = args.AsArray
        Try
            ' Show the dialog
            Application.ShowModalDialog(dlg)
            ' Get the result value
            dlgRetVal = dlg.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ' Free the dialog
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
            dlg = Nothing
        End Try
        'Return result value
        Return dlgRetVal

    End Function

    <LispFunction("net_frmSlopeLine")> _
    Public Function CE_frmSlopeLine(ByVal args As ResultBuffer)
        Dim dlg As frmSlopeLine
        Dim dlgRetVal As New ResultBuffer
        ' Instantiate the dialog and pass the argument list in
        ' a public member.
        dlg = New frmSlopeLine
        dlg.qGL_Data = args.AsArray
        Try
            ' Show the dialog
            Application.ShowModalDialog(dlg)
            ' Get the result value
            dlgRetVal = dlg.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ' Free the dialog
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
            dlg = Nothing
        End Try
        'Return result value
        Return dlgRetVal
    End Function
    <LispFunction("net_frm2D3D")> _
    Public Function CE_frm2D3D(ByVal args As ResultBuffer)
        Dim dlg As frm2D3D
        Dim dlgRetVal As New ResultBuffer
        ' Instantiate the dialog and pass the argument list in
        ' a public member.
        dlg = New frm2D3D
        dlg.qGL_Data = args.AsArray
        Try
            ' Show the dialog
            Application.ShowModalDialog(dlg)
            ' Get the result value
            dlgRetVal = dlg.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ' Free the dialog
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
            dlg = Nothing
        End Try
        'Return result value
        Return dlgRetVal
    End Function
    <LispFunction("net_frmCalcArea")> _
    Public Function CE_frmCalcArea(ByVal args As ResultBuffer)
        Dim dlg As frmCalcArea
        Dim dlgRetVal As New ResultBuffer
        ' Instantiate the dialog and pass the argument list in
        ' a public member.
        dlg = New frmCalcArea
        dlg.qGL_Data = args.AsArray
        Try
            ' Show the dialog
            Application.ShowModalDialog(dlg)
            ' Get the result value
            dlgRetVal = dlg.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ' Free the dialog
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
            dlg = Nothing
        End Try
        'Return result value
        Return dlgRetVal
    End Function
    <LispFunction("net_frmAtt")> _
    Public Function CE_frmAtt(ByVal args As ResultBuffer)
        Dim dlg As frmAtt
        Dim dlgRetVal As New ResultBuffer
        ' Instantiate the dialog and pass the argument list in
        ' a public member.
        dlg = New frmAtt
        ' Here qGL_Data is assigned inside the Try, so a Nothing argument list is caught and
        ' reported by the message box. The caller then receives the empty buffer.
        Try
            dlg.qGL_Data = args.AsArray
            ' Show the dialog
            Application.ShowModalDialog(dlg)
            ' Get the result value
            dlgRetVal = dlg.qGL_RetVal
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            ' Free the dialog
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
            dlg = Nothing
        End Try
        'Return result value
        Return dlgRetVal
    End Function


    <LispFunction("NET_ParcelUserData_notworking")> _
Public Function NET_ParcelUserData_notworking(ByVal args As ResultBuffer)

        If args Is Nothing Then
            Return Nothing
        End If

        ' UBound of the argument array is the last index, so 1 means exactly two elements.
        If UBound(args.AsArray, 1) <> 1 Then
            Return Nothing
        End If

        Dim typValue As TypedValue = args.AsArray(0)

        If typValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim p_id As ObjectId = CType(typValue.Value, ObjectId)
        ' The COM document identifies objects by the legacy id pointer, so the ObjectId is
        ' converted to its Int64 form for ObjectIdToObject.
        Dim id As Long = p_id.OldIdPtr.ToInt64()

        Dim civObj As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(id)

        ' TypeOf is False for Nothing as well as for non-parcel objects, so both cases return
        ' Nothing here.
        If Not TypeOf civObj Is AeccParcel Then
            Return Nothing
        End If

        Dim parcel As AeccParcel = civObj
        If parcel Is Nothing Then
            Return Nothing
        End If
        typValue = args.AsArray(1)

        If typValue.Value Is Nothing Then
            Return Nothing
        End If

        Dim propName As String = typValue.Value
        Dim propVal As Object = Nothing

        ' A failed lookup, such as an unknown property name, leaves propVal as Nothing, so the
        ' caller receives nil.
        Try
            propVal = parcel.GetUserDefinedPropertyValue(propName)
        Catch ex As System.Exception
            'keep propVal to nothing
        End Try

        ' The raw COM value object is returned as-is rather than wrapped in a ResultBuffer.
        Return propVal


    End Function

    <LispFunction("NET_ParcelUserData")> _
Public Function NET_ParcelUserData(ByVal args As ResultBuffer) As ResultBuffer

        If args Is Nothing Then
            Return Nothing
        End If

        ' A UBound of 0 means exactly one argument, the parcel id; any other count returns
        ' Nothing.
        If UBound(args.AsArray, 1) <> 0 Then
            Return Nothing
        End If

        Dim typValue As TypedValue = args.AsArray(0)

        If typValue.Value Is Nothing Then
            Return Nothing
        End If
        Dim p_id As ObjectId = CType(typValue.Value, ObjectId)
        Dim id As Long = p_id.OldIdPtr.ToInt64()

        Dim civObj As Object = ceApp.AeccCOMApp.ActiveDocument.ObjectIdToObject(id)

        If Not TypeOf civObj Is AeccParcel Then
            Return Nothing
        End If

        Dim parcel As AeccParcel = civObj
        If parcel Is Nothing Then
            Return Nothing
        End If
        Dim rb As New ResultBuffer
        Dim apiCivDoc As IAeccDatabase = ceApp.AeccCOMApp.ActiveDocument.Database

        Dim actUDPClass As AeccUserDefinedPropertyClassification

        Dim j As Integer = 0
        Dim no As Integer = apiCivDoc.ParcelUserDefinedPropertyClassifications.Count
        ' This writes to the drawing before anything is read: it applies the Unclassified
        ' classification to the parcels of the first site in apply-all mode. Sites(0) requires the
        ' drawing to hold at least one site.
        apiCivDoc.Sites(0).Parcels.Properties.SetUserDefinedPropertyClassification(AeccUDPClassificationApplyWay.aeccUDPClassificationApplyAll, "Unclassified")
        Dim i As Integer
        Dim k As Integer
        Dim myValue As Object

        ' The outer loop walks each parcel property classification and the inner loop each
        ' property within it. For example, classifications holding 3 and 2 properties add 5
        ' name/value pairs, in classification order.
        While j < no
            actUDPClass = apiCivDoc.ParcelUserDefinedPropertyClassifications(j)
            k = actUDPClass.UserDefinedProperties.Count
            i = 0
            myValue = actUDPClass.Name

            While i < k
                Dim propParcel As AeccUserDefinedProperty = actUDPClass.UserDefinedProperties(i)
                ' A property with no value on this parcel is still added, with whatever
                ' GetUserDefinedPropertyValue returns for it.
                myValue = parcel.GetUserDefinedPropertyValue(propParcel.Name)

                ceResultBuffer.AddObjectToResult(rb, propParcel.Name, myValue)
                i += 1
            End While
            j += 1
        End While


        ' Empty when the drawing defines no parcel property classifications.
        Return rb

    End Function
    'end Func NET_ParcelUserData


    ''' <summary>
    ''' Finds the user defined properties (UDP) for the point, which ObjectID is in the arguments,
    ''' and adds them to the result buffer
    ''' </summary>
    ''' <param name="args"></param>
    ''' <returns>Result buffer containing the names of UDPs as strings and the values (int, bool, or double)</returns>
    ''' <remarks></remarks>
    <LispFunction("NET_CogoUserData")> _
    Public Function ReadUDPOfCoGoPoint(ByVal args As ResultBuffer) As ResultBuffer
        ' The ObjectId is read outside the Try, so a missing argument raises straight to the LISP
        ' caller.
        Dim lArgs As List(Of TypedValue) = args.AsArray.ToList
        Dim point As Autodesk.AutoCAD.DatabaseServices.ObjectId = DirectCast(lArgs(0).Value, ObjectId)

        Dim result As New ResultBuffer

        'get the point
        Try
            Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim dbObj As DBObject = trans.GetObject(point, OpenMode.ForRead)
                Dim cgPnt As CogoPoint
                ' TryCast yields Nothing when the id is not a COGO point. The first GetUDPValue
                ' call then throws, and the general handler below catches it.
                cgPnt = TryCast(dbObj, CogoPoint)


                ' Each point UDP definition in the active Civil document is dispatched on its
                ' runtime type to the matching typed GetUDPValue overload and result helper.
                ' Definitions of any other type add nothing.
                For Each UDPdefinition In CivilApplication.ActiveDocument.PointUDPs
                    If TypeOf UDPdefinition Is Autodesk.Civil.DatabaseServices.UDPString Then
                        Dim aString As Autodesk.Civil.DatabaseServices.UDPString = Nothing
                        aString = TryCast(UDPdefinition, Autodesk.Civil.DatabaseServices.UDPString)
                        Dim UDPvalueAsString As String = cgPnt.GetUDPValue(aString)
                        ceResultBuffer.AddStringToResult(result, UDPdefinition.Name, UDPvalueAsString)
                    ElseIf TypeOf UDPdefinition Is Autodesk.Civil.DatabaseServices.UDPInteger Then
                        Dim aInteger As Autodesk.Civil.DatabaseServices.UDPInteger = Nothing
                        aInteger = TryCast(UDPdefinition, Autodesk.Civil.DatabaseServices.UDPInteger)
                        Dim UDPvalueAsInteger As Integer = cgPnt.GetUDPValue(aInteger)
                        ceResultBuffer.AddIntegerToResult(result, UDPdefinition.Name, UDPvalueAsInteger)
                    ElseIf TypeOf UDPdefinition Is Autodesk.Civil.DatabaseServices.UDPBoolean Then
                        Dim aBoolean As Autodesk.Civil.DatabaseServices.UDPBoolean = Nothing
                        aBoolean = TryCast(UDPdefinition, Autodesk.Civil.DatabaseServices.UDPBoolean)
                        Dim UDPvalueAsBoolean As Boolean = cgPnt.GetUDPValue(aBoolean)
                        ceResultBuffer.AddBooleanToResult(result, UDPdefinition.Name, UDPvalueAsBoolean)
                    ElseIf TypeOf UDPdefinition Is Autodesk.Civil.DatabaseServices.UDPDouble Then
                        Dim aDouble As Autodesk.Civil.DatabaseServices.UDPDouble = Nothing
                        aDouble = TryCast(UDPdefinition, Autodesk.Civil.DatabaseServices.UDPDouble)
                        Dim UDPvalueAsDouble As Double = cgPnt.GetUDPValue(aDouble)
                        ceResultBuffer.AddDoubleToResult(result, UDPdefinition.Name, UDPvalueAsDouble)
                    End If

                Next
                ' Commit only ends the read-only transaction here; no object was opened for write.
                trans.Commit()
            End Using
        Catch ex As InvalidOperationException
            ' A message box reports the failure, and the pairs added before the exception stay in
            ' the result.
            MessageBox.Show("Probably, this point does not have the MM1 property set")
        Catch ex As System.Exception
            MessageBox.Show("Exception in ReadUDPOfCoGoPoint():" & vbCrLf & ex.Message)
        End Try

        ' On success the result holds one name/value pair per string, integer, boolean or double
        ' UDP definition. After an error it is partial or empty.
        Return result
    End Function

    ''' <summary>
    ''' Only a test function
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("GetHatches")> _
    Public Sub test3()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' AllPatterns is an observable sequence, so pattern names are delivered only to a
        ' subscriber.
        Dim hats As IObservable(Of String) = Autodesk.AutoCAD.Windows.Data.HatchPatterns.Instance.AllPatterns

    End Sub

    ''' <summary>
    ''' Only a test function
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("qaa")> _
    Public Sub test1()
        Dim aLst As ArrayList
        ' Prompts for the base point whose position along the alignment is measured below.
        Dim basePnt As Point3d = qM_AutoCADcommands.solleRen_GetPoint("Third")

        ' Judging by the casts that follow, item 0 is the picked alignment object and item 1 the
        ' picked point on it.
        aLst = qM_PickAndConvert.solleRen_ObjOnScrAdnPoint("AECC_ALIGNMENT", " station on highlighted Alignment: ")
        Dim alInt As DBObject = aLst.Item(0)
        Dim theStation As Point3d = aLst.Item(1)

        ' AcadObject gives the COM wrapper, which the geometry helper needs instead of the .NET
        ' entity.
        Dim als As AeccAlignment = CType(alInt.AcadObject, AeccAlignment)

        ' Measures the length along the alignment from its start to the base point, passing
        ' 0.00001 as the tolerance.
        Dim theLength1 As Double = qM_GeomUtility.solleRen_GetAlignmentLengthFrom0toPT(als, basePnt, 0.00001)

        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbCrLf & theLength1.ToString)
        ' Refreshes the display so the command-line message and any highlighting are shown at
        ' once.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
    End Sub

End Class
