' Keeps, for each drawing object handle, a list of relationship keys stored through
' Util.Read_From_Dictionary and Util.Write_To_Dictionary, and moves or removes keys as links
' change. Adding a key to a handle also attaches an ObjectClosed handler, at most once per handle
' as tracked in Global_Relationship.dbClosedEvent. The module also holds an indent builder and a
' relative-tolerance comparison.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core


Module Relationship_Global_Functions
	''' <summary>
	''' Zero or a negative count gives an empty string.
	''' </summary>
	Public Function Spaces(ByVal i As Integer) As String
		Dim z As Integer

		Spaces = ""
		For z = 1 To i
			Spaces = Spaces & " "
		Next

	End Function

	''' <summary>
	''' Does nothing when neither handle nor key changed. Example: same handle, key K1 to K2, stored
	''' list [K1,K3]. The remove step writes [K3] and reuses it; K2 is then appended and [K3,K2] is
	''' written.
	''' </summary>
	Public Sub WriteListOfAttachedRelationships(ceDatabase As String, OldHandle As String, NewHandle As String, OldRelKey As String, NewRelKey As String)

		Dim oldDictionaryBuffer As ResultBuffer
		Dim newDictionaryBuffer As ResultBuffer
		Dim TempResultBuffer As ResultBuffer

		If (OldHandle <> NewHandle) Or (OldRelKey <> NewRelKey) Then

			'remove key from old handle list
			If OldHandle Is Nothing = False Then
				If OldHandle <> "" Then

					oldDictionaryBuffer = Util.Read_From_Dictionary(ceDatabase, OldHandle)
					If oldDictionaryBuffer IsNot Nothing Then
						Dim b2dth As ResultBuffer = New ResultBuffer()


						' Every entry equal to OldRelKey is dropped, not only the first.
						For i As Integer = LBound(oldDictionaryBuffer.AsArray) To UBound(oldDictionaryBuffer.AsArray)
							If oldDictionaryBuffer.AsArray(i).Value <> OldRelKey Then
								b2dth.Add(New TypedValue(oldDictionaryBuffer.AsArray(i).TypeCode, oldDictionaryBuffer.AsArray(i).Value))

							End If
						Next

						' The filtered list is always written. When the handle is the same, the
						' filtered list is reused by the add step below.
						Util.Write_To_Dictionary(ceDatabase, OldHandle, b2dth)
						If OldHandle <> NewHandle Then
							oldDictionaryBuffer = Nothing
						Else
							oldDictionaryBuffer = b2dth
						End If

					End If
				End If
			End If


			If NewHandle Is Nothing = False Then
				'add key to new handle list
				If NewHandle <> "" Then

					' When the handles differ, the old buffer was cleared above, so the new
					' handle's own list is read. If none exists, an empty buffer is started.
					If oldDictionaryBuffer Is Nothing Then oldDictionaryBuffer = Util.Read_From_Dictionary(ceDatabase, NewHandle)

					Dim HighLeng As Integer
					HighLeng = -1

					If oldDictionaryBuffer Is Nothing Then
						newDictionaryBuffer = New ResultBuffer()
					Else
						newDictionaryBuffer = oldDictionaryBuffer


					End If

					Dim Foundit As Boolean = False
					For i As Integer = newDictionaryBuffer.AsArray.GetLowerBound(0) To newDictionaryBuffer.AsArray.GetUpperBound(0)
						If newDictionaryBuffer.AsArray(i).Value = NewRelKey Then Foundit = True
					Next

					' When the key is already present, nothing is written and no handler is
					' attached.
					If Foundit = False Then

						newDictionaryBuffer.Add(New TypedValue(1, NewRelKey))
						Util.Write_To_Dictionary(ceDatabase, NewHandle, newDictionaryBuffer)

						If Global_Relationship.dbClosedEvent.Contains(NewHandle) = False Then
							AddObjectClosedReactor(NewHandle)
							Global_Relationship.dbClosedEvent.Add(NewHandle)
						End If

					End If
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Finds the object in the active drawing from its hex handle text and subscribes
	''' Global_Relationship.callback_ObjectClosed to its ObjectClosed event. A failure such as an
	''' unknown handle is swallowed, and the handler is then not attached.
	''' </summary>
	Public Sub AddObjectClosedReactor(my_ObjectHandle As String)
		Dim my_handleValue As Int64
		Dim my_Handle As Handle
		Dim my_ObjectId As ObjectId
		Dim my_OpenedObjectTransaction As Transaction = Nothing

		Dim myDWG As ApplicationServices.Document
		Dim myDB As Database
		myDWG = Application.DocumentManager.MdiActiveDocument
		myDB = myDWG.Database
		Dim my_OpenObject As DBObject = Nothing

		Try
			Dim my_Document As ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
			my_OpenedObjectTransaction = my_Document.TransactionManager.StartTransaction

			my_handleValue = Convert.ToInt64(my_ObjectHandle, 16)
			my_Handle = New Handle(my_handleValue)
			my_ObjectId = myDB.GetObjectId(False, my_Handle, 1)
			my_OpenObject = my_OpenedObjectTransaction.GetObject(my_ObjectId, OpenMode.ForRead)

			AddHandler my_OpenObject.ObjectClosed, AddressOf Global_Relationship.callback_ObjectClosed

			my_OpenedObjectTransaction.Commit()

			my_OpenedObjectTransaction.Dispose()
		Catch

			If Not my_OpenedObjectTransaction.IsDisposed Then
				my_OpenedObjectTransaction.Dispose()
			End If

		Finally
			If Not my_OpenedObjectTransaction.IsDisposed() Then
				my_OpenedObjectTransaction.Dispose()
			End If

		End Try

	End Sub
	''' <summary>
	''' When no list is stored under MyHandle, nothing is written.
	''' </summary>
	Public Sub DeleteFromAttachedRelationship(ceDatabase As String, MyHandle As String, Relationshipkey As String)

		Dim dbResultBuffer As ResultBuffer
		Dim ModifiedRelationshipBuffer As ResultBuffer
		Dim RelationshipBuffer As ResultBuffer

		ModifiedRelationshipBuffer = New ResultBuffer()

		dbResultBuffer = Util.Read_From_Dictionary(ceDatabase, MyHandle)

		If Not dbResultBuffer Is Nothing Then
			For i As Integer = 0 To dbResultBuffer.AsArray.GetUpperBound(0)
				If dbResultBuffer.AsArray(i).Value <> Relationshipkey Then
					ModifiedRelationshipBuffer.Add(New TypedValue(dbResultBuffer.AsArray(i).TypeCode, dbResultBuffer.AsArray(i).Value))

				End If
			Next

			Util.Write_To_Dictionary(ceDatabase, MyHandle, ModifiedRelationshipBuffer)
		End If

	End Sub
	''' <summary>
	''' The tolerance is one millionth of the larger magnitude. Example: 1000 and 1000.0005 differ
	''' by 0.0005, within 0.0010000005, so the result is True. For 0 and 1E-9 the tolerance is
	''' 1E-15, so the result is False; two zeros compare equal.
	''' </summary>
	Public Function AlmostEquals(ByVal d1 As Double, ByVal d2 As Double) As Boolean
		' PC-6933: Add tolerance check to compare floating points almost equality

		Dim tolerance As Double
		If Math.Abs(d1) * 0.000001 < Math.Abs(d2) * 0.000001 Then
			tolerance = Math.Abs(d2) * 0.000001
		Else
			tolerance = Math.Abs(d1) * 0.000001
		End If

		AlmostEquals = Math.Abs(d1 - d2) <= tolerance
	End Function

End Module
