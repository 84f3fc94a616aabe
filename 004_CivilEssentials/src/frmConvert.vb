' Builds point description keys and point styles in the active drawing from a table of codes, read
' either from an MDB database through OLE DB or from a comma-separated text file. The convert
' button picks the reader by the import-method combo index. Each reader derives a key-set name
' from the file name and makes sure that set exists. It can first define every drawing in the
' symbols folder as a block, then for each record creates missing layers, a point style and a
' description key, loading any named symbol as a block through LoadDrawing. Form options persist
' between sessions through SaveSettings and ReadSettings, and Option Compare Text makes every =
' and <> string test here case-insensitive, including the KCODE column check and block-name
' matching.
Option Compare Text
Imports System.IO
Imports Autodesk.AECC.Interop.UiLand
Imports Autodesk.AECC.Interop.Land
Imports System.Data.OleDb
Public Class frmConvert
    ''' <summary>
    ''' Form-level fields; both record readers declare locals with the same names, which hide these
    ''' fields inside those methods.
    ''' </summary>
    Dim oAcadLayers As Autodesk.AutoCAD.Interop.Common.AcadLayers
    Dim oAeccPointStyles As Autodesk.AECC.Interop.Land.IAeccPointStyles
    Dim oAeccPointDescriptionKeySets As Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets
    Dim oAeccPointDescriptionKeySet As Autodesk.AECC.Interop.Land.AeccPointDescriptionKeySet

