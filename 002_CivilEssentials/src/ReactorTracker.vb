' Keeps one shared, lazily loaded set of reactor settings backed by an XML file, found on the
' AutoCAD search path or else placed beside the running assembly. Each public method first calls
' CheckXMLFileAge. That call loads the settings on first use and rereads the file whenever its
' write time is newer than the stamp in ReactorInfo.LastModified, so edits saved by another
' session are picked up. Changes go to the in-memory classifications and are then written back
' whole.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization

Public NotInheritable Class ReactorTracker
    Public Shared Property XMLInformationFileLocation As String
    Public Const XMLFileName As String = "ReactorTracker.xml"
    Public Shared Property ReactorInfo As ReactorInformation
    ''' <summary>
    ''' Set only after the file is found and read or created; while it is false, each call retries
    ''' the whole load.
    ''' </summary>
    Public Shared Property IsLoaded As Boolean

    Private Shared Sub LoadReactorTracker()
        If IsLoaded Then
            Return
        End If

        Try
            Dim db As Database = HostApplicationServices.WorkingDatabase

            Try
                ' FindFile throws when the file is not on the search path, so the fallback
                ' location is the folder of this assembly.
                XMLInformationFileLocation = HostApplicationServices.Current.FindFile(XMLFileName, db, Nothing)
            Catch ex As Exception
                Dim defaultPath As String = GetDefaultPath()
                XMLInformationFileLocation = Path.Combine(defaultPath, XMLFileName)
            End Try

            If File.Exists(XMLInformationFileLocation) Then
                ReadXMLFile()
            Else
                ReactorInfo = New ReactorInformation()
                ' Defaults (Version 1, no classifications) are written first so that the new
                ' file's write time can be read back as the stamp.
                WriteXMLFile()
                ReactorInfo.LastModified = File.GetLastWriteTime(XMLInformationFileLocation)
            End If

            IsLoaded = True
        Catch ex As Exception
            DebugProc.ddebug(1, "LoadReactorTracker" & ex.Message)
            ' Until a load succeeds, defaults stand in, stamped with the file's write time so the
            ' age check does not reread the file it just failed to read.
            If ReactorInfo Is Nothing Then
                ReactorInfo = New ReactorInformation()
                ReactorInfo.LastModified = File.GetLastWriteTime(XMLInformationFileLocation)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Replaces ReactorInfo with a new object, so lists or entries handed out earlier still point
    ''' at the old data after a reread.
    ''' </summary>
    Private Shared Sub ReadXMLFile()
        Dim serializer As New XmlSerializer(GetType(ReactorInformation))

        Using sr As StreamReader = New StreamReader(XMLInformationFileLocation)
            ReactorInfo = CType(serializer.Deserialize(sr), ReactorInformation)
            ReactorInfo.LastModified = File.GetLastWriteTime(XMLInformationFileLocation)
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites the file without updating LastModified, so the next age check sees a newer write
    ''' time and rereads this output.
    ''' </summary>
    Private Shared Sub WriteXMLFile()
        Dim Serializer As XmlSerializer = New XmlSerializer(GetType(ReactorInformation))

        Using sw As StreamWriter = New StreamWriter(XMLInformationFileLocation)
            Serializer.Serialize(sw, ReactorInfo)
        End Using
    End Sub

    Private Shared Function GetDefaultPath() As String
        Dim name As AssemblyName = Assembly.GetExecutingAssembly().GetName()
        ' CodeBase is a file URI; LocalPath turns it into a plain path before its directory is
        ' taken.
        Dim codeBasePath As String = New Uri(name.CodeBase).LocalPath
        Return Path.GetDirectoryName(codeBasePath)
    End Function

    ''' <summary>
    ''' A Nothing isEnabled leaves existing flags unchanged and makes a new entry enabled. Every
    ''' entry with the name is updated, duplicates included.
    ''' </summary>
    Public Shared Function TryAddReactorClassification(className As String, description As String, isEnabled As Boolean?) As Boolean
        CheckXMLFileAge()

        Try
            Dim classes As List(Of ReactorClassification) = ReactorInfo.TryGetClassifications(className)

            If classes.Any Then
                'Already exists. Update the information

                For Each entry As ReactorClassification In classes
                    If entry.Description <> description Then
                        entry.Description = description
                    End If

                    If isEnabled IsNot Nothing Then
                        entry.IsEnabled = isEnabled.Value
                    End If
                Next

                WriteXMLFile()
                Return True
            Else
                'Create a new entry and add it
                Dim newInfo As New ReactorClassification With {
                    .Name = className,
                    .Description = description,
                    .IsEnabled = If(isEnabled, True)
                }
                ReactorInfo.Classifications.Add(newInfo)

                WriteXMLFile()
                Return True
            End If
        Catch ex As Exception
            ' Errors go to the active document's command line, and the caller gets False.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & "TryAddReactorClassification Error: " & ex.Message)
            Return False
        End Try
    End Function

    Public Shared Function TryGetReactorClassifications(ByRef reactors As List(Of ReactorClassification)) As Boolean
        Try
            CheckXMLFileAge()

            ' Hands back the live list, not a copy, so a caller's edits change ReactorInfo and are
            ' saved by the next write.
            reactors = ReactorInfo.Classifications

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An unknown name is added, enabled with an empty description, and saved, so this lookup also
    ''' registers the name and only an exception gives False.
    ''' </summary>
    Public Shared Function TryGetReactorClassification(className As String, ByRef reactor As ReactorClassification) As Boolean
        ' See if we can get a classifications.
        Try
            CheckXMLFileAge()

            'If found, great. We are done.
            If ReactorInfo.TryGetClassification(className, reactor) Then
                Return True
            Else
                'If not then create a new reactor classification for it.
                Dim newInfo As New ReactorClassification With {
                    .Name = className,
                    .Description = "",
                    .IsEnabled = True
                }
                ReactorInfo.Classifications.Add(newInfo)

                WriteXMLFile()

                reactor = newInfo
                Return True
            End If
        Catch ex As Exception

            Return False
        End Try


    End Function

    Public Shared Sub CheckXMLFileAge()
        LoadReactorTracker()
        'Make sure we have the latest information.
        Dim lastModified As Date = File.GetLastWriteTime(XMLInformationFileLocation)

        ' Example: stamp 10:00 and file written at 10:05 by another session means a reread; equal
        ' times do not trigger one.
        If lastModified > ReactorInfo.LastModified Then
            ReadXMLFile()
        End If
    End Sub

    ''' <summary>
    ''' Each pair is (class name, enabled flag); missing names are added, and the file is written
    ''' once after the loop.
    ''' </summary>
    Public Shared Sub SetReactorStatus(infoToChange As List(Of Tuple(Of String, Boolean)))
        CheckXMLFileAge()

        For Each pair As Tuple(Of String, Boolean) In infoToChange
            Dim targetClass As ReactorClassification = Nothing
            If ReactorInfo.TryGetClassification(pair.Item1, targetClass) Then
                targetClass.IsEnabled = pair.Item2
            Else
                Dim newInfo As New ReactorClassification With {
                    .Name = pair.Item1,
                    .Description = "",
                    .IsEnabled = pair.Item2
                }
                ReactorInfo.Classifications.Add(newInfo)
            End If
        Next

        WriteXMLFile()

    End Sub

    Public Shared Sub ChangeReactors(helpTopic As String)
        CheckXMLFileAge()

        ' The form receives the shared ReactorInfo object itself, and the file is written only
        ' when the dialog returns true and its result is OK.
        Dim frm As ReactorTrackerForm = New ReactorTrackerForm(helpTopic, ReactorInfo)
        If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm) Then
            If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                WriteXMLFile()
            End If
        End If

    End Sub

End Class
