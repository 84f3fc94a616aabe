' Two plain data holders with get and set properties and no other logic. UDPTotals keeps four
' numeric values for pipes and four for structures, along with a pipe run name and a structure
' reference. UDPNames keeps four pipe names and four structure names as strings. Nothing in either
' class links a value to a name, so any pairing by numeric suffix is left to the code that fills
' them.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.AECC.Interop.Pipe


Public Class UDPTotals
    ''' <summary>
    ''' All eight Double fields start at 0, so reading a total before it is ever set gives 0 rather
    ''' than an error.
    ''' </summary>
    Private _UDPTotalPipeUDPValue1 As Double
    Private _UDPTotalPipeUDPValue2 As Double
    Private _UDPTotalPipeUDPValue3 As Double
    Private _UDPTotalPipeUDPValue4 As Double
    Private _UDPTotalStructureUDPValue1 As Double
    Private _UDPTotalStructureUDPValue2 As Double
    Private _UDPTotalStructureUDPValue3 As Double
    Private _UDPTotalStructureUDPValue4 As Double
    ''' <summary>
    ''' This starts as Nothing until a caller sets it.
    ''' </summary>
    Private _PipeRunName As String
    ''' <summary>
    ''' This holds a COM interop structure object from the pipe network API. The class stores only
    ''' the reference and never releases it.
    ''' </summary>
    Private _LastStructure As AeccStructure

    ''' <summary>
    ''' A Property with no access modifier is Public in a class, like every property here. The
    ''' setter stores the value unchecked, so negative or NaN totals are kept as given.
    ''' </summary>
    Property UDPTotalPipeUDPValue1() As Double
        Get
            Return _UDPTotalPipeUDPValue1
        End Get
        Set(ByVal value As Double)
            _UDPTotalPipeUDPValue1 = value
        End Set
    End Property

    Property UDPTotalPipeUDPValue2() As Double
        Get
            Return _UDPTotalPipeUDPValue2
        End Get
        Set(ByVal value As Double)
            _UDPTotalPipeUDPValue2 = value
        End Set
    End Property

    Property UDPTotalPipeUDPValue3() As Double
        Get
            Return _UDPTotalPipeUDPValue3
        End Get
        Set(ByVal value As Double)
            _UDPTotalPipeUDPValue3 = value
        End Set
    End Property

    Property UDPTotalPipeUDPValue4() As Double
        Get
            Return _UDPTotalPipeUDPValue4
        End Get
        Set(ByVal value As Double)
            _UDPTotalPipeUDPValue4 = value
        End Set
    End Property

    ''' <summary>
    ''' Structure values are kept in separate fields from pipe values, so setting one never changes
    ''' the other.
    ''' </summary>
    Property UDPTotalStructureUDPValue1() As Double
        Get
            Return _UDPTotalStructureUDPValue1
        End Get
        Set(ByVal value As Double)
            _UDPTotalStructureUDPValue1 = value
        End Set
    End Property

    Property UDPTotalStructureUDPValue2() As Double
        Get
            Return _UDPTotalStructureUDPValue2
        End Get
        Set(ByVal value As Double)
            _UDPTotalStructureUDPValue2 = value
        End Set
    End Property

    Property UDPTotalStructureUDPValue3() As Double
        Get
            Return _UDPTotalStructureUDPValue3
        End Get
        Set(ByVal value As Double)
            _UDPTotalStructureUDPValue3 = value
        End Set
    End Property

    Property UDPTotalStructureUDPValue4() As Double
        Get
            Return _UDPTotalStructureUDPValue4
        End Get
        Set(ByVal value As Double)
            _UDPTotalStructureUDPValue4 = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing and empty strings are both stored as given, with no validation.
    ''' </summary>
    Property PipeRunName() As String
        Get
            Return _PipeRunName
        End Get
        Set(ByVal value As String)
            _PipeRunName = value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the reference without comparing it to the old one or releasing the old
    ''' one.
    ''' </summary>
    Property LastStructure() As AeccStructure
        Get
            Return _LastStructure
        End Get
        Set(ByVal value As AeccStructure)
            _LastStructure = value
        End Set
    End Property

End Class

''' <summary>
''' This class holds names only and has no constructor, so all eight fields start as Nothing. Code
''' that builds lookups from these names must allow for slots that were never set.
''' </summary>
Public Class UDPNames
    Private _PipeUDPName1 As String
    Private _PipeUDPName2 As String
    Private _PipeUDPName3 As String
    Private _PipeUDPName4 As String
    Private _StructureUDPName1 As String
    Private _StructureUDPName2 As String
    Private _StructureUDPName3 As String
    Private _StructureUDPName4 As String

    ''' <summary>
    ''' The name is stored exactly as given, with no change to case or spacing.
    ''' </summary>
    Property PipeUDPName1() As String
        Get
            Return _PipeUDPName1
        End Get
        Set(ByVal value As String)
            _PipeUDPName1 = value
        End Set
    End Property

    Property PipeUDPName2() As String
        Get
            Return _PipeUDPName2
        End Get
        Set(ByVal value As String)
            _PipeUDPName2 = value
        End Set
    End Property

    Property PipeUDPName3() As String
        Get
            Return _PipeUDPName3
        End Get
        Set(ByVal value As String)
            _PipeUDPName3 = value
        End Set
    End Property

    Property PipeUDPName4() As String
        Get
            Return _PipeUDPName4
        End Get
        Set(ByVal value As String)
            _PipeUDPName4 = value
        End Set
    End Property

    ''' <summary>
    ''' The structure names follow the same pattern as the pipe names and are kept separately from
    ''' them.
    ''' </summary>
    Property StructureUDPName1() As String
        Get
            Return _StructureUDPName1
        End Get
        Set(ByVal value As String)
            _StructureUDPName1 = value
        End Set
    End Property

    Property StructureUDPName2() As String
        Get
            Return _StructureUDPName2
        End Get
        Set(ByVal value As String)
            _StructureUDPName2 = value
        End Set
    End Property

    Property StructureUDPName3() As String
        Get
            Return _StructureUDPName3
        End Get
        Set(ByVal value As String)
            _StructureUDPName3 = value
        End Set
    End Property

    Property StructureUDPName4() As String
        Get
            Return _StructureUDPName4
        End Get
        Set(ByVal value As String)
            _StructureUDPName4 = value
        End Set
    End Property
End Class
