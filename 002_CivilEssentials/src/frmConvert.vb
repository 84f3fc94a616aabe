' Converts description key definitions into a point description key set in the active Civil 3D
' drawing. The definitions come either from a desckeys table in an Access file or from a
' comma-separated text file, and the key set is named after that source file. Each record gets one
' point style and one description key, plus the layers it names. cmdConvert_Click dispatches on
' the import-type combo to GetRecordsFromDB or GetRecordsFromCSV, which share the same per-record
' steps: build layer names from the record and the form's prefix and suffix boxes, get or create
' each layer, style and key, then apply the settings. Symbol drawings become block definitions
' through LoadDrawing, which inserts a file at the origin and deletes the reference; this happens
' optionally for the whole folder up front, and again per record for each named symbol. Options
' are reloaded from saved settings on load and saved after a run completes, while AddMessage
' collects per-record problems in the message box.
Imports Microsoft.Office.Interop
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Public Class frmConvert

    ''' <summary>
    ''' GetRecordsFromDB and GetRecordsFromCSV each declare locals with these same names, so inside
    ''' those methods the locals are the ones read and assigned, not these fields.
    ''' </summary>
    Dim oAcadLayers As AcadLayers
    Dim oAeccPointStyles As IAeccPointStyles
    Dim oAeccPointDescriptionKeySets As IAeccPointDescriptionKeySets
    Dim oAeccPointDescriptionKeySet As AeccPointDescriptionKeySet

    ''' <summary>
    ''' Reads every row of the desckeys table in the Access file DatabaseFileName and, for each,
    ''' builds layers, a point style and a description key in the active drawing; DefaultPath is the
    ''' folder of symbol drawings. Both paths are checked, with a message box and early exit, before
    ''' anything is created in the drawing.
    ''' </summary>
    Private Sub GetRecordsFromDB(ByVal DefaultPath As String, ByVal DatabaseFileName As String)
        Dim oAeccDocument As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument


        Dim oAeccPointDescriptionKeySets As Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets = oAeccDocument.PointDescriptionKeySets
        Dim oAeccPointStyles As Autodesk.AECC.Interop.Land.IAeccPointStyles = oAeccDocument.PointStyles
        txtMessages.Text = ""

        Dim oAeccPointStyle As Autodesk.AECC.Interop.Land.IAeccPointStyle
        Dim oAeccPointDescriptionKeySet As Autodesk.AECC.Interop.Land.AeccPointDescriptionKeySet
        Dim oAeccPointDescriptionKey As Autodesk.AECC.Interop.Land.AeccPointDescriptionKey

        Dim oAcadLayers As Autodesk.AutoCAD.Interop.Common.AcadLayers = ceApp.AcadCOMApp.ActiveDocument.Layers
        Dim oAcadLayer As Autodesk.AutoCAD.Interop.Common.AcadLayer

        'Get the name of the database file
        Dim strName As String = System.IO.Path.GetFileName(DatabaseFileName)
        ' Strips the last extension by reversing the name and finding the first dot, which is the
        ' last dot of the original. For "Keys.v2.mdb" the reversed string has its dot at position
        ' 4, so intPos is 11 - 4 = 7 and the name becomes "Keys.v2". With no dot InStr gives 0,
        ' intPos equals the length and the whole name is kept; for ".mdb" intPos is 0 and the name
        ' stays ".mdb".
        strName = StrReverse(strName)
        Dim intPos As Integer = InStr(1, strName, ".")
        intPos = Len(strName) - intPos
        strName = StrReverse(strName)
        If intPos > 0 Then strName = strName.Substring(0, intPos)

        'Make sure both the source file and the output directory exist
        If System.IO.File.Exists(DatabaseFileName) = False Then
            MsgBox("The database file you specified does not exist")
            Exit Sub
        End If

        If System.IO.Directory.Exists(DefaultPath) = False Then
            MsgBox("The Symbols folder you specified does not exist")
            Exit Sub
        End If


        'Get the key set
        Try
            ' Item raises when no key set has this name, and any raised error is taken as absence
            ' and answered by Add, so a rerun on the same file reuses the existing set.
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Item(strName)
        Catch ex As Exception
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Add(strName)
        End Try

        'Import all the Style Blocks
        If chkAutomaticallyImport.Checked = True Then
            ' Runs before any row so every symbol drawing in the folder is already a block; the
            ' per-row LoadDrawing calls then find it in the block table instead of inserting it
            ' again.
            LoadDrawingsInADirectory(DefaultPath)
        End If

        Dim cnn As System.Data.OleDb.OleDbConnection
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim rdr As System.Data.OleDb.OleDbDataReader = Nothing
        Dim myField As String

        Dim strFormat As String
        Dim strName1 As String
        Dim strLayer As String
        Dim strPointLayer As String
        Dim strLineLayer As String
        Dim strSymbol As String
        Dim intMax As Integer

        cnn = New System.Data.OleDb.OleDbConnection
        ' Uses the Jet 4.0 OLE DB provider on the .mdb file. Open sits outside the Try, so a
        ' failure to open propagates without reaching the Finally block below.
        cnn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + DatabaseFileName + ";"
        cnn.Open()
        Try

        'get the count
        cmd = New System.Data.OleDb.OleDbCommand("select count (*) from desckeys", cnn)
        rdr = cmd.ExecuteReader
        rdr.Read()
        ' The row count only sizes the progress bar; the loop below is driven by Read, not by this
        ' number.
        intMax = CInt(rdr.Item(0))
        rdr.Close()

        cmd = New System.Data.OleDb.OleDbCommand("SELECT * FROM desckeys", cnn)
        rdr = cmd.ExecuteReader


        'First field in the table should be the description key field
        myField = rdr.GetName(0)
        ' A wrong first column only shows a warning and processing continues; once a row is read,
        ' GetOrdinal raises for any of KCODE, DLAYER, SYMBOL, SLAYER or DFORMAT that the table
        ' lacks.
        If myField <> "KCODE" Then
            'Wrong database!
            MsgBox("It appears that you have selected an incorrect Description Keys Database file")
        End If

        'Set up the progress bar
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = intMax
        ProgressBar1.Value = 0

        Do While rdr.Read

            ' DFORMAT, SYMBOL and SLAYER may be null and become empty strings; KCODE and DLAYER
            ' are read with GetString without a null check, so every row needs both.
            If rdr.IsDBNull(rdr.GetOrdinal("DFORMAT")) Then
                strFormat = ""
            Else
                strFormat = rdr.GetString(rdr.GetOrdinal("DFORMAT"))
            End If

            strName1 = rdr.GetString(rdr.GetOrdinal("KCODE"))
            strLayer = Trim(rdr.GetString(rdr.GetOrdinal("DLAYER")))
            ' strLayer (the key's layer) and strPointLayer (the label layer) start from the same
            ' DLAYER value and receive the same affixes below, so they stay equal.
            strPointLayer = Trim(rdr.GetString(rdr.GetOrdinal("DLAYER")))

            If rdr.IsDBNull(rdr.GetOrdinal("SYMBOL")) Then
                strSymbol = ""
            Else
                strSymbol = Trim(rdr.GetString(rdr.GetOrdinal("SYMBOL")))
            End If


            If rdr.IsDBNull(rdr.GetOrdinal("SLAYER")) Then
                strLineLayer = ""
            Else
                strLineLayer = Trim(rdr.GetString(rdr.GetOrdinal("SLAYER")))
            End If

            ' An empty SLAYER falls back to DLAYER here, before any affixes are applied, so the
            ' label-layer prefix and suffix never reach the marker layer.
            If strLineLayer = "" Then
                strLineLayer = strLayer
            End If

            lblProgress.Text = "Processing - Style: " & strFormat

            ' Marker-layer affixes depend on whether the row names a symbol, so only one of the
            ' two append and prefix pairs applies, and suffixes go on before prefixes. Example:
            ' DLAYER TREE, no SLAYER, symbol OAK, with-symbol append -S and prefix V-, label
            ' append -T and prefix P- give marker layer V-TREE-S and label and key layer P-TREE-T.
            If strSymbol = "" And Trim(txtAppendMarkerNoSymbol.Text) <> "" Then
                strLineLayer = Trim(strLineLayer) & Trim(txtAppendMarkerNoSymbol.Text)
            End If

            If strSymbol <> "" And Trim(txtAppendMarkerWithSymbol.Text) <> "" Then
                strLineLayer = Trim(strLineLayer) & Trim(txtAppendMarkerWithSymbol.Text)
            End If


            If Trim(txtAppendLabelLayer.Text) <> "" Then
                strPointLayer = Trim(strPointLayer) & Trim(txtAppendLabelLayer.Text)
                strLayer = Trim(strLayer) & Trim(txtAppendLabelLayer.Text)
            End If


            If strSymbol = "" And Trim(txtPrefixMarkerNoSymbol.Text) <> "" Then
                strLineLayer = Trim(txtPrefixMarkerNoSymbol.Text) & strLineLayer
            End If

            If strSymbol <> "" And Trim(txtPrefixMarkerWithSymbol.Text) <> "" Then
                strLineLayer = Trim(txtPrefixMarkerWithSymbol.Text) & strLineLayer
            End If

            If Trim(txtPrefixLabelLayer.Text) <> "" Then
                strPointLayer = Trim(txtPrefixLabelLayer.Text) & strPointLayer
                strLayer = Trim(txtPrefixLabelLayer.Text) & strLayer
            End If

            ' Get-or-create for each of the three layer names: Item raises for a layer that does
            ' not exist and the Catch adds it. Empty names are skipped so no blank layer is
            ' requested.
            If strLineLayer <> "" Then
                Try
                    oAcadLayer = oAcadLayers.Item(strLineLayer)
                Catch ex As Exception
                    oAcadLayer = oAcadLayers.Add(strLineLayer)

                End Try
            End If
            If strPointLayer <> "" Then
                Try
                    oAcadLayer = oAcadLayers.Item(strPointLayer)
                Catch ex As Exception
                    oAcadLayer = oAcadLayers.Add(strPointLayer)
                End Try
            End If
            If strLayer <> "" Then
                Try
                    oAcadLayer = oAcadLayers.Item(strLayer)
                Catch ex As Exception
                    oAcadLayer = oAcadLayers.Add(strLayer)
                End Try
            End If


            Try
                ' One point style per KCODE; an existing style of that name is reused and its
                ' settings overwritten by what follows.
                oAeccPointStyle = oAeccPointStyles.Item(strName1)
            Catch ex As Exception
                oAeccPointStyle = oAeccPointStyles.Add(strName1)
            End Try

            If strLayer <> "" Then
                oAeccPointStyle.LabelDisplayStyle2d.Layer = strPointLayer
                ' 256 is the AutoCAD color index for ByLayer. With the ByBlock option chosen, the
                ' color is left as it already is rather than set to any value.
                If rbByLayer.Checked = True Then oAeccPointStyle.LabelDisplayStyle2d.Color = 256
            End If

            If strLineLayer <> "" Then
                oAeccPointStyle.MarkerDisplayStyle2d.Layer = strLineLayer
                If rbByLayer.Checked = True Then oAeccPointStyle.MarkerDisplayStyle2d.Color = 256
            End If

            'draw/delete the symbol, so it will be in the tabel of contents
            If Trim(strSymbol) <> "" Then
                ' LoadDrawing makes sure a block with the symbol's name is defined, and only then
                ' is the marker switched to that symbol. On failure the style keeps its previous
                ' marker settings, a message is logged, and the row still goes on to get its key.
                If LoadDrawing(strSymbol, DefaultPath) = True Then
                    oAeccPointStyle.MarkerType = AeccMarkerDisplayType.aeccUseSymbolForMarker
                    oAeccPointStyle.MarkerSymbolName = strSymbol
                Else
                    AddMessage("The symbol '" & strSymbol & "' could not be added to style " & strName1)
                End If
            End If

            Try
                ' Get-or-create the key named after KCODE inside the key set chosen above, the
                ' same pattern as for the styles.
                oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Item(strName1)
            Catch ex As Exception
                oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Add(strName1)
            End Try

            ' The key forces its own style and layer onto matched points, takes DFORMAT as its
            ' format, leaves scaling off, and uses the label style name currently shown in the
            ' drop-down for every row.
            oAeccPointDescriptionKey.PointStyle = oAeccPointStyle
            oAeccPointDescriptionKey.OverridePointStyle = True

            oAeccPointDescriptionKey.Layer = strLayer
            oAeccPointDescriptionKey.OverrideLayer = True
            oAeccPointDescriptionKey.Format = strFormat
            oAeccPointDescriptionKey.OverrideScaleParameter = False
            oAeccPointDescriptionKey.PointLabelStyle = cboPointLabelStyle.Text
            ' The guard keeps Value within Maximum, since setting a ProgressBar value above
            ' Maximum raises, and the counted rows and the rows read can differ.
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            End If

        Loop
        lblProgress.Text = ""

        Finally
            ' Runs even when a row raises, so the reader and connection are closed; in that case
            ' the exception continues and the SaveSettings call below is not reached.
            If rdr IsNot Nothing Then rdr.Close()
            rdr = Nothing
            cnn.Close()
            cnn = Nothing
        End Try


        ' Settings are stored only after a run that gets through every row.
        SaveSettings()

        oAeccPointStyle = Nothing
        oAeccPointDescriptionKeySet = Nothing
        oAeccPointDescriptionKey = Nothing

    End Sub
    ''' <summary>
    ''' Same conversion as GetRecordsFromDB, but from a comma-separated text file whose columns are
    ''' format, kcode, dlayer, symbol and slayer.
    ''' </summary>
    Private Sub GetRecordsFromCSV(ByVal DefaultPath As String, ByVal DatabaseFileName As String)
        Dim oAeccDocument As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument

        Dim oAeccPointDescriptionKeySets As Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets = oAeccDocument.PointDescriptionKeySets
        Dim oAeccPointStyles As Autodesk.AECC.Interop.Land.IAeccPointStyles = oAeccDocument.PointStyles
        txtMessages.Text = ""

        Dim oAeccPointStyle As Autodesk.AECC.Interop.Land.IAeccPointStyle
        Dim oAeccPointDescriptionKeySet As Autodesk.AECC.Interop.Land.AeccPointDescriptionKeySet
        Dim oAeccPointDescriptionKey As Autodesk.AECC.Interop.Land.AeccPointDescriptionKey

        Dim oAcadLayers As Autodesk.AutoCAD.Interop.Common.AcadLayers = ceApp.AcadCOMApp.ActiveDocument.Layers
        Dim oAcadLayer As Autodesk.AutoCAD.Interop.Common.AcadLayer

        'Get the name of the database file
        Dim strName As String = System.IO.Path.GetFileName(DatabaseFileName)
        ' Same extension stripping as in GetRecordsFromDB, giving the key set name.
        strName = StrReverse(strName)
        Dim intPos As Integer = InStr(1, strName, ".")
        intPos = Len(strName) - intPos
        strName = StrReverse(strName)
        If intPos > 0 Then strName = strName.Substring(0, intPos)

        'Make sure both the source file and the output directory exist
        If System.IO.File.Exists(DatabaseFileName) = False Then
            MsgBox("The CSV file you specified does not exist")
            Exit Sub
        End If

        If System.IO.Directory.Exists(DefaultPath) = False Then
            MsgBox("The Symbols folder you specified does not exist")
            Exit Sub
        End If


        'Get the key set
        Try
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Item(strName)
        Catch ex As Exception
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Add(strName)
        End Try

        'Import all the Style Blocks
        If chkAutomaticallyImport.Checked = True Then
            LoadDrawingsInADirectory(DefaultPath)
        End If

        'index - format 0
        'index - kcode 1
        'index - dlayer 2
        'index - symbol 3
        'index - slayer 4

        Dim strFormat As String
        Dim strName1 As String
        Dim strLayer As String
        Dim strPointLayer As String
        Dim strLineLayer As String
        Dim strSymbol As String
        Dim intMax As Integer
        Dim strFileName As String
        Dim objFSO As System.IO.StreamReader
        Dim myFields() As String


        ' Opens txtDatabase.Text rather than the DatabaseFileName argument; cmdConvert_Click
        ' passes that same text box value, so both refer to the file whose existence was checked
        ' above.
        strFileName = txtDatabase.Text
        ' The reader is created before the Try, so an open failure propagates without the Finally
        ' block running.
        objFSO = New System.IO.StreamReader(strFileName)
        Try



        'get the count
        strPointLayer = objFSO.ReadLine
        ' strPointLayer doubles as the line buffer. An optional numeric first line gives the row
        ' count for the progress bar and the next line becomes the first record. Otherwise the bar
        ' assumes 100 and the first line itself is treated as a record, so a header row would be
        ' processed like data.
        If IsNumeric(strPointLayer) = True Then
            intMax = CInt(strPointLayer)
            strPointLayer = objFSO.ReadLine
        Else
            intMax = 100
        End If


        'Set up the progress bar
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = intMax
        ProgressBar1.Value = 0

        AddMessage("Starting ....")

        ' ReadLine returns Nothing at end of file, which ends the loop; an empty file skips the
        ' loop entirely.
        Do While strPointLayer IsNot Nothing

            ' Plain Split ignores quotes, so a value containing a comma shifts every later column.
            ' Lines with fewer than five fields are skipped silently, and fields after the fifth
            ' are ignored.
            myFields = Split(strPointLayer, ",")
            If Not (UBound(myFields) < 4) Then

                'Get the data from the CSV file
                strFormat = myFields(0).Trim
                ' Unlike the database path, empty columns arrive as empty strings rather than
                ' nulls, so no null checks are needed.
                strName1 = myFields(1).Trim
                strLayer = myFields(2).Trim
                strPointLayer = myFields(2).Trim

                strSymbol = myFields(3).Trim
                strLineLayer = myFields(4).Trim

                ' Same fallback and affix order as GetRecordsFromDB: the marker layer defaults to
                ' the point layer before any affixes, and suffixes go on before prefixes.
                If strLineLayer = "" Then
                    strLineLayer = strLayer
                End If

                lblProgress.Text = "Processing - Style: " & strFormat

                If strSymbol = "" And Trim(txtAppendMarkerNoSymbol.Text) <> "" Then
                    strLineLayer = Trim(strLineLayer) & Trim(txtAppendMarkerNoSymbol.Text)
                End If

                If strSymbol <> "" And Trim(txtAppendMarkerWithSymbol.Text) <> "" Then
                    strLineLayer = Trim(strLineLayer) & Trim(txtAppendMarkerWithSymbol.Text)
                End If


                If Trim(txtAppendLabelLayer.Text) <> "" Then
                    strPointLayer = Trim(strPointLayer) & Trim(txtAppendLabelLayer.Text)
                    strLayer = Trim(strLayer) & Trim(txtAppendLabelLayer.Text)
                End If


                If strSymbol = "" And Trim(txtPrefixMarkerNoSymbol.Text) <> "" Then
                    strLineLayer = Trim(txtPrefixMarkerNoSymbol.Text) & strLineLayer
                End If

                If strSymbol <> "" And Trim(txtPrefixMarkerWithSymbol.Text) <> "" Then
                    strLineLayer = Trim(txtPrefixMarkerWithSymbol.Text) & strLineLayer
                End If

                If Trim(txtPrefixLabelLayer.Text) <> "" Then
                    strPointLayer = Trim(txtPrefixLabelLayer.Text) & strPointLayer
                    strLayer = Trim(txtPrefixLabelLayer.Text) & strLayer
                End If

                If strLineLayer <> "" Then
                    Try
                        oAcadLayer = oAcadLayers.Item(strLineLayer)
                    Catch ex As Exception
                        oAcadLayer = oAcadLayers.Add(strLineLayer)

                    End Try
                End If
                If strPointLayer <> "" Then
                    Try
                        oAcadLayer = oAcadLayers.Item(strPointLayer)
                    Catch ex As Exception
                        oAcadLayer = oAcadLayers.Add(strPointLayer)
                    End Try
                End If
                If strLayer <> "" Then
                    Try
                        oAcadLayer = oAcadLayers.Item(strLayer)
                    Catch ex As Exception
                        oAcadLayer = oAcadLayers.Add(strLayer)
                    End Try
                End If


                Try
                    oAeccPointStyle = oAeccPointStyles.Item(strName1)
                Catch ex As Exception
                    oAeccPointStyle = oAeccPointStyles.Add(strName1)
                End Try

                ' strLayer and strPointLayer are equal here, so testing one and assigning the
                ' other works as in GetRecordsFromDB.
                If strLayer <> "" Then
                    oAeccPointStyle.LabelDisplayStyle2d.Layer = strPointLayer
                    If rbByLayer.Checked = True Then oAeccPointStyle.LabelDisplayStyle2d.Color = 256
                End If

                If strLineLayer <> "" Then
                    oAeccPointStyle.MarkerDisplayStyle2d.Layer = strLineLayer
                    If rbByLayer.Checked = True Then oAeccPointStyle.MarkerDisplayStyle2d.Color = 256
                End If

                'draw/delete the symbol, so it will be in the tabel of contents
                If Trim(strSymbol) <> "" Then
                    If LoadDrawing(strSymbol, DefaultPath) = True Then
                        oAeccPointStyle.MarkerType = AeccMarkerDisplayType.aeccUseSymbolForMarker
                        oAeccPointStyle.MarkerSymbolName = strSymbol
                    Else
                        AddMessage("The symbol '" & strSymbol & "' could not be added to style " & strName1)
                    End If
                End If

                Try
                    oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Item(strName1)
                Catch ex As Exception
                    oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Add(strName1)
                End Try

                oAeccPointDescriptionKey.PointStyle = oAeccPointStyle
                oAeccPointDescriptionKey.OverridePointStyle = True

                oAeccPointDescriptionKey.Layer = strLayer
                oAeccPointDescriptionKey.OverrideLayer = True
                oAeccPointDescriptionKey.Format = strFormat
                oAeccPointDescriptionKey.OverrideScaleParameter = False
                oAeccPointDescriptionKey.PointLabelStyle = cboPointLabelStyle.Text
            End If

            ' Advances once per line read, including skipped short lines, capped at Maximum so a
            ' guessed count of 100 cannot push the bar past its range.
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value += 1
            End If

            strPointLayer = objFSO.ReadLine
        Loop

        AddMessage("Complete !")
        Finally
            ' Closes the file even when a row raises; the progress label reset and SaveSettings
            ' after this block run only when no exception escaped.
            objFSO.Close()
        End Try
        lblProgress.Text = ""
        SaveSettings()
        oAeccPointStyle = Nothing
        oAeccPointDescriptionKeySet = Nothing
        oAeccPointDescriptionKey = Nothing
    End Sub

    ''' <summary>
    ''' On load the form restores saved options, then fills the label style list.
    ''' </summary>
    Private Sub frmConvert_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' ReadSettings runs next and assigns txtDatabase from the saved file setting, which
        ' replaces this value, with an empty string when none is stored.
        txtDatabase.Text = ceApp.AcadCOMApp.ActiveDocument.Path

        ReadSettings()
        LoadPointStyleDropDown()
    End Sub
    ''' <summary>
    ''' Fills the label style drop-down with every point label style name in the drawing and selects
    ''' the first. Items are appended without clearing, so a second call would list each name twice.
    ''' </summary>
    Private Sub LoadPointStyleDropDown()
        Dim oAeccDocument As Autodesk.AECC.Interop.UiLand.AeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim oAeccPointLabelStyles As Autodesk.AECC.Interop.Land.AeccLabelStyles = oAeccDocument.PointLabelStyles

        Dim oAeccLabelStyle As Autodesk.AECC.Interop.Land.AeccLabelStyle
        For Each oAeccLabelStyle In oAeccPointLabelStyles
            cboPointLabelStyle.Items.Add(oAeccLabelStyle.Name)

        Next oAeccLabelStyle
        cboPointLabelStyle.Text = oAeccPointLabelStyles(0).Name
        cboPointLabelStyle.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Appends a line to the message box, separated by CRLF; the first message also enables the
    ''' box, which Clear disables again.
    ''' </summary>
    Private Sub AddMessage(ByVal NewMessage As String)
        Dim strText As String
        strText = txtMessages.Text

        If strText <> "" Then
            strText = strText & vbCrLf & NewMessage
        Else
            strText = NewMessage
            txtMessages.Enabled = True
        End If
        txtMessages.Text = strText
    End Sub


    ''' <summary>
    ''' Index 0 selects the Access import; any other index, including -1 when nothing is selected,
    ''' runs the CSV import.
    ''' </summary>
    Private Sub cmdConvert_Click(sender As Object, e As System.EventArgs) Handles cmdConvert.Click

        Dim DefaultPath As String
        Dim DBFileName As String

        DBFileName = txtDatabase.Text
        DefaultPath = txtDirectory.Text

        If ComboBox1.SelectedIndex = 0 Then
            GetRecordsFromDB(DefaultPath, DBFileName)
        Else
            GetRecordsFromCSV(DefaultPath, DBFileName)
        End If

    End Sub
    ''' <summary>
    ''' Defines a block for every .dwg in the folder by passing each base name to LoadDrawing, which
    ''' rebuilds the full path. Failures are logged per file and do not stop the loop.
    ''' </summary>
    Private Sub LoadDrawingsInADirectory(ByVal DrawingPath As String)
        Dim strFile As String
        For Each strFile In System.IO.Directory.GetFiles(DrawingPath, "*.dwg")
            'Check the file name
            If LoadDrawing(System.IO.Path.GetFileNameWithoutExtension(strFile), DrawingPath) = False Then
                AddMessage("The drawing '" & strFile & "' could not be added as a block")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True when a block named DrawingName is defined in the active drawing afterwards,
    ''' either because one already existed or because the file could be inserted. Returns False when
    ''' DrawingPath\DrawingName.dwg is missing or insertion fails.
    ''' </summary>
    Private Function LoadDrawing(ByVal DrawingName As String, ByVal DrawingPath As String) As Boolean
        Dim oAcadDrawing As Autodesk.AutoCAD.Interop.AcadDocument = ceApp.AcadCOMApp.ActiveDocument
        ' A new Double(2) array is all zeros, so the insertion point is the drawing origin.
        Dim oInsertionPoint(2) As Double
        Dim strFileName As String
        Dim oBlock As Autodesk.AutoCAD.Interop.Common.AcadBlock = Nothing
        Dim oBlockRef As Autodesk.AutoCAD.Interop.Common.AcadBlockReference = Nothing


        strFileName = DrawingPath & "\" & DrawingName & ".dwg"

        'first see if the drawing exists
        If System.IO.File.Exists(strFileName) = False Then
            'file does not exist
            LoadDrawing = False
            Exit Function
        End If

        'Load the drawing in a block (if it does not have a block with the same name
        'get the list of blocks in the current document
        For Each oCurrentBlock As Autodesk.AutoCAD.Interop.Common.AcadBlock In oAcadDrawing.Blocks

            ' Only ordinary named blocks are matched. External references are skipped, as are
            ' names starting with an asterisk, such as the model and paper space blocks and
            ' anonymous blocks. The name test is an exact string comparison.
            If oCurrentBlock.IsXRef = False Then
                If oCurrentBlock.Name.Length >= 1 Then
                    If oCurrentBlock.Name.Substring(0, 1) <> "*" Then
                        If oCurrentBlock.Name = DrawingName Then
                            oBlock = oCurrentBlock
                        End If
                    End If
                End If
            End If

        Next

        'If there is no matching block, then add one
        If oBlock Is Nothing Then
            Try
                ' Inserting the file at scale 1 and rotation 0 creates its block definition as a
                ' side effect; any error is reported as failure.
                oBlockRef = oAcadDrawing.ModelSpace.InsertBlock(oInsertionPoint, strFileName, 1, 1, 1, 0)
            Catch
                LoadDrawing = False
                Exit Function
            End Try
        End If
        ' Covers InsertBlock returning no reference without raising.
        If oBlock Is Nothing And oBlockRef Is Nothing Then
            LoadDrawing = False
            Exit Function
        End If

        If oBlockRef IsNot Nothing Then
            ' Only the temporary reference is removed. The block definition stays in the drawing
            ' for use as a marker symbol, and a block that already existed is left untouched.
            oBlockRef.Delete()
        End If
        LoadDrawing = True

    End Function
    ''' <summary>
    ''' Resets the message box, progress bar and progress label to their idle state.
    ''' </summary>
    Public Sub Clear()
        txtMessages.Text = ""
        txtMessages.Enabled = False
        ProgressBar1.Value = ProgressBar1.Minimum
        lblProgress.Text = ""

    End Sub

    ''' <summary>
    ''' Starts the dialog at the current path and filters by the chosen import type, .mdb for index
    ''' 0 and .csv otherwise. The text box changes only when the user confirms.
    ''' </summary>
    Private Sub cmdBrowseDB_Click(sender As Object, e As System.EventArgs) Handles cmdBrowseDB.Click
        OpenFileDialog1.FileName = txtDatabase.Text
        If ComboBox1.SelectedIndex = 0 Then
            OpenFileDialog1.Filter = "Database Files (*.mdb)|*.mdb|All Files (*.*)|*.*"
        Else
            OpenFileDialog1.Filter = "Database Files (*.csv)|*.csv|All Files (*.*)|*.*"
        End If

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtDatabase.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub cmdBrowseBlock_Click(sender As Object, e As System.EventArgs) Handles cmdBrowseBlock.Click
        With FolderBrowserDialog1
            .RootFolder = Environment.SpecialFolder.Desktop
            ' The dialog always opens at c:\ rather than the folder already in txtDirectory; the
            ' text box changes only on OK.
            .SelectedPath = "c:\"
            .Description = "Select the source directory"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtDirectory.Text = .SelectedPath
            End If
        End With
    End Sub

    ''' <summary>
    ''' Stores each option with the Visual Basic SaveSetting registry store under the civil3dConvert
    ''' application and savedsettings section. Check states are written as the strings TRUE and
    ''' FALSE, which ReadSettings compares exactly. The import method is stored as the combo text,
    ''' not its index.
    ''' </summary>
    Public Sub SaveSettings()
        SaveSetting("civil3dConvert", "savedsettings", "file", txtDatabase.Text)
        SaveSetting("civil3dConvert", "savedsettings", "directory", txtDirectory.Text)
        SaveSetting("civil3dConvert", "savedsettings", "appendmarkernosymbol", txtAppendMarkerNoSymbol.Text)
        SaveSetting("civil3dConvert", "savedsettings", "prefixmarkernosymbol", txtPrefixMarkerNoSymbol.Text)
        SaveSetting("civil3dConvert", "savedsettings", "appendmarkerwithsymbol", txtAppendMarkerWithSymbol.Text)
        SaveSetting("civil3dConvert", "savedsettings", "prefixmarkerwithsymbol", txtPrefixMarkerWithSymbol.Text)
        SaveSetting("civil3dConvert", "savedsettings", "appendlabellayer", txtAppendLabelLayer.Text)
        SaveSetting("civil3dConvert", "savedsettings", "prefixlabellayer", txtPrefixLabelLayer.Text)

        If chkAutomaticallyImport.Checked = True Then
            SaveSetting("civil3dConvert", "savedsettings", "automimportall", "TRUE")
        Else

            SaveSetting("civil3dConvert", "savedsettings", "automimportall", "FALSE")
        End If

        If rbByLayer.Checked = True Then
            SaveSetting("civil3dConvert", "savedsettings", "ByLayer", "TRUE")
        Else
            SaveSetting("civil3dConvert", "savedsettings", "ByLayer", "FALSE")
        End If

        SaveSetting("civil3dConvert", "savedsettings", "importmethod", ComboBox1.Text)


    End Sub

    Public Sub ReadSettings()
        ' Any error while setting the import method text is ignored, so the remaining settings
        ' still load.
        Try
            ComboBox1.Text = GetSetting("civil3dConvert", "savedsettings", "importmethod", "")
        Catch

        End Try

        txtDatabase.Text = GetSetting("civil3dConvert", "savedsettings", "file", "")
        txtDirectory.Text = GetSetting("civil3dConvert", "savedsettings", "directory", "")
        txtAppendMarkerNoSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "appendmarkernosymbol", "")
        txtPrefixMarkerNoSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "prefixmarkernosymbol", "")
        txtAppendMarkerWithSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "appendmarkerwithsymbol", "")
        txtPrefixMarkerWithSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "prefixmarkerwithsymbol", "")
        txtAppendLabelLayer.Text = GetSetting("civil3dConvert", "savedsettings", "appendlabellayer", "")
        txtPrefixLabelLayer.Text = GetSetting("civil3dConvert", "savedsettings", "prefixlabellayer", "")

        ' When nothing is stored, automatic import defaults to off and ByLayer to on. Any stored
        ' value other than exactly TRUE counts as off.
        If GetSetting("civil3dConvert", "savedsettings", "automimportall", "FALSE") = "TRUE" Then
            chkAutomaticallyImport.Checked = True
        Else
            chkAutomaticallyImport.Checked = False
        End If

        If GetSetting("civil3dConvert", "savedsettings", "ByLayer", "TRUE") = "TRUE" Then
            rbByLayer.Checked = True
        Else
            rbByBlock.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form instance and its control values survive for the next
    ''' time it is shown.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Keeps the file prompt in line with the import type, which cmdConvert_Click and
    ''' cmdBrowseDB_Click choose by the same index test.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.SelectedIndex = 0 Then
            lblDBName.Text = "Select the LDD Description Key Database File (MDB File)"
        Else
            lblDBName.Text = "Select the Intermediate File with the Description Keys (CSV File)"
        End If

    End Sub
End Class
