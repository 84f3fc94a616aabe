#Region "Imports"
Imports System.Reflection
Imports Autodesk.Civil.DatabaseServices
#End Region 'Imports
Module PartExtensions
    ''' <summary>
    ''' Returns the known pipe or structure UDP list with appended entries for part data fields
    ''' whose context it lacks. Every non-pipe part type uses the structure list.
    ''' </summary>
    Public Function GetPipeNetworkUDPList(ByVal partToProcess As Part) As List(Of PipeNetworkUDP)

        Dim listToReturnTo As List(Of PipeNetworkUDP)
        Dim uDPUDPContexts As New List(Of String)

        'for each structure type part,
        'Get the list of native UDP values
        'just get them
        If partToProcess.PartType = PartType.Pipe Then
            listToReturnTo = Initialization.UDPPipeValues
        Else
            listToReturnTo = Initialization.UDPStructureValues
        End If

        'get native/default UDPs from the file out from the Part
        For Each udp In listToReturnTo
            ' Contexts are lowercased on both sides, so matching ignores case.
            uDPUDPContexts.Add(udp.Context.ToLower())
        Next

        'go get the UDPs out of the part's data.
        For Each d As Autodesk.Civil.DatabaseServices.PartDataField In partToProcess.PartData.GetAllDataFields
            'for each datafield, see if it matches for the part.
            'if not, add it to the list as a PipeNetworkUDP object.
            If Not uDPUDPContexts.Contains(d.ContextString.ToLower) Then

                ' Fields taken from the part are marked not internal, visible, and grouped under
                ' "From Part".
                Dim tempPartUDP As New PipeNetworkUDP
                tempPartUDP.Context = d.ContextString
                tempPartUDP.DataType = d.DataType
                tempPartUDP.Desc = d.Description
                tempPartUDP.Index = d.Index
                tempPartUDP.Internal = False
                tempPartUDP.IsInletOutletStructure = partToProcess.PartType = PartType.StructInletOutlet
                tempPartUDP.IsJunctionStructure = partToProcess.PartType = PartType.StructJunction
                tempPartUDP.IsPipeUDP = partToProcess.PartType = PartType.Pipe
                tempPartUDP.IsStructureUDP = Not partToProcess.PartType = PartType.Pipe
                tempPartUDP.Name = d.Name
                tempPartUDP.SortGroupName = "From Part"
                tempPartUDP.Unit = d.Units
                tempPartUDP.Usage = ""
                tempPartUDP.Visible = True

                listToReturnTo.Add(tempPartUDP)

            End If

        Next

        'return the list of native UDPs. 
        Return listToReturnTo

    End Function

End Module
