Partial Public Class frmPipeEdit6
    Inherits System.Windows.Forms.Form

#Region "Overloaded Form Constructors"
    Public Sub New(hlpTopic As String)

        
        InitializeComponent()

        'Use to hold rows which user has clicked. These rows will be highlighted
        SelectedCellRows = New List(Of Integer)

        'Use to hold columns for which Right click Cut, Copy and  Paste is allowed
        AllowRightClickColumns = New List(Of Integer)
        ' Column indices are read after InitializeComponent has created the columns, and they are
        ' captured once here, so later column reordering is not reflected.
        AllowRightClickColumns.Add(pipeEditPipePartFamilyDropDown.Index)
        AllowRightClickColumns.Add(pipeEditPipeDiameterValue.Index)
        AllowRightClickColumns.Add(pipeEditPipeHeightValue.Index)
        AllowRightClickColumns.Add(pipeEditPipeWidthValue.Index)
        AllowRightClickColumns.Add(pipeEditPipeDiameterDropDown.Index)
        AllowRightClickColumns.Add(pipeEditSlopeDataGridViewTextBoxColumn.Index)

        ' The help topic is stored as given, with no check for Nothing or empty.
        Me.HelpTopic = (hlpTopic)
    End Sub
#End Region

#Region "Options Bar Formatting"
    ''' <summary>
    ''' Sets or Gets the message to the user
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MessageToUser() As String
        Get
            MessageToUser = lblMessageToUser.Text
        End Get
        Set(ByVal Value As String)
            ' The setter always makes the label visible, even for an empty message, and the getter
            ' returns the text whether or not it is shown.
            lblMessageToUser.Text = Value
            lblMessageToUser.Visible = True
        End Set
    End Property
#End Region

#Region "Private Properities"
    'Use to hold rows which user has clicked. These rows will be highlighted
    Private SelectedCellRows As List(Of Integer)

    'Use to hold columns for which Right click Cut, Copy and  Paste is allowed
    Private AllowRightClickColumns As List(Of Integer)

    Private DropDownBindings As New Collection()

    'When user right clicks the button is captured by  this property
    'Properties are needed because MouseEventArgs is pilled up until next call is made to the class even
    Private e_Button As MouseButtons = New MouseButtons()


#End Region

#Region "Property - Select Result Buffer"
    ''' <summary>
    ''' Assigning this property reloads the grid each time, even when the same buffer is assigned
    ''' again, so set it once per selection.
    ''' </summary>
    Public Property SelectResultBuffer() As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Get
            SelectResultBuffer = _SelectResultBuffer
        End Get
        Set(value As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
            ' The field is stored before the Nothing check, so the getter returns Nothing after a
            ' Nothing assignment.
            _SelectResultBuffer = value
            If Not (_SelectResultBuffer Is Nothing) Then

                ' The pipes must be loaded before the error count and the current network are read
                ' below, because both come from the table this call fills.
                Call Me.PipeEdit.PipeEditTable.LoadPipesFromSelectResultBuffer(_SelectResultBuffer)
                lblNoPipes.Visible = False
                ' The error label and the cmdHere button are shown together, and only when the
                ' load reported at least one error.
                If Me.PipeEdit.PipeEditTable.NumberOfErrors > 0 Then
                    lblError.Visible = True
                    Me.cmdHere.Visible = True
                Else
                    lblError.Visible = False
                    Me.cmdHere.Visible = False
                End If

                ' This reads the network from the table after the load above, so it must stay
                ' after that call.
                LoadPartFamilies(Me.PipeEdit.PipeEditTable.CurrentPipeNetwork)
            Else
                ' With no buffer, the error label and cmdHere are hidden, so no previous
                ' error state stays visible.
                lblNoPipes.Visible = True
                lblError.Visible = False
                Me.cmdHere.Visible = False
            End If
            ' These steps run whether or not a buffer was given, so the part lists and saved
            ' settings load even when no pipes were found.
            Load_All_PipeParts()
            qF_ReadDictonaryToTabSettings()
            ' The flag is set only after parts and settings are loaded, and before
            ' DoPipeEditSettings runs, so that call already sees it as True.
            IsInitializeCompleted = True
            DoPipeEditSettings()
        End Set
    End Property
#End Region

End Class
