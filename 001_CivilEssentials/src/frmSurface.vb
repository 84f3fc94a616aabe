' Declares the designer half of a Windows Forms dialog for working with Civil 3D surfaces, sites
' and parcels. It holds the dialog's controls: tabs, drop-downs for surface, style, site and
' parcel, a parcel list with edit buttons, sampling and depth options, output choices, and a
' progress bar. It also holds public fields for Civil 3D COM interop objects (application,
' document, site, alignments, surfaces, parcels), so code outside the form can read and set them.
' Disposal releases the designer component container before the base form tears down.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports MapApp 'https://help.autodesk.com/view/OARX/2026/ENU/?query=autocad.net
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmSurface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The WithEvents control fields below stay Nothing until InitializeComponent assigns them, so
    ''' it runs first in the constructor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is True only on an explicit Dispose call, not from the finalizer, so
        ' only then are managed components released; components can be Nothing when the form has
        ' none.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths so the base form always frees its window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new control to the
    ''' field moves those handlers to it.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtOutputSurf As System.Windows.Forms.TextBox
    Friend WithEvents cboSurf As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSurfaceStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents fraParcel As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFile As System.Windows.Forms.Button
    Friend WithEvents cboSite As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdDel As System.Windows.Forms.Button
    Friend WithEvents cmdAppend As System.Windows.Forms.Button
    Friend WithEvents cmdChange As System.Windows.Forms.Button
    Friend WithEvents cmdSort As System.Windows.Forms.Button
    Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboParcel As System.Windows.Forms.ComboBox
    Friend WithEvents lstParcel As System.Windows.Forms.ListBox
    Friend WithEvents chkKeepPL As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboOverallSite As System.Windows.Forms.ComboBox
    Friend WithEvents chkProcessOverallParcel As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboOverallParcel As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtOverallDepth As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSampleObjects As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseExistingSurfaceTriangle As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtGridFactor As System.Windows.Forms.TextBox
    Friend WithEvents chkSampleGrid As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbCreateAeccPoints As System.Windows.Forms.RadioButton
    Friend WithEvents rbCreatePointFile As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Despite its txt prefix this is a NumericUpDown, so its number comes from the Decimal Value
    ''' property rather than from Text.
    ''' </summary>
    Friend WithEvents txtDepth As System.Windows.Forms.NumericUpDown
    Friend WithEvents objcls As System.Windows.Forms.ProgressBar
    Friend WithEvents objclsLabel As System.Windows.Forms.Label

    Private TPFileName As String
    ''' <summary>
    ''' Const members are implicitly Shared in VB, so this and the constants below are read as
    ''' frmSurface.Name without an instance, and branches on this flag are fixed when compiled.
    ''' </summary>
    Public Const DDebugLocal As Boolean = True

    ''' <summary>
    ''' These public interop fields are not set anywhere in this file.
    ''' </summary>
    Public AeccApp As AeccApplication

    Public gDocument As AeccDocument
    Public gSite As AeccSite
    Public Alns As AeccAlignments
    Public Aln As AeccAlignment
    Public rnAln As AeccAlignment
    Public Sfs As Autodesk.AECC.Interop.Land.AeccSurfaces
    Public Const DefaultParcelName As String = "ManyArea.srf"
    Public Pcs As Autodesk.AECC.Interop.Land.AeccParcels
    Public Const mindelta As Double = 0.000001
    Public ParcelSurfFileName As String
    ''' <summary>
    ''' Dim at class level is Private, and Long here is a 64-bit integer.
    ''' </summary>
    Dim maxlngcnt As Long
End Class
