' Exposes development helpers that AutoLISP code can call as functions, with results passed back
' through result buffers. Two functions forward reactor settings or a reactor search string to
' ReactorTracker and return the string "Success" or an error message. A third draws a temporary
' vector in the active editor, and a fourth returns the names of the drawing's Civil 3D surfaces.
' A small list-item class pairs an ObjectId with a display name.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports CivSurface = Autodesk.Civil.DatabaseServices.Surface

Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class CivilEssentialsEntryPoint

#Region "Development"

    ''' <summary>
    ''' Type code for a string entry in a result buffer, used for every string these functions
    ''' return to LISP.
    ''' </summary>
    Public Const RTSTR As Integer = 5005

    ''' <summary>
    ''' Expects a flat argument list of name and status pairs, for example ("a" T "b" nil), and
    ''' hands them to ReactorTracker in the same order.
    ''' </summary>
    <LispFunction("NET_SetReactorsEnabledStatus")>
    Public Shared Function NET_SetReactorsEnabledStatusCommand(args As ResultBuffer) As ResultBuffer
        Dim typedValueList As List(Of TypedValue) = If(args Is Nothing, New List(Of TypedValue)(), args.AsArray().ToList())
        Dim result As New ResultBuffer()
        Try
            ' Process the input in pairs: reactor "name" followed by boolean status.
            Dim reactorStatusList As New List(Of Tuple(Of String, Boolean))()

            ' Stepping by two up to Count - 2 reads only complete pairs: with 5 arguments, i takes
            ' 0 and 2, and the fifth argument is ignored. Null or empty input yields an empty
            ' list.
            For i = 0 To typedValueList.Count - 2 Step 2
                Dim reactorName As String = typedValueList(i).Value.ToString()
                Dim isEnabled As Boolean = CBool(typedValueList(i + 1).Value)

                reactorStatusList.Add(New Tuple(Of String, Boolean)(reactorName, isEnabled))
            Next

            ' Call the ReactorTracker to apply the new values.
            ReactorTracker.SetReactorStatus(reactorStatusList)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions become an "Error:" string; any other exception
            ' propagates to the caller.
            result.Add(New TypedValue(RTSTR, "Error: " & ex.Message))
            Return result
        End Try
        result.Add(New TypedValue(RTSTR, "Success"))
        Return result
    End Function

    ''' <summary>
    ''' Passes an optional first argument as a search string, or an empty string when no argument is
    ''' given.
    ''' </summary>
    <LispFunction("NET_ShowReactors")>
    Public Shared Function NET_ShowReactorsCommand(args As ResultBuffer) As ResultBuffer
        Dim result As New ResultBuffer()

        Try
            ' Get the reactor search string from the first argument, if provided.
            Dim reactorName As String = ""
            If args IsNot Nothing Then
                Dim typedValues As List(Of TypedValue) = args.AsArray().ToList()
                If typedValues.Count > 0 Then
                    reactorName = CStr(typedValues(0).Value)
                End If
            End If

            ' Call the ReactorTracker to change the reactors based on the input.
            ReactorTracker.ChangeReactors(reactorName)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            result.Add(New TypedValue(RTSTR, "Error: " & ex.Message))
            Return result
        End Try

        result.Add(New TypedValue(RTSTR, "Success"))
        Return result
    End Function

    <LispFunction("NET_GRDraw")>
    Public Shared Function NET_GRDraw(args As ResultBuffer) As ResultBuffer
        Try
            ' Any failure here, including missing or wrongly typed arguments, is caught and the
            ' function returns nil.
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim _typedValueList = args.AsArray().ToList()

            Dim pt As Point3d = CType(_typedValueList(0).Value, Point3d)
            Dim vect As Point3d = CType(_typedValueList(1).Value, Point3d)

            ' Draws temporary on-screen graphics between the two points in color index 1, not
            ' highlighted; nothing is added to the database.
            ed.DrawVector(pt, vect,
                          1, False)

            ed.UpdateScreen()

        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns one string entry per surface ID reported by the active Civil document.
    ''' </summary>
    <LispFunction("net_surftest")>
    Public Shared Function net_surftest(args As ResultBuffer) As ResultBuffer
        Dim rb As New ResultBuffer()

        ' Get the current database and editor objects
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

        ' The transaction lets each ObjectId.GetObject call open its surface for reading.
        Using tr As Transaction = db.TransactionManager.StartTransaction

            Dim civilDoc As CivilDocument = CivilApplication.ActiveDocument

            Dim hider = civilDoc.GetHideSurfaceStyle

            For Each sr As ObjectId In civilDoc.GetSurfaceIds

                Dim civSurf As CivSurface = TryCast(sr.GetObject(OpenMode.ForRead), CivSurface)

                rb.Add(New TypedValue(RTSTR, civSurf.Name))

            Next ' surface

            tr.Commit()

        End Using ' trans

        Return rb

    End Function

#End Region

End Class

''' <summary>
''' Holds an ObjectId with a name, and ToString returns the name, so list controls display that
''' name.
''' </summary>
Public Class AcadListItem

    Public Property ObjId() As ObjectId

    Public Property Name() As String

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
