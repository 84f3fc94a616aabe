Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms

Module PartExtensions
    ''' <summary>
    ''' Add all partdata UDPs that are not avaliable in the PNUDP list yet and returns the complete list.
    ''' </summary>
    ''' <param name="partToProcess"> The part to process.</param>
    ''' <returns>The list of all defined UDP pipes plus those existing in the part</returns>
    ''' <remarks>
    ''' The part is assumed to be a Pipe or a Structure</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetPipeNetworkUDPList(partToProcess As Part) As List(Of PipeNetworkUDP)

        ' This is the list obtained from Initialization, not a copy made here, so the Add below
        ' appends to it.
        Dim pnudpList As List(Of PipeNetworkUDP)
        Dim pnudplistNames As New List(Of String)

        ' Every non-pipe part type uses the structure list.
        If partToProcess.PartType = PartType.Pipe Then
            pnudpList = Initialization.UDPPipeValues
        Else
            pnudpList = Initialization.UDPStructureValues
        End If

        For Each tp As PipeNetworkUDP In pnudpList
            ' Contexts are compared in lower case, so a part field differing only by case from a
            ' listed one is not added.
            pnudplistNames.Add(tp.Context.ToLower)
        Next

        ' pnudplistNames is not updated in this loop, so only the predefined contexts are checked.
        For Each dataField As Autodesk.Civil.DatabaseServices.PartDataField In partToProcess.PartData.GetAllDataFields
            If Not pnudplistNames.Contains(dataField.ContextString.ToLower) Then
                'ADD TO LIST OF UDPS
                Dim p As New PipeNetworkUDP
                p.Context = dataField.ContextString
                p.DataType = dataField.DataType
                p.Desc = dataField.Description
                p.Index = dataField.Index
                p.Internal = False
                p.IsInletOutletStructure = partToProcess.PartType = PartType.StormInletOutletStructure
                p.IsJunctionStructure = partToProcess.PartType = PartType.StormJunctionStructure
                p.IsPipeUDP = partToProcess.PartType = PartType.Pipe
                ' True for every part type except Pipe, including both storm structure kinds
                ' flagged above.
                p.IsStructureUDP = partToProcess.PartType <> PartType.Pipe
                p.Name = dataField.Name
                ' Groups the entries added here apart from the predefined ones.
                p.SortGroupName = "From Part"
                p.Unit = dataField.Units
                p.Usage = ""
                p.Visible = True
                pnudpList.Add(p)
            End If
        Next
        Return pnudpList
    End Function

End Module
