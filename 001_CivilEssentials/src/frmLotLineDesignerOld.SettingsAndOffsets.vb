' Moves the form's row values (road centerline, gutter, top of curb, front property, front of
' house, back of house, swale, rear property) between the controls and three other shapes: a
' nested AutoCAD ResultBuffer, an appSettings-style XML file, and a chain of running absolute
' distances. Mdbl, Mstr and MBool convert control text to and from Double and Boolean for all of
' these paths. SaveSettings and ReadSettings depend on SaveSetting and ReadSetting using the same
' literal key strings, so a key changed in one must be changed in the other. ValidateOffsets walks
' the rows outward from the road and turns offsets into absolutes, and RecalcOffsetsfromAbsolutes
' does the reverse. Both methods chain only through rows whose insert box is checked.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Partial Public Class frmLotLineDesignerOld
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a new ResultBuffer on every read. It holds top-level returncode and pointstyle
    ''' entries, then one nested buffer per row in the fixed order clroad, gutter, topofcurb,
    ''' frontproperty, frontofhouse, backofhouse, swale, rearproperty. Numeric entries go through
    ''' Mdbl, so an empty text box is sent as 0.
    ''' </summary>
    Public ReadOnly Property ReturnCode() As ResultBuffer
        Get
            Dim result As ResultBuffer = New ResultBuffer

            ceResultBuffer.AddStringToResult(result, "returncode", _retcode)
            ceResultBuffer.AddStringToResult(result, "pointstyle", clPointStyle.Text)

            Dim clroadrb As ResultBuffer = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(clroadrb, "offset", Mdbl(clroadoffset))
            ceResultBuffer.AddDoubleToResult(clroadrb, "elevation", Mdbl(clroadelevation))
            ' The road row takes its delta and grade from the CLDelta and ClGrade members rather
            ' than from control text, unlike every other row.
            ceResultBuffer.AddDoubleToResult(clroadrb, "delta", CLDelta)
            ceResultBuffer.AddDoubleToResult(clroadrb, "grade", ClGrade)
            ceResultBuffer.AddStringToResult(clroadrb, "description", clroaddescription.Text)
            ceResultBuffer.AddBooleanToResult(clroadrb, "insert", clroadinsert.Checked)
            ceResultBuffer.AddStringToResult(clroadrb, "pointlabelstyle", clroadpointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(clroadrb, "absolute", Mdbl(clroadabsolute))
            ceResultBuffer.AddBooleanToResult(clroadrb, "parallel", clroadparallel.Checked)
            ceResultBuffer.AddBooleanToResult(clroadrb, "perpendicular", clroadperpendicular.Checked)

            ' The handle entry is added only when a handle string is held, so a consumer must
            ' treat "handle" as optional in every nested buffer.
            If clHandle <> "" Then ceResultBuffer.AddStringToResult(clroadrb, "handle", clHandle)
            ceResultBuffer.AddResultBufferToResult(result, "clroad", clroadrb)

            Dim gutterrb As ResultBuffer = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(gutterrb, "offset", Mdbl(gutteroffset))
            ceResultBuffer.AddDoubleToResult(gutterrb, "elevation", Mdbl(gutterelevation))
            ceResultBuffer.AddStringToResult(gutterrb, "description", gutterdescription.Text)
            ceResultBuffer.AddBooleanToResult(gutterrb, "insert", gutterinsert.Checked)
            ceResultBuffer.AddDoubleToResult(gutterrb, "delta", Mdbl(gutterdelta))
            ceResultBuffer.AddDoubleToResult(gutterrb, "grade", Mdbl(guttergrade))
            ceResultBuffer.AddStringToResult(gutterrb, "pointlabelstyle", gutterpointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(gutterrb, "absolute", Mdbl(gutterabsolute))
            ceResultBuffer.AddBooleanToResult(gutterrb, "parallel", gutterparallel.Checked)
            ceResultBuffer.AddBooleanToResult(gutterrb, "perpendicular", gutterperpendicular.Checked)

            If GutterHandle <> "" Then ceResultBuffer.AddStringToResult(gutterrb, "handle", GutterHandle)
            ceResultBuffer.AddResultBufferToResult(result, "gutter", gutterrb)

            Dim tocrb As ResultBuffer = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(tocrb, "offset", Mdbl(topofcurboffset))
            ceResultBuffer.AddDoubleToResult(tocrb, "elevation", Mdbl(topofcurbelevation))
            ceResultBuffer.AddStringToResult(tocrb, "description", topofcurbdescription.Text)
            ceResultBuffer.AddBooleanToResult(tocrb, "insert", topofcurbinsert.Checked)
            ceResultBuffer.AddDoubleToResult(tocrb, "delta", Mdbl(topofcurbdelta))
            ceResultBuffer.AddDoubleToResult(tocrb, "grade", Mdbl(topofcurbgrade))
            ceResultBuffer.AddStringToResult(tocrb, "pointlabelstyle", topofcurbpointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(tocrb, "absolute", Mdbl(topofcurbabsolute))
            ceResultBuffer.AddBooleanToResult(tocrb, "parallel", topofcurbparallel.Checked)
            ceResultBuffer.AddBooleanToResult(tocrb, "perpendicular", topofcurbperpendicular.Checked)

            If TopOfCurbHandle <> "" Then ceResultBuffer.AddStringToResult(tocrb, "handle", TopOfCurbHandle)
            ceResultBuffer.AddResultBufferToResult(result, "topofcurb", tocrb)

            Dim frontpropertyrb As ResultBuffer = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(frontpropertyrb, "offset", Mdbl(frontpropertyoffset))
            ceResultBuffer.AddDoubleToResult(frontpropertyrb, "elevation", Mdbl(frontpropertyelevation))
            ' The front property row takes its description and insert flag from members rather
            ' than controls. It sends an empty point label style and has no parallel or
            ' perpendicular entries.
            ceResultBuffer.AddStringToResult(frontpropertyrb, "description", FrontProeprtyDescription)
            ceResultBuffer.AddBooleanToResult(frontpropertyrb, "insert", FrontPropertyInsert)
            ceResultBuffer.AddDoubleToResult(frontpropertyrb, "delta", Mdbl(frontpropertydelta))
            ceResultBuffer.AddDoubleToResult(frontpropertyrb, "grade", Mdbl(frontpropertygrade))
            ceResultBuffer.AddStringToResult(frontpropertyrb, "pointlabelstyle", "")
            ceResultBuffer.AddDoubleToResult(frontpropertyrb, "absolute", Mdbl(frontpropertyabsolute))

            If FrontPropertyHandle <> "" Then ceResultBuffer.AddStringToResult(frontpropertyrb, "handle", FrontPropertyHandle)
            ceResultBuffer.AddResultBufferToResult(result, "frontproperty", frontpropertyrb)

            Dim foh As ResultBuffer = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(foh, "offset", Mdbl(frontofhouseoffset))
            ceResultBuffer.AddDoubleToResult(foh, "elevation", Mdbl(frontofhouseelevation))
            ceResultBuffer.AddStringToResult(foh, "description", frontofhousedescription.Text)
            ceResultBuffer.AddBooleanToResult(foh, "insert", frontofhouseinsert.Checked)
            ceResultBuffer.AddDoubleToResult(foh, "delta", Mdbl(frontofhousedelta))
            ceResultBuffer.AddDoubleToResult(foh, "grade", Mdbl(frontofhousegrade))
            ceResultBuffer.AddStringToResult(foh, "pointlabelstyle", frontofhousepointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(foh, "absolute", Mdbl(frontofhouseabsolute))
            ceResultBuffer.AddBooleanToResult(foh, "parallel", frontofhouseparallel.Checked)
            ceResultBuffer.AddBooleanToResult(foh, "perpendicular", frontofhouseperpendicular.Checked)

            If FrontofHouseHandle <> "" Then ceResultBuffer.AddStringToResult(foh, "handle", FrontofHouseHandle)
            ceResultBuffer.AddResultBufferToResult(result, "frontofhouse", foh)

            Dim boh As ResultBuffer = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(boh, "offset", Mdbl(backofhouseoffset))
            ceResultBuffer.AddDoubleToResult(boh, "elevation", Mdbl(backofhouseelevation))
            ceResultBuffer.AddStringToResult(boh, "description", backofhousedescription.Text)
            ceResultBuffer.AddBooleanToResult(boh, "insert", backofhouseinsert.Checked)
            ceResultBuffer.AddDoubleToResult(boh, "delta", Mdbl(backofhousedelta))
            ceResultBuffer.AddDoubleToResult(boh, "grade", Mdbl(backofhousegrade))
            ceResultBuffer.AddStringToResult(boh, "pointlabelstyle", backofhousepointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(boh, "absolute", Mdbl(backofhouseabsolute))
            ceResultBuffer.AddBooleanToResult(boh, "parallel", backofhouseparallel.Checked)
            ceResultBuffer.AddBooleanToResult(boh, "perpendicular", backofhouseperpendicular.Checked)

            If BackofHouseHandle <> "" Then ceResultBuffer.AddStringToResult(boh, "handle", BackofHouseHandle)
            ceResultBuffer.AddResultBufferToResult(result, "backofhouse", boh)

            Dim swale As ResultBuffer = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(swale, "offset", Mdbl(swaleoffset))
            ceResultBuffer.AddDoubleToResult(swale, "elevation", Mdbl(swaleelevation))
            ceResultBuffer.AddStringToResult(swale, "description", swaledescription.Text)
            ceResultBuffer.AddBooleanToResult(swale, "insert", swaleinsert.Checked)
            ceResultBuffer.AddDoubleToResult(swale, "delta", Mdbl(swaledelta))
            ceResultBuffer.AddDoubleToResult(swale, "grade", Mdbl(swalegrade))
            ceResultBuffer.AddStringToResult(swale, "pointlabelstyle", swalepointlabelstyle.Text)
            ceResultBuffer.AddDoubleToResult(swale, "absolute", Mdbl(swaleabsolute))
            ceResultBuffer.AddBooleanToResult(swale, "parallel", swaleparallel.Checked)
            ceResultBuffer.AddBooleanToResult(swale, "perpendicular", swaleperpendicular.Checked)

            If SwaleHandle <> "" Then ceResultBuffer.AddStringToResult(swale, "handle", SwaleHandle)
            ceResultBuffer.AddResultBufferToResult(result, "swale", swale)

            Dim rearpropertyRB As ResultBuffer = New ResultBuffer
            ceResultBuffer.AddDoubleToResult(rearpropertyRB, "offset", Mdbl(rearpropertyoffset))
            ceResultBuffer.AddDoubleToResult(rearpropertyRB, "elevation", Mdbl(rearpropertyelevation))
            ceResultBuffer.AddDoubleToResult(rearpropertyRB, "delta", Mdbl(rearpropertydelta))
            ceResultBuffer.AddDoubleToResult(rearpropertyRB, "grade", Mdbl(rearpropertygrade))
            ceResultBuffer.AddStringToResult(rearpropertyRB, "pointlabelstyle", "")
            ceResultBuffer.AddStringToResult(rearpropertyRB, "description", rearpropertydescription.Text)
            ' The rear property row sends "edit" from the elevation-edit box where other rows send
            ' "insert". Like the front property row, it sends an empty point label style and no
            ' parallel or perpendicular flags.
            ceResultBuffer.AddBooleanToResult(rearpropertyRB, "edit", rearpropertyelevationedit.Checked)
            ceResultBuffer.AddDoubleToResult(rearpropertyRB, "absolute", Mdbl(rearpropertyabsolute))

            If RearPropertyHandle <> "" Then ceResultBuffer.AddStringToResult(rearpropertyRB, "handle", RearPropertyHandle)
            ceResultBuffer.AddResultBufferToResult(result, "rearproperty", rearpropertyRB)

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Asks for a target file and, when the user confirms, merges the form's settings into it as
    ''' appSettings add elements; cancelling writes nothing. Elevations, deltas, absolutes, handles
    ''' and the front property offset are not written.
    ''' </summary>
    Public Sub SaveSettings()
        Dim s As New SaveFileDialog
        s.InitialDirectory = ""
        s.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
        s.DefaultExt = ".xml"
        s.FilterIndex = 1
        s.RestoreDirectory = True

        If s.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' A new file first gets a skeleton configuration document, because XmlDocument.Load
            ' needs an existing well-formed file and SaveSetting expects a /configuration root. An
            ' existing file is loaded as it is, so any keys in it that this form doesn't write
            ' survive the save.
            If Not IO.File.Exists(s.FileName) Then
                Dim writer As New System.IO.StreamWriter(System.IO.File.Open(s.FileName, IO.FileMode.Create))
                writer.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                writer.WriteLine("<configuration>")
                writer.WriteLine("  <appSettings>")
                writer.WriteLine("    <!--   User application and configured property settings go here.-->")
                writer.WriteLine("    <!--   Example: <add key=""settingName"" value=""settingValue""/> -->")
                writer.WriteLine("  </appSettings>")
                writer.WriteLine("</configuration>")
                writer.Close()
            End If

            Dim xd As New Xml.XmlDocument
            xd.Load(s.FileName)

            ' Numbers and check states are passed to a String parameter, so they are stored in
            ' their implicit string form, for example "12.5" or "True".
            SaveSetting(xd, "pointlabelstyle", clPointStyle.Text)

            SaveSetting(xd, "clroadoffset", Mdbl(clroadoffset))
            SaveSetting(xd, "clroaddescription", clroaddescription.Text)
            SaveSetting(xd, "clroadinsert", clroadinsert.Checked)
            SaveSetting(xd, "clroadpointstyle", clroadpointlabelstyle.Text)
            SaveSetting(xd, "clroadparallel", clroadparallel.Checked)
            SaveSetting(xd, "clroadperpendicular", clroadperpendicular.Checked)
            ' Each row's grade is keyed by the previous row's name joined to its own. So
            ' guttergrade is stored as "clroadguttergrade", topofcurbgrade as
            ' "guttertopofcurbgrade", and so on through "swalerearproperytgrade". ReadSettings
            ' uses the same spellings, so changing one side stops older files from loading that
            ' value.
            SaveSetting(xd, "clroadguttergrade", Mdbl(guttergrade))

            SaveSetting(xd, "gutteroffset", Mdbl(gutteroffset))
            SaveSetting(xd, "gutterdescription", gutterdescription.Text)
            SaveSetting(xd, "gutterinsert", gutterinsert.Checked)
            SaveSetting(xd, "gutterpointstyle", gutterpointlabelstyle.Text)
            SaveSetting(xd, "gutterparallel", gutterparallel.Checked)
            SaveSetting(xd, "gutterperpendicular", gutterperpendicular.Checked)
            SaveSetting(xd, "guttertopofcurbgrade", Mdbl(topofcurbgrade))

            SaveSetting(xd, "topofcurboffset", Mdbl(topofcurboffset))
            SaveSetting(xd, "topofcurbdescription", topofcurbdescription.Text)
            SaveSetting(xd, "topofcurbinsert", topofcurbinsert.Checked)
            SaveSetting(xd, "topofcurbpointstyle", topofcurbpointlabelstyle.Text)
            SaveSetting(xd, "topofcurbparallel", topofcurbparallel.Checked)
            SaveSetting(xd, "topofcurbperpendicular", topofcurbperpendicular.Checked)
            SaveSetting(xd, "topofcurbfrontpropertygrade", Mdbl(frontpropertygrade))

            SaveSetting(xd, "frontpropertyfrontofhousegrade", Mdbl(frontofhousegrade))

            SaveSetting(xd, "frontofhouseoffset", Mdbl(frontofhouseoffset))
            SaveSetting(xd, "frontofhousedescription", frontofhousedescription.Text)
            SaveSetting(xd, "frontofhouseinsert", frontofhouseinsert.Checked)
            SaveSetting(xd, "frontofhousepointstyle", frontofhousepointlabelstyle.Text)
            SaveSetting(xd, "frontofhouseparallel", frontofhouseparallel.Checked)
            SaveSetting(xd, "frontofhouseperpendicular", frontofhouseperpendicular.Checked)
            SaveSetting(xd, "frontofhousebackofhousegrade", Mdbl(backofhousegrade))

            SaveSetting(xd, "backofhouseoffset", Mdbl(backofhouseoffset))
            SaveSetting(xd, "backofhousedescription", backofhousedescription.Text)
            SaveSetting(xd, "backofhouseinsert", backofhouseinsert.Checked)
            SaveSetting(xd, "backofhousepointstyle", backofhousepointlabelstyle.Text)
            SaveSetting(xd, "backofhouseparallel", backofhouseparallel.Checked)
            SaveSetting(xd, "backofhouseperpendicular", backofhouseperpendicular.Checked)
            SaveSetting(xd, "backofhouseswalegrade", Mdbl(swalegrade))

            SaveSetting(xd, "swaleoffset", Mdbl(swaleoffset))
            SaveSetting(xd, "swaledescription", swaledescription.Text)
            SaveSetting(xd, "swaleinsert", swaleinsert.Checked)
            SaveSetting(xd, "swalepointstyle", swalepointlabelstyle.Text)
            SaveSetting(xd, "swaleparallel", swaleparallel.Checked)
            SaveSetting(xd, "swaleperpendicular", swaleperpendicular.Checked)
            SaveSetting(xd, "swalerearproperytgrade", Mdbl(rearpropertygrade))

            SaveSetting(xd, "rearpropertydescription", rearpropertydescription.Text)
            SaveSetting(xd, "rearpropertyelevationedit", rearpropertyelevationedit.Checked)


            ' Overwrites the chosen file with the merged document, including any keys that were
            ' already present.
            xd.Save(s.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Updates the value of the first add element whose key matches, or appends a new add element
    ''' carrying the key and value. If appSettings is absent it is created under /configuration. Any
    ''' failure there, including a root that isn't configuration, is rethrown as "Could not set
    ''' value" with the original as the inner exception.
    ''' </summary>
    Private Sub SaveSetting(ByVal xd As Xml.XmlDocument, ByVal key As String, ByVal value As String)
        ' The key is spliced between double quotes in the XPath, so a key must not contain a
        ' double quote; every caller here passes a fixed literal.
        Dim node As Xml.XmlElement = xd.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")
        If node IsNot Nothing Then
            ' A matched element is expected to already carry a value attribute, which is
            ' overwritten in place.
            node.Attributes.GetNamedItem("value").Value = value
        Else
            node = xd.CreateElement("add")
            node.SetAttribute("key", key)
            node.SetAttribute("value", value)
            Dim node2 As Xml.XmlNode = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
            If node2 IsNot Nothing Then
                node2.AppendChild(node)
            Else
                Try
                    node2 = xd.DocumentElement.SelectSingleNode("/configuration")
                    node2.AppendChild(xd.CreateElement("appSettings"))
                    node2 = xd.DocumentElement.SelectSingleNode("/configuration/appSettings")
                    node2.AppendChild(node)
                Catch ex As Exception
                    Throw New Exception("Could not set value", ex)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads a chosen settings file and fills the controls from the same keys SaveSettings writes.
    ''' A missing key comes back as Nothing, which leaves a text box empty and, through MBool,
    ''' unchecks a box. Elevations and absolutes are not read.
    ''' </summary>
    Public Sub ReadSettings()


        Dim xd As New Xml.XmlDocument
        Dim d As New OpenFileDialog
        d.InitialDirectory = ""
        d.Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*"
        d.DefaultExt = ".xml"
        d.FilterIndex = 1
        d.RestoreDirectory = True

        If d.ShowDialog() = Windows.Forms.DialogResult.OK Then

            xd.Load(d.FileName)
            ' InProcess is saved and held True for the bulk assignments. Finally restores its
            ' previous value even if a load step throws.
            Dim co As Boolean = InProcess
            InProcess = True
            Try

            clPointStyle.Text = ReadSetting(xd, "pointlabelstyle")

            clroadoffset.Text = ReadSetting(xd, "clroadoffset")
            clroaddescription.Text = ReadSetting(xd, "clroaddescription")
            clroadinsert.Checked = MBool(ReadSetting(xd, "clroadinsert"))
            clroadpointlabelstyle.Text = ReadSetting(xd, "clroadpointstyle")
            clroadparallel.Checked = MBool(ReadSetting(xd, "clroadparallel"))
            clroadperpendicular.Checked = MBool(ReadSetting(xd, "clroadperpendicular"))
            guttergrade.Text = ReadSetting(xd, "clroadguttergrade")


            gutteroffset.Text = ReadSetting(xd, "gutteroffset")
            gutterdescription.Text = ReadSetting(xd, "gutterdescription")
            gutterinsert.Checked = MBool(ReadSetting(xd, "gutterinsert"))
            gutterpointlabelstyle.Text = ReadSetting(xd, "gutterpointstyle")
            gutterparallel.Checked = MBool(ReadSetting(xd, "gutterparallel"))
            gutterperpendicular.Checked = MBool(ReadSetting(xd, "gutterperpendicular"))
            topofcurbgrade.Text = ReadSetting(xd, "guttertopofcurbgrade")

            topofcurboffset.Text = ReadSetting(xd, "topofcurboffset")
            topofcurbdescription.Text = ReadSetting(xd, "topofcurbdescription")
            topofcurbinsert.Checked = MBool(ReadSetting(xd, "topofcurbinsert"))
            topofcurbpointlabelstyle.Text = ReadSetting(xd, "topofcurbpointstyle")
            topofcurbparallel.Checked = MBool(ReadSetting(xd, "topofcurbparallel"))
            topofcurbperpendicular.Checked = MBool(ReadSetting(xd, "topofcurbperpendicular"))
            frontpropertygrade.Text = ReadSetting(xd, "topofcurbfrontpropertygrade")

            frontofhousegrade.Text = ReadSetting(xd, "frontpropertyfrontofhousegrade")

            frontofhouseoffset.Text = ReadSetting(xd, "frontofhouseoffset")
            frontofhousedescription.Text = ReadSetting(xd, "frontofhousedescription")
            frontofhouseinsert.Checked = MBool(ReadSetting(xd, "frontofhouseinsert"))
            frontofhousepointlabelstyle.Text = ReadSetting(xd, "frontofhousepointstyle")
            frontofhouseparallel.Checked = MBool(ReadSetting(xd, "frontofhouseparallel"))
            frontofhouseperpendicular.Checked = MBool(ReadSetting(xd, "frontofhouseperpendicular"))
            backofhousegrade.Text = ReadSetting(xd, "frontofhousebackofhousegrade")

            backofhouseoffset.Text = ReadSetting(xd, "backofhouseoffset")
            backofhousedescription.Text = ReadSetting(xd, "backofhousedescription")
            backofhouseinsert.Checked = ReadSetting(xd, "backofhouseinsert")
            backofhousepointlabelstyle.Text = ReadSetting(xd, "backofhousepointstyle")
            backofhouseparallel.Checked = ReadSetting(xd, "backofhouseparallel")
            backofhouseperpendicular.Checked = ReadSetting(xd, "backofhouseperpendicular")
            swalegrade.Text = ReadSetting(xd, "backofhouseswalegrade")

            swaleoffset.Text = ReadSetting(xd, "swaleoffset")
            swaledescription.Text = ReadSetting(xd, "swaledescription")
            swaleinsert.Checked = MBool(ReadSetting(xd, "swaleinsert"))
            swalepointlabelstyle.Text = ReadSetting(xd, "swalepointstyle")
            swaleparallel.Checked = MBool(ReadSetting(xd, "swaleparallel"))
            swaleperpendicular.Checked = MBool(ReadSetting(xd, "swaleperpendicular"))
            rearpropertygrade.Text = ReadSetting(xd, "swalerearproperytgrade")

            rearpropertydescription.Text = ReadSetting(xd, "rearpropertydescription")
            rearpropertyelevationedit.Checked = MBool(ReadSetting(xd, "rearpropertyelevationedit"))
            Finally
                InProcess = co
            End Try

            ' Runs gutteroffset_Leave once with Nothing arguments, after every field is filled and
            ' InProcess is restored, so it works on the fully loaded values rather than firing
            ' once per assignment.
            gutteroffset_Leave(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Returns the value attribute of the first add element with this key, or Nothing when no
    ''' element has it. The key carries the same double-quote constraint as SaveSetting.
    ''' </summary>
    Public Function ReadSetting(ByVal xd As Xml.XmlDocument, ByVal key As String) As String
        Dim node As Xml.XmlNode = xd.DocumentElement.SelectSingleNode("/configuration/appSettings/add[@key=""" & key & """]")
        If node IsNot Nothing Then
            Return node.Attributes.GetNamedItem("value").Value
        End If
        Return Nothing
    End Function

    Private Sub UpdateDeltaAndGrade()

    End Sub

    ''' <summary>
    ''' Reads Text from a Label or TextBox and converts it to Double by implicit conversion. That
    ''' conversion uses the current culture and throws InvalidCastException for text such as "abc".
    ''' Empty text gives 0, and so does any other control type, because value stays Nothing and
    ''' Nothing compares equal to "".
    ''' </summary>
    Private Function Mdbl(ByVal field As Control) As Double
        Dim value As String
        If TypeOf field Is Label Then value = CType(field, Label).Text
        If TypeOf field Is TextBox Then value = CType(field, TextBox).Text
        If value = "" Then Return 0R
        Return value
    End Function

    ''' <summary>
    ''' Rounds to two decimals, then converts implicitly to String. Math.Round rounds midpoints to
    ''' even by default, so 3.14159 gives "3.14" and 2.125 gives "2.12".
    ''' </summary>
    Private Function Mstr(ByVal field As Double) As String
        Return Math.Round(field, 2)
    End Function

    ''' <summary>
    ''' Only "true" in any letter case gives True, and any other text or Nothing gives False.
    ''' </summary>
    Private Function MBool(ByVal field As String) As Boolean
        If field IsNot Nothing AndAlso field.ToUpper = "TRUE" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds absolutes from offsets across two spans: from the road at 0 up to the front
    ''' property's absolute, then from there up to the rear property's absolute. Each checked row's
    ''' absolute is the running base plus its offset, with the offset cut back so the absolute can't
    ''' pass the span end. The front and rear property rows take whatever distance remains. Example:
    ''' front property absolute 30 and gutter offset 12 give gutter absolute 12; a top-of-curb
    ''' offset of 25 would reach 37, so it becomes 18 with absolute 30, leaving the front property
    ''' an offset of 0.
    ''' </summary>
    Private Sub ValidateOffsets()
        Dim ipholder As Boolean = InProcess
        InProcess = True
        Dim lastoffset As Double = Mdbl(frontpropertyabsolute)
        Dim absolutebase As Double = 0
        Dim thisoffset As Double

        'start with clroad
        clroadoffset.Text = 0
        clroadabsolute.Text = 0

        'now gutterinsert
        If gutterinsert.Checked Then
            thisoffset = Mdbl(gutteroffset)

            ' Only overshooting the span end is clamped. A negative offset passes through and
            ' places the row behind the previous one.
            If (absolutebase + thisoffset) > lastoffset Then
                gutteroffset.Text = Mstr(lastoffset - absolutebase)
            End If

            gutterabsolute.Text = Mstr(absolutebase + Mdbl(gutteroffset))
            ' The running base is re-read from the rounded text, so later rows build on the
            ' two-decimal value shown rather than on the unrounded sum.
            absolutebase = Mdbl(gutterabsolute)
        End If

        'now top of curb
        If topofcurbinsert.Checked Then
            thisoffset = Mdbl(topofcurboffset)

            If (absolutebase + thisoffset) > lastoffset Then
                topofcurboffset.Text = Mstr(lastoffset - absolutebase)
            End If

            topofcurbabsolute.Text = Mstr(absolutebase + Mdbl(topofcurboffset))
            absolutebase = Mdbl(topofcurbabsolute)
        End If

        'front property is always inserted

        frontpropertyoffset.Text = Mstr(lastoffset - absolutebase)
        absolutebase = lastoffset

        ' The limit switches to the rear property's absolute for the house and swale rows.
        ' Continuing the example: rear absolute 100 and front-of-house offset 20 give absolute 50;
        ' a swale offset of 60 would reach 110, so it becomes 50 with absolute 100, and the rear
        ' property offset is 0.
        lastoffset = Mdbl(rearpropertyabsolute)

        If frontofhouseinsert.Checked Then
            thisoffset = Mdbl(frontofhouseoffset)

            If (absolutebase + thisoffset) > lastoffset Then
                frontofhouseoffset.Text = Mstr(lastoffset - absolutebase)
            End If

            frontofhouseabsolute.Text = Mstr(absolutebase + Mdbl(frontofhouseoffset))
            absolutebase = Mdbl(frontofhouseabsolute)
        End If

        'do back of house
        If backofhouseinsert.Checked Then
            thisoffset = Mdbl(backofhouseoffset)

            If (absolutebase + thisoffset) > lastoffset Then
                backofhouseoffset.Text = Mstr(lastoffset - absolutebase)
            End If

            backofhouseabsolute.Text = Mstr(absolutebase + Mdbl(backofhouseoffset))
            absolutebase = Mdbl(backofhouseabsolute)
        End If

        'do swale
        If swaleinsert.Checked Then
            thisoffset = Mdbl(swaleoffset)

            If (absolutebase + thisoffset) > lastoffset Then
                swaleoffset.Text = Mstr(lastoffset - absolutebase)
            End If

            swaleabsolute.Text = Mstr(absolutebase + Mdbl(swaleoffset))
            absolutebase = Mdbl(swaleabsolute)
        End If

        'rear property
        rearpropertyoffset.Text = Mstr(lastoffset - absolutebase)
        absolutebase = lastoffset

        ' InProcess returns to whatever it was before the call, so nesting inside ReadSettings'
        ' own hold keeps it True.
        InProcess = ipholder
    End Sub

    ''' <summary>
    ''' Works in the opposite direction from ValidateOffsets. It takes every checked row's absolute
    ''' as given and sets its offset to the distance from the previous checked row's absolute,
    ''' starting at the road's absolute. The front and rear property rows always take part. Nothing
    ''' is clamped and InProcess is not touched. Example: road 0, gutter 12, top of curb unchecked,
    ''' front property 30 gives a gutter offset of 12 and a front property offset of 18.
    ''' </summary>
    Private Sub RecalcOffsetsfromAbsolutes()
        Dim absolutebase As Double = Mdbl(clroadabsolute)
        Dim thisoffset As Double

        'now gutterinsert
        If gutterinsert.Checked Then
            Dim thisabsolute As Double = Mdbl(gutterabsolute)
            ' If the absolutes do not increase outward, the offset comes out negative, for example
            ' a gutter at 12 after a road at 15 gives -3.
            thisoffset = thisabsolute - absolutebase
            gutteroffset.Text = Mstr(thisoffset)
            absolutebase = thisabsolute
        End If

        'now top of curb
        If topofcurbinsert.Checked Then
            Dim thisabsolute As Double = Mdbl(topofcurbabsolute)
            thisoffset = thisabsolute - absolutebase
            topofcurboffset.Text = Mstr(thisoffset)
            absolutebase = thisabsolute
        End If

        'front property always present
        Dim tfa As Double = Mdbl(frontpropertyabsolute)
        thisoffset = tfa - absolutebase
        frontpropertyoffset.Text = Mstr(thisoffset)
        absolutebase = tfa

        'front of house
        If frontofhouseinsert.Checked Then
            Dim thisabsolute As Double = Mdbl(frontofhouseabsolute)
            thisoffset = thisabsolute - absolutebase
            frontofhouseoffset.Text = Mstr(thisoffset)
            absolutebase = thisabsolute
        End If

        'back of house
        If backofhouseinsert.Checked Then
            Dim thisabsolute As Double = Mdbl(backofhouseabsolute)
            thisoffset = thisabsolute - absolutebase
            backofhouseoffset.Text = Mstr(thisoffset)
            absolutebase = thisabsolute
        End If

        'swale
        If swaleinsert.Checked Then
            Dim thisabsolute As Double = Mdbl(swaleabsolute)
            thisoffset = thisabsolute - absolutebase
            swaleoffset.Text = Mstr(thisoffset)
            absolutebase = thisabsolute
        End If

        'rear property
        Dim trpa As Double = Mdbl(rearpropertyabsolute)
        thisoffset = trpa - absolutebase
        rearpropertyoffset.Text = Mstr(thisoffset)
        absolutebase = trpa
    End Sub

End Class