#Region "Private Methods"
    ''' <summary>
    ''' Reads the desckeys table of the MDB file at DatabaseFileName and turns each row into layers,
    ''' a point style and a description key, looking for symbol drawings under DefaultPath. Both
    ''' paths are checked before any database work, and settings are saved only when the loop ends
    ''' without an exception.
    ''' </summary>
    Private Sub GetRecordsFromDB(ByVal DefaultPath As String, ByVal DatabaseFileName As String)
        Dim ldddoc As AeccDocument
        Dim oAeccPointDescriptionKeySets As Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets
        Dim oAeccPointStyles As Autodesk.AECC.Interop.Land.IAeccPointStyles
        Dim oAeccPointStyle As Autodesk.AECC.Interop.Land.IAeccPointStyle
        Dim oAeccPointDescriptionKeySet As AeccPointDescriptionKeySet
        Dim oAeccPointDescriptionKey As AeccPointDescriptionKey
        Dim oAcadLayers As Autodesk.AutoCAD.Interop.Common.AcadLayers

        ldddoc = ceApp.AeccCOMApp.ActiveDocument
        oAeccPointDescriptionKeySets = ldddoc.PointDescriptionKeySets
        oAeccPointStyles = ldddoc.PointStyles
        Me.txtMessages.Text = ""
        oAcadLayers = ceApp.AcadCOMApp.ActiveDocument.Layers

        Dim FileP As String
        ' The set name is the file name minus its last extension, found by reversing the name and
        ' locating the first dot. Example: keys.mdb reverses to bdm.syek, the dot is at 4, i = 8 -
        ' 4 = 4, giving keys; a.b.mdb gives a.b. A name with no dot gives i equal to the full
        ' length, so the whole name is kept.
        FileP = System.IO.Path.GetFileName(DatabaseFileName)
        FileP = StrReverse(FileP)
        Dim i As Integer
        i = InStr(1, FileP, ".", CompareMethod.Text)
        i = Len(FileP) - i
        Dim SetName As String
        SetName = StrReverse(FileP)
        If i > 0 Then
            SetName = SetName.Substring(0, i)
        End If

        If Not File.Exists(DatabaseFileName) Then
            MsgBox("The database file you specified does not exist", vbOKOnly)
            Exit Sub
        End If


        If Not IO.Directory.Exists(DefaultPath) Then
            MsgBox("The Symbols folder you specified does not exist", vbOKOnly)
            Exit Sub
        End If

        Dim tKey As String
        Dim tFormat As String
        Dim tMarkerLayer As String
        Dim tLabelLayer As String
        Dim tSymbolLayer As String
        Dim tSymbol As String
        Dim iRecordCount As Integer
        ' Item throws when no set has this name, so the catch creates it; running again on the
        ' same file reuses and updates that set.
        Try
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Item(SetName)
        Catch ex As Exception
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Add(SetName)
        End Try
        ' Defining every folder drawing as a block first means the later per-row LoadDrawing calls
        ' find the block already present and skip insertion.
        If Me.chkAutomaticallyImport.Checked = True Then
            LoadDrawingsInADirectory(DefaultPath)
        End If

        Dim cn As System.Data.OleDb.OleDbConnection
        Dim sCon As String
        Dim cm As System.Data.OleDb.OleDbCommand
        Dim dr As System.Data.OleDb.OleDbDataReader = Nothing

        cn = New System.Data.OleDb.OleDbConnection
        sCon = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DatabaseFileName & ";"
        cn.ConnectionString = sCon
        ' The connection is opened outside the Try, so a failed open leaves nothing for the
        ' Finally to close.
        cn.Open()
        Try

        ' The row count only sizes the progress bar; this reader is closed before the second query
        ' runs on the same connection.
        cm = New OleDb.OleDbCommand("select count (*) from desckeys", cn)
        Dim myReader As OleDb.OleDbDataReader = cm.ExecuteReader()
        myReader.Read()
        iRecordCount = myReader.Item(0)
        myReader.Close()

        cm = New System.Data.OleDb.OleDbCommand("SELECT * FROM desckeys", cn)
        dr = cm.ExecuteReader()

        ' The first column name is a sanity check; a mismatch only shows a warning, and processing
        ' continues.
        If dr.GetName(0) <> "KCODE" Then
            MsgBox("It appears that you have selected an incorrect Description Keys Database file", MsgBoxStyle.OkOnly)
        End If
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = iRecordCount
        ProgressBar1.Value = 0

        While dr.Read()
            ' DFORMAT, SYMBOL and SLAYER may be null and become empty strings; KCODE and DLAYER
            ' are read without a null check, so each row must hold text in them.
            If dr.IsDBNull(dr.GetOrdinal("DFORMAT")) Then
                tFormat = ""
            Else
                tFormat = dr.GetString(dr.GetOrdinal("DFORMAT"))
            End If
            tKey = dr.GetString(dr.GetOrdinal("KCODE"))
            tMarkerLayer = Trim(dr.GetString(dr.GetOrdinal("DLAYER")))
            ' Marker and label layer both come from DLAYER and later receive the same prefix and
            ' suffix, so they stay equal; tMarkerLayer acts as the guard for the label layer and
            ' the style attachment.
            tLabelLayer = Trim(dr.GetString(dr.GetOrdinal("DLAYER")))
            If dr.IsDBNull(dr.GetOrdinal("SYMBOL")) = True Then
                tSymbol = ""
            Else
                tSymbol = Trim(dr.GetString(dr.GetOrdinal("SYMBOL")))
            End If
            If dr.IsDBNull(dr.GetOrdinal("SLAYER")) Then
                tSymbolLayer = ""
            Else
                tSymbolLayer = Trim(dr.GetString(dr.GetOrdinal("SLAYER")))
            End If
            ' Taking the label layer here, before the label affixes are applied, gives the symbol
            ' layer only the marker affixes. Example: DLAYER PNTS, no symbol, marker suffix -M,
            ' marker prefix N-, label suffix -L, label prefix X-: symbol layer N-PNTS-M, label
            ' layer X-PNTS-L.
            If tSymbolLayer = "" Then
                tSymbolLayer = tLabelLayer
            End If

            lblProgress.Text = "Processing - Style: " & tFormat
            ' The with-symbol and no-symbol affixes are exclusive on tSymbol, so a row gets at
            ' most one marker suffix and one marker prefix.
            If tSymbol = "" And Trim(txtAppendMarkerNoSymbol.Text) <> "" Then
                tSymbolLayer = Trim(tSymbolLayer) & Trim(txtAppendMarkerNoSymbol.Text)
            End If
            If tSymbol <> "" And Trim(txtAppendMarkerWithSymbol.Text) <> "" Then
                tSymbolLayer = Trim(tSymbolLayer) & Trim(txtAppendMarkerWithSymbol.Text)
            End If

            If Trim(txtAppendLabelLayer.Text) <> "" Then
                tLabelLayer = Trim(tLabelLayer) & Trim(txtAppendLabelLayer.Text)
                tMarkerLayer = Trim(tMarkerLayer) & Trim(txtAppendLabelLayer.Text)
            End If
            If tSymbol = "" And Trim(txtPrefixMarkerNoSymbol.Text) <> "" Then
                tSymbolLayer = Trim(txtPrefixMarkerNoSymbol.Text) & tSymbolLayer
            End If
            If tSymbol <> "" And Trim(txtPrefixMarkerWithSymbol.Text) <> "" Then
                tSymbolLayer = Trim(txtPrefixMarkerWithSymbol.Text) & tSymbolLayer
            End If

            If Trim(txtPrefixLabelLayer.Text) <> "" Then
                tLabelLayer = Trim(txtPrefixLabelLayer.Text) & tLabelLayer
                tMarkerLayer = Trim(txtPrefixLabelLayer.Text) & tMarkerLayer
            End If


            ' Layers.Item throws for a missing name and the catch adds it, so each non-empty layer
            ' exists before the style or key refers to it.
            If tSymbolLayer <> "" Then
                Try
                    oAcadLayers.Item(tSymbolLayer)
                Catch exp As System.Exception
                    oAcadLayers.Add(tSymbolLayer)
                End Try
            End If


            If tLabelLayer <> "" Then
                Try
                    oAcadLayers.Item(tLabelLayer)
                Catch exp As System.Exception
                    oAcadLayers.Add(tLabelLayer)
                End Try
            End If
            If tMarkerLayer <> "" Then
                Try
                    oAcadLayers.Item(tMarkerLayer)
                Catch exp As System.Exception
                    oAcadLayers.Add(tMarkerLayer)
                End Try
            End If

            ' Point styles are named after the key code, so running again updates the existing
            ' style instead of adding another.
            Try
                oAeccPointStyle = oAeccPointStyles.Item(tKey)
            Catch varE As Exception
                oAeccPointStyle = oAeccPointStyles.Add(tKey)
            End Try
            If tMarkerLayer <> "" Then
                oAeccPointStyle.LabelDisplayStyle2d.Layer = tLabelLayer
                If Me.rbByLayer.Checked = True Then
                    ' 256 is the AutoCAD color index for ByLayer; with the ByBlock option chosen,
                    ' the color is left as the style already has it.
                    oAeccPointStyle.LabelDisplayStyle2d.Color = 256
                End If
            End If
            If tSymbolLayer <> "" Then
                oAeccPointStyle.MarkerDisplayStyle2d.Layer = tSymbolLayer
                If Me.rbByLayer.Checked = True Then
                    oAeccPointStyle.MarkerDisplayStyle2d.Color = 256
                End If
            End If

            ' A symbol with no matching drawing file under DefaultPath is reported, and the style
            ' keeps its earlier marker type.
            If Trim(tSymbol) <> "" Then
                If LoadDrawing(tSymbol, DefaultPath) = True Then
                    oAeccPointStyle.MarkerType = AeccMarkerDisplayType.aeccUseSymbolForMarker
                    oAeccPointStyle.MarkerSymbolName = tSymbol
                Else
                    AddMessage("The symbol '" & tSymbol & "' could not be added to style " & tKey)
                End If
            End If
            Try
                oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Item(tKey)
            Catch varE As Exception
                oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Add(tKey)
            End Try

            ' A style is attached only when the marker layer is non-empty, yet OverridePointStyle
            ' is set on every key, so such a key keeps whatever style it already referenced.
            If Trim(tMarkerLayer) <> "" Then
                oAeccPointDescriptionKey.PointStyle = oAeccPointStyle
            End If

            oAeccPointDescriptionKey.OverridePointStyle = True
            oAeccPointDescriptionKey.Layer = tLabelLayer
            oAeccPointDescriptionKey.OverrideLayer = True
            oAeccPointDescriptionKey.Format = tFormat
            oAeccPointDescriptionKey.OverrideScaleParameter = False
            ' The label style name comes from the combo box and is the same for every key in the
            ' run.
            oAeccPointDescriptionKey.PointLabelStyle = Me.cboPointLabelStyle.Text
            ' The clamp keeps Value within Maximum if more rows arrive than the count query
            ' reported.
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value = ProgressBar1.Value + 1
            End If

        End While
        Me.lblProgress.Text = ""
        Finally
            ' Runs on success or exception, so the reader and connection are released even when a
            ' row throws.
            If dr IsNot Nothing Then dr.Close()
            dr = Nothing
            cn.Close()
            cn = Nothing
        End Try
        ' Reached only when the loop completes, so settings from a run that threw are not stored.
        SaveSettings()
        oAeccPointStyle = Nothing
        oAeccPointDescriptionKeySet = Nothing
        oAeccPointDescriptionKey = Nothing

    End Sub
    ''' <summary>
    ''' Same conversion as GetRecordsFromDB, but reads lines whose comma-separated fields are key,
    ''' format, layer, symbol and symbol layer. The file is opened from txtDatabase.Text, which
    ''' cmdConvert_Click also passes in as DatabaseFileName.
    ''' </summary>
    Private Sub GetRecordsFromCSV(ByVal DefaultPath As String, ByVal DatabaseFileName As String)
        Dim ldddoc As AeccDocument
        Dim oAeccPointDescriptionKeySets As Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets
        Dim oAeccPointStyles As Autodesk.AECC.Interop.Land.IAeccPointStyles
        Dim oAeccPointStyle As Autodesk.AECC.Interop.Land.IAeccPointStyle
        Dim oAeccPointDescriptionKeySet As AeccPointDescriptionKeySet
        Dim oAeccPointDescriptionKey As AeccPointDescriptionKey
        Dim oAcadLayers As Autodesk.AutoCAD.Interop.Common.AcadLayers

        ldddoc = ceApp.AeccCOMApp.ActiveDocument
        oAeccPointDescriptionKeySets = ldddoc.PointDescriptionKeySets
        oAeccPointStyles = ldddoc.PointStyles
        Me.txtMessages.Text = ""
        oAcadLayers = ceApp.AcadCOMApp.ActiveDocument.Layers

        Dim FileP As String
        FileP = System.IO.Path.GetFileName(DatabaseFileName)
        FileP = StrReverse(FileP)
        Dim i As Integer
        i = InStr(1, FileP, ".", CompareMethod.Text)
        i = Len(FileP) - i
        Dim SetName As String
        SetName = StrReverse(FileP)
        If i > 0 Then
            SetName = SetName.Substring(0, i)
        End If

        If Not File.Exists(DatabaseFileName) Then
            MsgBox("The CSV file you specified does not exist", vbOKOnly)
            Exit Sub
        End If


        If Not IO.Directory.Exists(DefaultPath) Then
            MsgBox("The Symbols folder you specified does not exist", vbOKOnly)
            Exit Sub
        End If

        Dim tKey As String
        Dim tFormat As String
        Dim tMarkerLayer As String
        Dim tLabelLayer As String
        Dim tSymbolLayer As String
        Dim tSymbol As String
        Dim iRecordCount As Integer
        ' As in the MDB reader, the set named after the file is looked up and created when Item
        ' throws.
        Try
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Item(SetName)
        Catch ex As Exception
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Add(SetName)
        End Try
        If Me.chkAutomaticallyImport.Checked = True Then
            LoadDrawingsInADirectory(DefaultPath)
        End If

        Dim sFileName As String
        sFileName = Me.txtDatabase.Text

        Dim sr As StreamReader = New StreamReader(sFileName)
        Try
        ' A numeric first line is a record count used only for the progress bar. Otherwise 100 is
        ' assumed, and the line is read as the first record.
        Dim InLine As String = sr.ReadLine()
        If IsNumeric(InLine) = True Then
            iRecordCount = CType(InLine, Integer)
            InLine = sr.ReadLine()
        Else
            iRecordCount = 100
        End If
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = iRecordCount
        ProgressBar1.Value = 0

        Dim rowdata() As String
        AddMessage("Starting ....")
        ' Reading stops when ReadLine returns Nothing at end of file; a file holding only a count
        ' line yields no records.
        While Not InLine Is Nothing
            ' Fields are split at every comma; any columns past the fifth are ignored.
            rowdata = Split(InLine, ",", , CompareMethod.Text)
            ' Lines with fewer than five fields, blank lines included, are skipped but still
            ' advance the progress bar.
            If UBound(rowdata) >= 4 Then
                tKey = (rowdata(0)).Trim
                tFormat = (rowdata(1)).Trim
                tMarkerLayer = (rowdata(2)).Trim
                ' Marker and label layer share the third field and receive identical affixes
                ' below, exactly as in the MDB reader.
                tLabelLayer = (rowdata(2)).Trim
                tSymbol = (rowdata(3)).Trim
                tSymbolLayer = (rowdata(4)).Trim
                If tSymbolLayer = "" Then
                    tSymbolLayer = tLabelLayer
                End If

                lblProgress.Text = "Processing - Style: " & tFormat
                If tSymbol = "" And Trim(txtAppendMarkerNoSymbol.Text) <> "" Then
                    tSymbolLayer = Trim(tSymbolLayer) & Trim(txtAppendMarkerNoSymbol.Text)
                End If
                If tSymbol <> "" And Trim(txtAppendMarkerWithSymbol.Text) <> "" Then
                    tSymbolLayer = Trim(tSymbolLayer) & Trim(txtAppendMarkerWithSymbol.Text)
                End If

                If Trim(txtAppendLabelLayer.Text) <> "" Then
                    tLabelLayer = Trim(tLabelLayer) & Trim(txtAppendLabelLayer.Text)
                    tMarkerLayer = Trim(tMarkerLayer) & Trim(txtAppendLabelLayer.Text)
                End If
                If tSymbol = "" And Trim(txtPrefixMarkerNoSymbol.Text) <> "" Then
                    tSymbolLayer = Trim(txtPrefixMarkerNoSymbol.Text) & tSymbolLayer
                End If
                If tSymbol <> "" And Trim(txtPrefixMarkerWithSymbol.Text) <> "" Then
                    tSymbolLayer = Trim(txtPrefixMarkerWithSymbol.Text) & tSymbolLayer
                End If

                If Trim(txtPrefixLabelLayer.Text) <> "" Then
                    tLabelLayer = Trim(txtPrefixLabelLayer.Text) & tLabelLayer
                    tMarkerLayer = Trim(txtPrefixLabelLayer.Text) & tMarkerLayer
                End If


                If tSymbolLayer <> "" Then
                    Try
                        oAcadLayers.Item(tSymbolLayer)
                    Catch exp As System.Exception
                        oAcadLayers.Add(tSymbolLayer)
                    End Try
                End If


                If tLabelLayer <> "" Then
                    Try
                        oAcadLayers.Item(tLabelLayer)
                    Catch exp As System.Exception
                        oAcadLayers.Add(tLabelLayer)
                    End Try
                End If
                If tMarkerLayer <> "" Then
                    Try
                        oAcadLayers.Item(tMarkerLayer)
                    Catch exp As System.Exception
                        oAcadLayers.Add(tMarkerLayer)
                    End Try
                End If

                ' Style and key are both named by the first field, so a repeated code in the file
                ' updates the same style and key twice, the later line winning.
                Try
                    oAeccPointStyle = oAeccPointStyles.Item(tKey)
                Catch varE As Exception
                    oAeccPointStyle = oAeccPointStyles.Add(tKey)
                End Try
                If tMarkerLayer <> "" Then
                    oAeccPointStyle.LabelDisplayStyle2d.Layer = tLabelLayer
                    If Me.rbByLayer.Checked = True Then
                        oAeccPointStyle.LabelDisplayStyle2d.Color = 256
                    End If
                End If
                If tSymbolLayer <> "" Then
                    oAeccPointStyle.MarkerDisplayStyle2d.Layer = tSymbolLayer
                    If Me.rbByLayer.Checked = True Then
                        oAeccPointStyle.MarkerDisplayStyle2d.Color = 256
                    End If
                End If

                If Trim(tSymbol) <> "" Then
                    If LoadDrawing(tSymbol, DefaultPath) = True Then
                        oAeccPointStyle.MarkerType = AeccMarkerDisplayType.aeccUseSymbolForMarker
                        oAeccPointStyle.MarkerSymbolName = tSymbol
                    Else
                        AddMessage("The symbol '" & tSymbol & "' could not be added to style " & tKey)
                    End If
                End If
                Try
                    oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Item(tKey)
                Catch varE As Exception
                    oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Add(tKey)
                End Try

                If Trim(tMarkerLayer) <> "" Then
                    oAeccPointDescriptionKey.PointStyle = oAeccPointStyle
                End If

                oAeccPointDescriptionKey.OverridePointStyle = True
                oAeccPointDescriptionKey.Layer = tLabelLayer
                oAeccPointDescriptionKey.OverrideLayer = True
                oAeccPointDescriptionKey.Format = tFormat
                oAeccPointDescriptionKey.OverrideScaleParameter = False
                oAeccPointDescriptionKey.PointLabelStyle = Me.cboPointLabelStyle.Text
            End If
            ' With the default maximum of 100, the bar reaches full after 100 lines and stays
            ' there for any further lines.
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value = ProgressBar1.Value + 1
            End If

            InLine = sr.ReadLine()
        End While
        AddMessage("Complete !")
        Finally
            ' Closes the file whether the loop finished or threw.
            sr.Close()
            sr = Nothing
        End Try

        ' As in the MDB reader, settings are saved only after a run that did not throw.
        Me.lblProgress.Text = ""
        SaveSettings()
        oAeccPointStyle = Nothing
        oAeccPointDescriptionKeySet = Nothing
        oAeccPointDescriptionKey = Nothing

    End Sub

    ''' <summary>
    ''' ReadSettings runs after the drawing path is placed in txtDatabase, so the saved file setting
    ''' replaces it.
    ''' </summary>
    Private Sub frmConvert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtDatabase.Text = ceApp.AcadCOMApp.ActiveDocument.Path
        ReadSettings()
        LoadPointStyleDropDown()
    End Sub
    ''' <summary>
    ''' Appends the active document's point label style names to the combo and selects the first;
    ''' Item(0) requires the document to hold at least one such style.
    ''' </summary>
    Private Sub LoadPointStyleDropDown()
        Dim acadApp As AeccApplication
        Dim acadDoc As AeccDocument
        Dim myStyles As AeccLabelStyles
        Dim oStyZone As AeccLabelStyle
        acadApp = ceApp.AeccCOMApp
        acadDoc = acadApp.ActiveDocument
        myStyles = acadDoc.PointLabelStyles()
        For Each oStyZone In myStyles
            Me.cboPointLabelStyle.Items.Add(oStyZone.Name)
        Next
        Me.cboPointLabelStyle.Text = myStyles.Item(0).Name
        Me.cboPointLabelStyle.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Appends a line to the message box with a CRLF separator; the first message after the box is
    ''' empty also enables it, which Clear reverses.
    ''' </summary>
    Private Sub AddMessage(ByVal NewMessage As String)
        Dim oldMessage As String
        oldMessage = Me.txtMessages.Text
        If oldMessage <> "" Then
            oldMessage = oldMessage & vbCrLf & NewMessage
        Else
            oldMessage = NewMessage
            Me.txtMessages.Enabled = True
        End If
        Me.txtMessages.Text = oldMessage
    End Sub

    Private Sub cmdConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvert.Click

        Dim sFileName As String
        Dim sDirectory As String
        Dim opt As Integer
        sFileName = Me.txtDatabase.Text
        sDirectory = Me.txtDirectory.Text
        ' Index 0 selects the MDB reader; any other index, including -1 with nothing selected,
        ' selects the CSV reader.
        opt = Me.ComboBox1.SelectedIndex()
        If opt = 0 Then
            GetRecordsFromDB(sDirectory, sFileName)
        Else
            GetRecordsFromCSV(sDirectory, sFileName)
        End If

    End Sub

    ''' <summary>
    ''' Defines every .dwg file in the top level of the folder as a block named after the file,
    ''' reporting each one LoadDrawing rejects.
    ''' </summary>
    Private Sub LoadDrawingsInADirectory(ByVal DrawingPath As String)
        Dim currentDrawing As String
        Dim drawingName As String
        Dim allDwgs() As String = Directory.GetFiles(DrawingPath, "*.dwg")
        For Each currentDrawing In allDwgs
            drawingName = System.IO.Path.GetFileNameWithoutExtension(currentDrawing)
            If LoadDrawing(drawingName, DrawingPath) = False Then
                AddMessage("The drawing '" & currentDrawing & "' could not be added as a block")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes sure a block named DrawingName exists in the active document, returning True if it
    ''' already did or was defined from DrawingName.dwg in DrawingPath. The file must exist even
    ''' when the block is already defined, and an existing definition is not reloaded from the file.
    ''' </summary>
    Private Function LoadDrawing(ByVal DrawingName As String, ByVal DrawingPath As String) As Boolean
        Dim FullPath As String
        Dim acaddoc As Autodesk.AutoCAD.Interop.AcadDocument = ceApp.AcadCOMApp.ActiveDocument
        Dim oAcadBlockExisting As Autodesk.AutoCAD.Interop.Common.AcadBlock
        Dim oAcadBlock As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
        Dim InsertPoint(2) As Double
        FullPath = System.IO.Path.Combine(DrawingPath, DrawingName & ".dwg")
        If File.Exists(FullPath) = False Then
            Return False
        End If
        ' Xrefs and anonymous blocks (names starting with *) are skipped; the name match is
        ' case-insensitive under Option Compare Text.
        For Each sym As Autodesk.AutoCAD.Interop.Common.AcadBlock In acaddoc.Blocks
            If sym.IsXRef = False Then
                If sym.Name.Length >= 1 Then
                    If sym.Name.Substring(0, 1) <> "*" Then
                        If sym.Name = DrawingName Then
                            oAcadBlockExisting = sym
                        End If
                    End If
                End If
            End If
        Next
        oAcadBlock = Nothing
        If oAcadBlockExisting Is Nothing Then
            Try
                ' Inserting the file at the origin with unit scale and zero rotation adds its
                ' block definition to the document; the reference itself is only a means to that.
                oAcadBlock = acaddoc.ModelSpace.InsertBlock(InsertPoint, FullPath, 1, 1, 1, 0)
            Catch ex As Exception
                Return False
            End Try
        End If
        If oAcadBlockExisting Is Nothing And oAcadBlock Is Nothing Then
            Return False
        End If
        ' The temporary reference is deleted, leaving the definition behind for point styles to
        ' use as a marker symbol.
        If Not oAcadBlock Is Nothing Then
            oAcadBlock.Delete()
        End If

        Return True

    End Function

