' Imports description keys into the active drawing, reading them from the desckeys table of a Jet
' database or from a comma-separated file. For each record it makes sure the needed layers exist,
' along with a point style named after the key code and a key in a key set named after the source
' file, and then fills in their properties. cmdConvert_Click picks the reader from ComboBox1's
' index. Both readers share the same per-record steps: layer names are built from record fields
' plus the prefix and append boxes, and symbol blocks are loaded by LoadDrawing. Problems are
' collected through AddMessage. Form options go to user settings through SaveSettings after a
' finished run and are read back by ReadSettings on load.
Imports System.Data.OleDb
Imports System.IO

Public Class frmConvert

    Dim oAcadLayers As Autodesk.AutoCAD.Interop.Common.AcadLayers
    Dim oAeccPointStyles As Autodesk.AECC.Interop.Land.IAeccPointStyles
    Dim oAeccPointDescriptionKeySets As Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets
    Dim oAeccPointDescriptionKeySet As Autodesk.AECC.Interop.Land.AeccPointDescriptionKeySet

    ''' <summary>
    ''' Reads the Jet database at DatabaseFileName. DefaultPath is the folder that holds the symbol
    ''' drawings. The file and folder checks come before any change to the drawing, so a bad path
    ''' leaves the drawing untouched.
    ''' </summary>
    Private Sub GetRecordsFromDB(ByVal DefaultPath As String, ByVal DatabaseFileName As String)

        Dim oAeccDocument As Autodesk.AECC.Interop.UiLand.AeccDocument
        oAeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim oAeccPointDescriptionKeySets As Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets
        oAeccPointDescriptionKeySets = oAeccDocument.PointDescriptionKeySets
        Dim oAeccPointStyles As Autodesk.AECC.Interop.Land.IAeccPointStyles
        oAeccPointStyles = oAeccDocument.PointStyles
        Dim oAeccPointDescriptionKeySet As Autodesk.AECC.Interop.Land.AeccPointDescriptionKeySet
        txtMessages.Text = ""
        Dim oAcadLayers As Autodesk.AutoCAD.Interop.Common.AcadLayers
        Dim oAeccPointDescriptionKey As Autodesk.AECC.Interop.Land.AeccPointDescriptionKey
        Dim oAeccPointStyle As Autodesk.AECC.Interop.Land.IAeccPointStyle

        oAcadLayers = ceApp.AcadCOMApp.ActiveDocument.Layers
        ' The key set name is the file name without its last extension. The string is reversed, so
        ' InStr finds the last dot. For example, "keys.mdb" reverses to "bdm.syek", the dot is at
        ' position 4, and i = 8 - 4 = 4, giving "keys". With no dot, InStr returns 0 and i is the
        ' full length, so the whole name is kept. With ".mdb", i is 0 and the name stays ".mdb".
        Dim DBFileOnly = Path.GetFileName(DatabaseFileName)
        Dim tmp As String = StrReverse(DBFileOnly)
        Dim i As Integer
        Dim Name As String
        i = InStr(1, tmp, ".")
        i = Len(tmp) - i
        Name = StrReverse(tmp)
        If (i > 0) Then
            Name = Name.Substring(0, i)
        End If

        If (IO.File.Exists(DatabaseFileName) = False) Then
            MsgBox("The database file you specified does not exist", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If


        If (IO.Directory.Exists(DefaultPath) = False) Then
            MsgBox("The Symbols folder you specified does not exist", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If


        ' Item throws when no key set has this name, so the Catch creates it. An existing set is
        ' reused, and rerunning the import updates its keys instead of duplicating them.
        Try
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Item(Name)
        Catch ex As Exception
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Add(Name)
        End Try

        ' Loading every drawing in the folder happens before any record is read. Failures here are
        ' only reported, and symbols named by records are still tried one by one later.
        If (chkAutomaticallyImport.Checked = True) Then
            LoadDrawingsInADirectory((DefaultPath))
        End If


        Dim DBConnection As OleDbConnection
        Dim reader As OleDbDataReader = Nothing
        Dim DBNumberOfRecordsCommand As OleDbCommand
        Dim CountOfRecordsReader As OleDbDataReader
        Dim max As Integer

        DBConnection = New OleDbConnection()
        ' The file path is placed directly into the connection string for the Jet 4.0 provider.
        DBConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DatabaseFileName & ";"
        ' Open comes before the Try, so the Finally below only runs once the connection is open.
        DBConnection.Open()
        Try
        ' The row count is read first only to size the progress bar. It is not used to limit the
        ' loop.
        DBNumberOfRecordsCommand = New OleDbCommand("select count (*) from desckeys", DBConnection)


        CountOfRecordsReader = DBNumberOfRecordsCommand.ExecuteReader()

        CountOfRecordsReader.Read()
        max = CInt(CountOfRecordsReader.Item(0))
        CountOfRecordsReader.Close()

        Dim DLayer As String
        Dim SLayer As String
        Dim Symbol As String
        Dim Format As String
        Dim KCode As String

        reader = New OleDbCommand("SELECT * FROM desckeys", DBConnection).ExecuteReader()
        ' The first column's name is used as a check on the file. Only a message is shown, and
        ' reading then continues with the same reader.
        If reader.GetName(0) <> "KCODE" Then
            MsgBox("It appears that you have selected an incorrect Description Keys Database file", MsgBoxStyle.ApplicationModal)
        End If

        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = max
        ProgressBar1.Value = 0
        While (reader.Read())


            Dim MarkerLayer As String


            ' A null DFORMAT becomes an empty format string. KCODE and DLAYER are read without
            ' null checks.
            If (reader.IsDBNull(reader.GetOrdinal("DFORMAT"))) Then Format = "" Else Format = reader.GetString(reader.GetOrdinal("DFORMAT"))

            KCode = reader.GetString(reader.GetOrdinal("KCODE"))
            DLayer = Trim(reader.GetString(reader.GetOrdinal("DLAYER")))
            ' SLayer comes from the same DLAYER column as DLayer. It serves as the label layer and
            ' as the fallback marker layer, and it gets the same affixes, so it always ends up
            ' equal to DLayer.
            SLayer = Trim(reader.GetString(reader.GetOrdinal("DLAYER")))


            If (reader.IsDBNull(reader.GetOrdinal("SYMBOL"))) Then Symbol = "" Else Symbol = Trim(reader.GetString(reader.GetOrdinal("SYMBOL")))
            If (reader.IsDBNull(reader.GetOrdinal("SLAYER"))) Then MarkerLayer = "" Else MarkerLayer = Trim(reader.GetString(reader.GetOrdinal("SLAYER")))
            ' An empty or null SLAYER makes the marker use the DLAYER name. The fallback takes the
            ' name before any prefix or append is added.
            If (MarkerLayer = "") Then MarkerLayer = SLayer

            lblProgress.Text = "Processing - Style: " & Format

            ' Append text is added before prefix text, and the marker affix is picked by whether
            ' the record names a symbol. For example, DLAYER "TREE", SLAYER null, symbol "TR1",
            ' with-symbol append "-SYM" and prefix "V-" give MarkerLayer "TREE" then "TREE-SYM"
            ' then "V-TREE-SYM". A label append "-LBL" with prefix "V-" turns SLayer and DLayer
            ' into "V-TREE-LBL".
            If (Symbol = "" And Trim(txtAppendMarkerNoSymbol.Text) <> "") Then MarkerLayer = Trim(MarkerLayer) & Trim(txtAppendMarkerNoSymbol.Text)
            If (Symbol <> "" And Trim(txtAppendMarkerWithSymbol.Text) <> "") Then MarkerLayer = Trim(MarkerLayer) & Trim(txtAppendMarkerWithSymbol.Text)
            If (Trim(txtAppendLabelLayer.Text) <> "") Then
                SLayer = Trim(SLayer) & Trim(txtAppendLabelLayer.Text)
                DLayer = Trim(DLayer) & Trim(txtAppendLabelLayer.Text)
            End If


            If (Symbol = "" And Trim(txtPrefixMarkerNoSymbol.Text) <> "") Then MarkerLayer = Trim(txtPrefixMarkerNoSymbol.Text) & MarkerLayer
            If (Symbol <> "" And Trim(txtPrefixMarkerWithSymbol.Text) <> "") Then MarkerLayer = Trim(txtPrefixMarkerWithSymbol.Text) & MarkerLayer
            If (Trim(txtPrefixLabelLayer.Text) <> "") Then
                SLayer = Trim(txtPrefixLabelLayer.Text) & SLayer
                DLayer = Trim(txtPrefixLabelLayer.Text) & DLayer
            End If

            ' Each layer is looked up with Item, which throws when the layer is missing, so the
            ' Catch adds it. Empty names are skipped, because no layer with an empty name can be
            ' made.
            If (MarkerLayer <> "") Then
                Try
                    oAcadLayers.Item(MarkerLayer)
                Catch ex As Exception
                    oAcadLayers.Add(MarkerLayer)
                End Try
            End If

            If (SLayer <> "") Then
                Try
                    oAcadLayers.Item(SLayer)
                Catch ex As Exception
                    oAcadLayers.Add(SLayer)
                End Try
            End If

            If (DLayer <> "") Then
                Try
                    oAcadLayers.Item(DLayer)
                Catch ex As Exception
                    oAcadLayers.Add(DLayer)
                End Try
            End If


            ' Point styles are keyed by the key code, so a style left by an earlier run is updated
            ' in place.
            Try
                oAeccPointStyle = oAeccPointStyles.Item(KCode)
            Catch ex As Exception
                oAeccPointStyle = oAeccPointStyles.Add(KCode)
            End Try

            ' The test uses DLayer but assigns SLayer. The two hold the same value here. Color 256
            ' is the AutoCAD ByLayer color index. With rbByBlock chosen, the existing color is
            ' left as it is.
            If (DLayer <> "") Then
                oAeccPointStyle.LabelDisplayStyle2d.Layer = SLayer
                If rbByLayer.Checked = True Then oAeccPointStyle.LabelDisplayStyle2d.Color = 256
            End If

            If (MarkerLayer <> "") Then
                oAeccPointStyle.MarkerDisplayStyle2d.Layer = MarkerLayer
                If rbByLayer.Checked = True Then oAeccPointStyle.MarkerDisplayStyle2d.Color = 256
            End If

            ' The marker switches to a symbol only when LoadDrawing reports that the block is
            ' defined. Otherwise the style keeps its previous marker settings and a message names
            ' the symbol and style.
            If (Trim(Symbol) <> "") Then
                If (LoadDrawing(Symbol, DefaultPath)) Then
                    oAeccPointStyle.MarkerType = CType(2, Autodesk.AECC.Interop.Land.AeccMarkerDisplayType)
                    oAeccPointStyle.MarkerSymbolName = (Symbol)

                Else
                    AddMessage("The symbol '" & Symbol & "' could not be added to style " & KCode)
                End If
            End If

            ' Keys live in the set named after the source file, so keys from different files stay
            ' in separate sets.
            Try
                oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Item(KCode)
            Catch ex As Exception
                oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Add(KCode)
            End Try


            ' The key forces its own point style and layer, turns off the scale override, and
            ' takes the label style currently shown in cboPointLabelStyle.
            oAeccPointDescriptionKey.PointStyle = oAeccPointStyle
            oAeccPointDescriptionKey.OverridePointStyle = True
            oAeccPointDescriptionKey.Layer = DLayer
            oAeccPointDescriptionKey.OverrideLayer = True
            oAeccPointDescriptionKey.Format = Format
            oAeccPointDescriptionKey.OverrideScaleParameter = False

            oAeccPointDescriptionKey.PointLabelStyle = cboPointLabelStyle.Text

            ' The cap stops Value from going past Maximum, because setting it higher throws. This
            ' matters if more rows are read than were counted.
            If (ProgressBar1.Value < (ProgressBar1.Maximum)) Then ProgressBar1.Value = ProgressBar1.Value + 1


        End While


        ' This line is reached only when every record was processed without an exception.
        lblProgress.Text = ""
        Finally
            ' The Finally closes the reader and connection even when a record throws. The
            ' exception still propagates, so SaveSettings below runs only after a finished import.
            If reader IsNot Nothing Then reader.Close()
            reader = Nothing
            DBConnection.Close()
            DBConnection = Nothing
        End Try


        SaveSettings()

        oAeccPointStyle = Nothing
        oAeccPointDescriptionKeySet = Nothing
        oAeccPointDescriptionKey = Nothing

    End Sub

    ''' <summary>
    ''' Performs the same per-record steps as GetRecordsFromDB, but takes its records from a
    ''' comma-separated text file.
    ''' </summary>
    Private Sub GetRecordsFromCSV(ByVal DefaultPath As String, ByVal DatabaseFileName As String)

        Dim oAeccDocument As Autodesk.AECC.Interop.UiLand.AeccDocument
        oAeccDocument = ceApp.AeccCOMApp.ActiveDocument
        Dim oAeccPointDescriptionKeySets As Autodesk.AECC.Interop.Land.IAeccPointDescriptionKeySets
        oAeccPointDescriptionKeySets = oAeccDocument.PointDescriptionKeySets
        Dim oAeccPointStyles As Autodesk.AECC.Interop.Land.IAeccPointStyles
        oAeccPointStyles = oAeccDocument.PointStyles
        Dim oAeccPointDescriptionKeySet As Autodesk.AECC.Interop.Land.AeccPointDescriptionKeySet
        txtMessages.Text = ""
        Dim oAcadLayers As Autodesk.AutoCAD.Interop.Common.AcadLayers
        Dim oAeccPointDescriptionKey As Autodesk.AECC.Interop.Land.AeccPointDescriptionKey
        Dim oAeccPointStyle As Autodesk.AECC.Interop.Land.IAeccPointStyle

        oAcadLayers = ceApp.AcadCOMApp.ActiveDocument.Layers
        ' IO.Path is written out in full because the local named Path declared below takes over
        ' the simple name throughout this method.
        Dim DBFileOnly = IO.Path.GetFileName(DatabaseFileName)
        Dim tmp As String = StrReverse(DBFileOnly)
        Dim i As Integer
        Dim Name As String
        i = InStr(1, tmp, ".")
        i = Len(tmp) - i
        Name = StrReverse(tmp)
        If (i > 0) Then
            Name = Name.Substring(0, i)
        End If

        If (IO.File.Exists(DatabaseFileName) = False) Then
            MsgBox("The CSV file you specified does not exist", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If


        If (IO.Directory.Exists(DefaultPath) = False) Then
            MsgBox("The Symbols folder you specified does not exist", MsgBoxStyle.ApplicationModal)
            Exit Sub
        End If


        Try
            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Item(Name)

        Catch ex As Exception

            oAeccPointDescriptionKeySet = oAeccPointDescriptionKeySets.Add(Name)

        End Try


        If (chkAutomaticallyImport.Checked = True) Then
            LoadDrawingsInADirectory((DefaultPath))
        End If

        Dim Path As String

        ' The file is opened from txtDatabase.Text, not from DatabaseFileName. cmdConvert_Click
        ' passes that same text, so both name the same file there.
        Path = txtDatabase.Text
        ' The reader is created before the Try, so the Finally only closes a reader that opened.
        Dim sr As StreamReader = New StreamReader(Path)
        Try


        Dim DLayer As String
        Dim SLayer As String
        Dim Symbol As String
        Dim Format As String
        Dim KCode As String
        Dim NumberOfRecords As Integer


        Dim line As String = sr.ReadLine
        ' A numeric first line is a header that sets the progress maximum; otherwise 100 is used
        ' and the line is read as the first record.
        If (IsNumeric(line) = True) Then
            NumberOfRecords = CInt(line)
            line = sr.ReadLine()
        Else
            NumberOfRecords = 100
        End If


        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = NumberOfRecords
        ProgressBar1.Value = 0

        AddMessage("Starting ....")
        ' ReadLine returns Nothing at the end of the file, which ends the loop. This also covers a
        ' file whose only line was the numeric header.
        Do Until line Is Nothing


            Dim po() As String


            Dim MarkerLayer As String
            ' Fields are split on every comma, with no quoting, in this order: format, key code,
            ' layer, symbol, marker layer. For example, "desc,TR,TREES,TR1," has five fields, and
            ' its empty marker layer falls back to "TREES". A comma inside a field shifts every
            ' later column.
            po = Split(line, ",")

            ' Lines with fewer than five fields are skipped without a message, and fields after
            ' the fifth are ignored.
            If UBound(po) >= 4 Then

                Format = po(0).Trim()

                KCode = po(1).Trim()
                DLayer = po(2).Trim()
                ' As in the database path, SLayer copies the layer column, so label and key layers
                ' match.
                SLayer = po(2).Trim()
                Symbol = po(3).Trim()
                MarkerLayer = po(4).Trim()




                If (MarkerLayer = "") Then MarkerLayer = SLayer

                lblProgress.Text = "Processing - Style: " & Format

                If (Symbol = "" And Trim(txtAppendMarkerNoSymbol.Text) <> "") Then MarkerLayer = Trim(MarkerLayer) & Trim(txtAppendMarkerNoSymbol.Text)
                If (Symbol <> "" And Trim(txtAppendMarkerWithSymbol.Text) <> "") Then MarkerLayer = Trim(MarkerLayer) & Trim(txtAppendMarkerWithSymbol.Text)
                If (Trim(txtAppendLabelLayer.Text) <> "") Then
                    SLayer = Trim(SLayer) & Trim(txtAppendLabelLayer.Text)
                    DLayer = Trim(DLayer) & Trim(txtAppendLabelLayer.Text)
                End If


                If (Symbol = "" And Trim(txtPrefixMarkerNoSymbol.Text) <> "") Then MarkerLayer = Trim(txtPrefixMarkerNoSymbol.Text) & MarkerLayer
                If (Symbol <> "" And Trim(txtPrefixMarkerWithSymbol.Text) <> "") Then MarkerLayer = Trim(txtPrefixMarkerWithSymbol.Text) & MarkerLayer
                If (Trim(txtPrefixLabelLayer.Text) <> "") Then
                    SLayer = Trim(txtPrefixLabelLayer.Text) & SLayer
                    DLayer = Trim(txtPrefixLabelLayer.Text) & DLayer
                End If

                If (MarkerLayer <> "") Then
                    Try
                        oAcadLayers.Item(MarkerLayer)
                    Catch ex As Exception
                        oAcadLayers.Add(MarkerLayer)
                    End Try
                End If

                If (SLayer <> "") Then
                    Try
                        oAcadLayers.Item(SLayer)
                    Catch ex As Exception
                        oAcadLayers.Add(SLayer)
                    End Try
                End If

                If (DLayer <> "") Then
                    Try
                        oAcadLayers.Item(DLayer)
                    Catch ex As Exception
                        oAcadLayers.Add(DLayer)
                    End Try
                End If


                Try
                    oAeccPointStyle = oAeccPointStyles.Item(KCode)
                Catch ex As Exception
                    oAeccPointStyle = oAeccPointStyles.Add(KCode)

                End Try


                ' Uses the same ByLayer rule as the database reader, where color index 256 means
                ' ByLayer.
                If (DLayer <> "") Then
                    oAeccPointStyle.LabelDisplayStyle2d.Layer = SLayer
                    If rbByLayer.Checked = True Then oAeccPointStyle.LabelDisplayStyle2d.Color = 256
                End If

                If (MarkerLayer <> "") Then
                    oAeccPointStyle.MarkerDisplayStyle2d.Layer = MarkerLayer
                    If rbByLayer.Checked = True Then oAeccPointStyle.MarkerDisplayStyle2d.Color = 256
                End If

                If (Trim(Symbol) <> "") Then
                    If (LoadDrawing(Symbol, DefaultPath)) Then
                        oAeccPointStyle.MarkerType = CType(2, Autodesk.AECC.Interop.Land.AeccMarkerDisplayType)
                        oAeccPointStyle.MarkerSymbolName = (Symbol)

                    Else
                        AddMessage("The symbol '" & Symbol & "' could not be added to style " & KCode)
                    End If
                End If

                Try
                    oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Item(KCode)
                Catch ex As Exception
                    oAeccPointDescriptionKey = oAeccPointDescriptionKeySet.Add(KCode)
                End Try


                oAeccPointDescriptionKey.PointStyle = oAeccPointStyle
                oAeccPointDescriptionKey.OverridePointStyle = True
                oAeccPointDescriptionKey.Layer = DLayer
                oAeccPointDescriptionKey.OverrideLayer = True
                oAeccPointDescriptionKey.Format = Format
                oAeccPointDescriptionKey.OverrideScaleParameter = False

                oAeccPointDescriptionKey.PointLabelStyle = cboPointLabelStyle.Text

            End If

            ' The bar advances for every line, including skipped ones. The cap stops Value from
            ' going past Maximum when the header count, or the default of 100, is too small.
            If (ProgressBar1.Value < (ProgressBar1.Maximum)) Then ProgressBar1.Value = ProgressBar1.Value + 1
            line = sr.ReadLine()

        Loop

        ' This message and the lines after the Try appear only when no line threw an exception.
        AddMessage("Complete !")

        Finally
            sr.Close()
        End Try


        lblProgress.Text = ""

        SaveSettings()

        oAeccPointStyle = Nothing
        oAeccPointDescriptionKeySet = Nothing
        oAeccPointDescriptionKey = Nothing

    End Sub

    ''' <summary>
    ''' ReadSettings runs after the path is placed in txtDatabase and replaces it with the saved
    ''' file, or with an empty string when none is stored.
    ''' </summary>
    Private Sub frmConvert_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load


        txtDatabase.Text = ceApp.AcadCOMApp.ActiveDocument.Path
        ReadSettings()
        LoadPointStyleDropDown()


    End Sub

    ''' <summary>
    ''' Fills the label-style choices. The key's PointLabelStyle is later taken from this combo's
    ''' Text, and selecting index 0 makes the first listed style the default.
    ''' </summary>
    Private Sub LoadPointStyleDropDown()
        Dim MyLabelStyle As Autodesk.AECC.Interop.Land.AeccLabelStyle


        Dim oPntStyles = DirectCast(ceApp.AeccCOMApp.ActiveDocument, Autodesk.AECC.Interop.UiLand.IAeccDocument).PointLabelStyles
        For Each MyLabelStyle In oPntStyles
            cboPointLabelStyle.Items.Add(MyLabelStyle.Name)
        Next
        cboPointLabelStyle.Text = (DirectCast(oPntStyles.Item(0), Autodesk.AECC.Interop.Land.IAeccLabelStyle)).Name
        cboPointLabelStyle.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Messages pile up, one per line. The first message also enables the box, which Clear disables
    ''' again.
    ''' </summary>
    Private Sub AddMessage(ByVal NewMessage As String)
        Dim OldMessage As String
        OldMessage = txtMessages.Text()

        If (OldMessage <> "") Then
            OldMessage = OldMessage & vbCrLf & NewMessage
        Else
            OldMessage = NewMessage
            txtMessages.Enabled = True
        End If
        txtMessages.Text() = OldMessage
    End Sub

    ''' <summary>
    ''' Index 0 means the database reader and any other index means the CSV reader. The same test
    ''' picks the browse filter and the label text.
    ''' </summary>
    Private Sub cmdConvert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdConvert.Click

        Dim DatabaseFile = txtDatabase.Text
        Dim SymbolsDirectory = txtDirectory.Text

        If (ComboBox1.SelectedIndex() = 0) Then
            Call GetRecordsFromDB(SymbolsDirectory, DatabaseFile)
        Else
            Call GetRecordsFromCSV(SymbolsDirectory, DatabaseFile)
        End If

    End Sub

    ''' <summary>
    ''' Passes each drawing name without its extension, because LoadDrawing rebuilds the full path
    ''' from the name and folder.
    ''' </summary>
    Private Sub LoadDrawingsInADirectory(ByVal DrawingPath As String)

        Dim Filename As String
        Dim Files() As String
        Files = IO.Directory.GetFiles(DrawingPath, "*.dwg")

        For Each Filename In Files
            If (LoadDrawing(IO.Path.GetFileNameWithoutExtension(Filename), DrawingPath) = False) Then AddMessage("The drawing '" & Filename & "' could not be added as a block")
        Next

    End Sub

    ''' <summary>
    ''' Returns True when a block named DrawingName is already defined, or when the drawing file can
    ''' be inserted as a block. Inserting brings in the block definition, and the reference is then
    ''' deleted. Returns False when the file is missing or the insert fails.
    ''' </summary>
    Private Function LoadDrawing(ByVal DrawingName As String, ByVal DrawingPath As String) As Boolean

        Dim oAcadDocument As Autodesk.AutoCAD.Interop.AcadDocument = ceApp.AcadCOMApp.ActiveDocument

        Dim InsertionPoint(2) As Double
        Dim SymbolName As String
        Dim FoundSymbol As Autodesk.AutoCAD.Interop.Common.AcadBlock = Nothing
        Dim SearchedSymbol As Autodesk.AutoCAD.Interop.Common.AcadBlock

        SymbolName = DrawingPath & "\" & DrawingName & ".dwg"

        If (IO.File.Exists(SymbolName) = False) Then Return False

        'First see if the block already exists.
        For Each SearchedSymbol In oAcadDocument.Blocks
            ' External references and names starting with "*" are skipped. Those are the special
            ' anonymous or layout blocks, so only named blocks count as a match.
            If (SearchedSymbol.IsXRef = False AndAlso SearchedSymbol.Name.Length >= 1) Then
                If (SearchedSymbol.Name.Substring(0, 1) <> "*") Then
                    If (SearchedSymbol.Name = DrawingName) Then
                        FoundSymbol = SearchedSymbol
                    End If
                End If
            End If
        Next


        Dim SymbolReference As Autodesk.AutoCAD.Interop.Common.AcadBlockReference
        SymbolReference = Nothing

        ' If the symbol is not in the cad file already, insert it.
        If (FoundSymbol Is Nothing) Then
            Try
                ' InsertionPoint is never filled, so it stays at the origin. The block is inserted
                ' at scale 1 on all axes with no rotation.
                SymbolReference = oAcadDocument.ModelSpace.InsertBlock(InsertionPoint, SymbolName, 1, 1, 1, 0)
            Catch ex As Exception
                Return False

            End Try

        End If

        If (FoundSymbol Is Nothing And SymbolReference Is Nothing) Then Return False

        ' Deleting the temporary reference leaves only the block definition behind, and the point
        ' style can then name it as its marker symbol.
        If Not (SymbolReference Is Nothing) Then SymbolReference.Delete()

        Return True


    End Function


    ''' <summary>
    ''' Resets the message box, progress bar and status label. Disabling the box lets AddMessage
    ''' enable it again on the next first message.
    ''' </summary>
    Public Sub Clear()


        txtMessages.Text() = ""
        txtMessages.Enabled = False
        ProgressBar1.Value = ProgressBar1.Minimum
        lblProgress.Text = ""

    End Sub

    ''' <summary>
    ''' The dialog starts from the current path, and its filter follows the import mode.
    ''' </summary>
    Private Sub cmdBrowseDB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowseDB.Click
        OpenFileDialog1.FileName = (txtDatabase.Text)

        If (ComboBox1.SelectedIndex() = 0) Then
            OpenFileDialog1.Filter = "Database Files (*.mdb)|*.mdb|All Files (*.*)|*.*"
        Else
            OpenFileDialog1.Filter = "Database Files (*.csv)|*.csv|All Files (*.*)|*.*"
        End If

        If (OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            txtDatabase.Text() = OpenFileDialog1.FileName
        End If
    End Sub

    ''' <summary>
    ''' The folder dialog starts at the C: drive root each time, not at the current folder.
    ''' </summary>
    Private Sub cmdBrowseBlock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowseBlock.Click


        With FolderBrowserDialog1
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = "c:\"
            .Description = "Select the source directory"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                txtDirectory.Text = .SelectedPath
            End If
        End With

    End Sub

    ''' <summary>
    ''' All values are stored as strings in one application section. Checkboxes and radio buttons
    ''' are stored as "TRUE" or "FALSE", and the import method is stored as ComboBox1's text, not
    ''' its index.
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
        If (chkAutomaticallyImport.Checked = True) Then SaveSetting("civil3dConvert", "savedsettings", "automimportall", "TRUE") Else SaveSetting("civil3dConvert", "savedsettings", "automimportall", "FALSE")
        If (rbByLayer.Checked = True) Then SaveSetting("civil3dConvert", "savedsettings", "ByLayer", "TRUE") Else SaveSetting("civil3dConvert", "savedsettings", "ByLayer", "FALSE")
        SaveSetting("civil3dConvert", "savedsettings", "importmethod", ComboBox1.Text)

    End Sub

    Public Sub ReadSettings()

        Try
            ' Any failure while restoring the import method is ignored, so loading carries on with
            ' the remaining settings.
            ComboBox1.Text = GetSetting("civil3dConvert", "savedsettings", "importmethod", "")
        Catch ex As Exception

        End Try

        txtDatabase.Text = GetSetting("civil3dConvert", "savedsettings", "file", "")
        txtDirectory.Text = GetSetting("civil3dConvert", "savedsettings", "directory", "")
        txtAppendMarkerNoSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "appendmarkernosymbol", "")
        txtPrefixMarkerNoSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "prefixmarkernosymbol", "")
        txtAppendMarkerWithSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "appendmarkerwithsymbol", "")
        txtPrefixMarkerWithSymbol.Text = GetSetting("civil3dConvert", "savedsettings", "prefixmarkerwithsymbol", "")
        txtAppendLabelLayer.Text = GetSetting("civil3dConvert", "savedsettings", "appendlabellayer", "")
        txtPrefixLabelLayer.Text = GetSetting("civil3dConvert", "savedsettings", "prefixlabellayer", "")
        ' When nothing is stored, automatic import defaults to off and ByLayer coloring defaults
        ' to on.
        If (GetSetting("civil3dConvert", "savedsettings", "automimportall", "FALSE") = "TRUE") Then
            chkAutomaticallyImport.Checked = True
        Else
            chkAutomaticallyImport.Checked = False
        End If

        If (GetSetting("civil3dConvert", "savedsettings", "ByLayer", "TRUE") = "TRUE") Then
            rbByLayer.Checked = True
        Else
            rbByBlock.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' The form is only hidden, so its field values remain on the instance.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Changes only the prompt text. The choice of reader is made again from the same index when
    ''' Convert is pressed.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If (ComboBox1.SelectedIndex() = 0) Then
            lblDBName.Text = "Select the LDD Description Key Database File (MDB File)"
        Else
            lblDBName.Text = "Select the Intermediate File with the Description Keys (CSV File)"
        End If

    End Sub
End Class
