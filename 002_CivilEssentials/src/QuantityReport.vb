' Stamps a Civil 3D earthwork quantity XML, left in the temp folder, with a CustomInfo block. The
' block holds the user, time, date, data shortcut project id and name, and the current working
' folder and data shortcut details. It then saves the file and opens it in a browser.
' GetCurrentWorkingFolder gets those folder details by deserializing ShortcutFolders.xml into
' WorkingFolders and filling its ByRef arguments, which RunCommand passes in as Nothing.
Imports System.IO
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Runtime
Imports System.Xml.Linq
Public Class QuantityReport

    Public Shared Sub RunCommand()
        Dim strCustomInfoTempFile As String = Path.GetTempPath & "QuantityReportTemp.xml"
        If File.Exists(strCustomInfoTempFile) Then
            Dim xDoc As XDocument = XDocument.Load(strCustomInfoTempFile)
            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim newUserInfoData As New XElement("CustomInfo")
            newUserInfoData.Add(New XElement("UserName", Environment.UserName))
            newUserInfoData.Add(New XElement("Time", Date.Now.ToShortTimeString))
            newUserInfoData.Add(New XElement("Date", Date.Now.ToShortDateString))

            'The shortcut name is the project id without its last 37 characters
            newUserInfoData.Add(New XElement("DataShortcutProjectId", civDoc.Settings.AssociateShortcutProjectId))
            ' For example, a 45-character id becomes Remove(8), keeping its first 8 characters; an
            ' id of 37 or fewer characters gets an empty name, so Remove never receives a negative
            ' index.
            If civDoc.Settings.AssociateShortcutProjectId.Length > 37 Then
                Dim shortcutName As String = civDoc.Settings.AssociateShortcutProjectId _
                    .Remove(civDoc.Settings.AssociateShortcutProjectId.Length - 37)
                newUserInfoData.Add(New XElement("DataShortcutName", shortcutName))
            Else
                newUserInfoData.Add(New XElement("DataShortcutName", ""))
            End If

            ' These stay Nothing when the lookup fails or finds no current entry, and the matching
            ' XElements are then written with no content.
            Dim workingFolderPath As String = Nothing
            Dim shortcutDesc As String = Nothing
            Dim shortcutPath As String = Nothing
            Dim shortcutUuid As String = Nothing

            GetCurrentWorkingFolder(workingFolderPath, shortcutDesc, shortcutPath, shortcutUuid)

            newUserInfoData.Add(New XElement("WorkingFolderPath", workingFolderPath))
            newUserInfoData.Add(New XElement("DataShortcutPath", shortcutPath))
            newUserInfoData.Add(New XElement("DataShortcutDescription", shortcutDesc))
            newUserInfoData.Add(New XElement("DataShortcutUuid", shortcutUuid))

            ' The file must have AeccEarthworkXML as its root element; otherwise rootTag is
            ' Nothing and the later Add throws.
            Dim rootTag As XElement = xDoc.Element("AeccEarthworkXML")
            'Remove any existing "Custom Info" tags
            Dim existingUserInfos As List(Of XElement) = xDoc.Descendants("CustomInfo").ToList
            ' ToList has already taken a snapshot of the matches, so removing them here does not
            ' disturb a live Descendants enumeration.
            For Each existingUserInfo As XElement In existingUserInfos
                existingUserInfo.Remove()
            Next


            'Add our new element to the quantity estimation XML
            rootTag.Add(newUserInfoData)

            'Save the XML
            xDoc.Save(strCustomInfoTempFile)

            'Open the XML
            Process.Start("iexplore.exe", strCustomInfoTempFile)
        Else
            MsgBox("QuantityReportTemp Not Found")
        End If
    End Sub

    Public Shared Sub GetCurrentWorkingFolder(ByRef wfPath As String, ByRef dsDesc As String, ByRef dsPath As String, ByRef dsUuid As String)

        Dim installInfoXmlFilePath As String
        Dim shortcutFolderXmlFilePath As String

        ' Any exception, such as an unreadable or missing file or a failed deserialization, is
        ' swallowed and leaves the ByRef outputs as they came in.
        Try

            'Get the working folder information off the xml
            shortcutFolderXmlFilePath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Autodesk\C3D " & installInfoXmlFilePath & "\enu\Project Management\ShortcutFolders.xml"
            Dim xSerializer As New System.Xml.Serialization.XmlSerializer(GetType(WorkingFolders))
            Using rdr As StreamReader = New StreamReader(shortcutFolderXmlFilePath)
                Dim workingFoldersList As WorkingFolders = TryCast(xSerializer.Deserialize(rdr), WorkingFolders)
                ' Only working folders whose Current is the string "-1" qualify, and the first one
                ' wins; with none, every output keeps its incoming value.
                Dim query As List(Of WorkingFolder) = workingFoldersList.WorkingFolder.Where(Function(wf) wf.Current = "-1").Select(Function(wf) wf).ToList
                If query.Count > 0 Then

                    wfPath = query(0).Path

                    'Get the shortcut information off the xml

                    Dim query2 As List(Of ShortcutFolder) = query(0).ShortcutFolder.Where(Function(ds) ds.Current = "-1").Select(Function(ds) ds).ToList
                    ' The shortcut folder is chosen the same way, but only inside the selected
                    ' working folder, so wfPath can be set while the three shortcut outputs stay
                    ' unset.
                    If query2.Count > 0 Then
                        dsDesc = query2(0).Desc
                        dsPath = query2(0).Path
                        dsUuid = query2(0).Uuid

                    End If

                End If

            End Using


        Catch ex As Exception

        End Try

    End Sub


End Class