#End Region

#Region "Public Matrhods"
    ''' <summary>
    ''' Resets the message box, progress bar and progress label; the box stays disabled until
    ''' AddMessage writes to it again.
    ''' </summary>
    Public Sub Clear()
        Me.txtMessages.Text = ""
        Me.txtMessages.Enabled = False
        Me.ProgressBar1.Value = Me.ProgressBar1.Minimum
        Me.lblProgress.Text = ""
    End Sub

    Private Sub cmdBrowseDB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseDB.Click
        ' The filter follows the import method: index 0 offers MDB files, any other index CSV
        ' files.
        Me.OpenFileDialog1.FileName = Me.txtDatabase.Text
        If Me.ComboBox1.SelectedIndex() = 0 Then
            Me.OpenFileDialog1.Filter = "Database Files (*.mdb)|*.mdb|All Files (*.*)|*.*"
        Else
            Me.OpenFileDialog1.Filter = "Database Files (*.csv)|*.csv|All Files (*.*)|*.*"
        End If
        If Me.OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.txtDatabase.Text = Me.OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub cmdBrowseBlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseBlock.Click
        With Me.FolderBrowserDialog1
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = "c:\"
            .Description = "Select the source directory"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.txtDirectory.Text = .SelectedPath
            End If
        End With
    End Sub
    ''' <summary>
    ''' Stores the form's options as strings under the civil3dConvert application and savedsettings
    ''' section of the VB per-user settings store; the check box and option button become TRUE or
    ''' FALSE.
    ''' </summary>
    Public Sub SaveSettings()
        SaveSetting("civil3dConvert", "savedsettings", "file", Me.txtDatabase.Text)
        SaveSetting("civil3dConvert", "savedsettings", "directory", Me.txtDirectory.Text)
        SaveSetting("civil3dConvert", "savedsettings", "appendmarkernosymbol", Me.txtAppendMarkerNoSymbol.Text)
        SaveSetting("civil3dConvert", "savedsettings", "prefixmarkernosymbol", Me.txtPrefixMarkerNoSymbol.Text)
        SaveSetting("civil3dConvert", "savedsettings", "appendmarkerwithsymbol", Me.txtAppendMarkerWithSymbol.Text)
        SaveSetting("civil3dConvert", "savedsettings", "prefixmarkerwithsymbol", Me.txtPrefixMarkerWithSymbol.Text)
        SaveSetting("civil3dConvert", "savedsettings", "appendlabellayer", Me.txtAppendLabelLayer.Text)
        SaveSetting("civil3dConvert", "savedsettings", "prefixlabellayer", Me.txtPrefixLabelLayer.Text)
        If Me.chkAutomaticallyImport.Checked = True Then
            SaveSetting("civil3dConvert", "savedsettings", "automimportall", "TRUE")
        Else
            SaveSetting("civil3dConvert", "savedsettings", "automimportall", "FALSE")
        End If
        If Me.rbByLayer.Checked = True Then
            SaveSetting("civil3dConvert", "savedsettings", "ByLayer", "TRUE")
        Else
            SaveSetting("civil3dConvert", "savedsettings", "ByLayer", "FALSE")
        End If

        ' The import method is stored as the combo's display text, not its index, and ReadSettings
        ' restores it through Text as well.
        SaveSetting("civil3dConvert", "savedsettings", "importmethod", Me.ComboBox1.Text)

    End Sub
    ''' <summary>
    ''' Restores what SaveSettings wrote; a key never saved reads back as empty text, automatic
    ''' import as off and color handling as ByLayer.
    ''' </summary>
    Public Sub ReadSettings()
        Try
            ' Setting Text can select a matching item and so raise SelectedIndexChanged, updating
            ' lblDBName; any exception here is ignored and loading continues.
            Me.ComboBox1.Text = GetSetting("civil3dConvert", "savedsettings", "importmethod", "")
        Catch
        End Try
        Me.txtDatabase.Text = GetSetting("civil3dConvert", "savedsettings", "file", "")
        Me.txtDirectory.Text = GetSetting("civil3dConvert", "savedsettings", "directory", "")
        Me.txtAppendMarkerNoSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "appendmarkernosymbol", "")
        Me.txtPrefixMarkerNoSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "prefixmarkernosymbol", "")
        Me.txtAppendMarkerWithSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "appendmarkerwithsymbol", "")
        Me.txtPrefixMarkerWithSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "prefixmarkerwithsymbol", "")
        Me.txtAppendLabelLayer.Text = GetSetting("civil3dConvert", "savedsettings", "appendlabellayer", "")
        Me.txtPrefixLabelLayer.Text = GetSetting("civil3dConvert", "savedsettings", "prefixlabellayer", "")
        ' The comparison is case-insensitive under Option Compare Text, so a stored true also
        ' counts.
        If GetSetting("civil3dConvert", "savedsettings", "automimportall", "FALSE") = "TRUE" Then
            Me.chkAutomaticallyImport.Checked = True
        Else
            Me.chkAutomaticallyImport.Checked = False
        End If
        If GetSetting("civil3dConvert", "savedsettings", "ByLayer", "TRUE") = "TRUE" Then
            Me.rbByLayer.Checked = True
        Else
            ' ByBlock is the alternative option, which the record readers treat as leaving style
            ' colors unchanged.
            Me.rbByBlock.Checked = True
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Hide keeps the form instance alive, so its control values remain for the next time it is
        ' shown.
        Me.Hide()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim opt As Integer
        opt = Me.ComboBox1.SelectedIndex()
        ' Only the prompt changes here; the browse filter and the reader are chosen from the same
        ' index when they run.
        If opt = 0 Then
            Me.lblDBName.Text = "Select the LDD Description Key Database File (MDB File)"
        Else
            Me.lblDBName.Text = "Select the Intermediate File with the Description Keys (CSV File)"
        End If
    End Sub

#End Region

End Class
