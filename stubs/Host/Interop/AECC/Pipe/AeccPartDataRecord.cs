// Host stand-in: the part data of the civil add-on's COM automation (AeccPartDataRecord, AeccPartDataField, part
// families, size filters and parts lists); served by the parts of Autodesk.Civil.DatabaseServices (PartData.cs).
using System.Collections;

namespace Autodesk.AECC.Interop.Pipe
{
    public partial interface AeccPartDataRecord : IEnumerable
    {
        double Count { get; set; }
        /// <summary>The field of a context (its number or enum) or of a name; an unknown one is an ArgumentException.</summary>
        AeccPartDataField FindByContext(object context);
        AeccPartDataField Item(object i);
        void Append(string description, double value);
        AeccPartDataField Find(string name);
    }

    public partial interface AeccPartDataField
    {
        int Context { get; set; }
        string ContextString { get; set; }
        string Description { get; set; }
        object Index { get; set; }
        string Name { get; set; }
        object RawDataSource { get; set; }
        object RefLookupPosition { get; set; }
        object Tag { get; set; }
        object Type { get; set; }
        string Units { get; set; }
        object Usage { get; set; }
    }

    public partial interface AeccPartFamily
    {
        object Document { get; set; }
        AeccPipeNetworkDomain Domain { get; set; }
        string Guid { get; set; }
        object Handle { get; set; }
        string Name { get; set; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        object OwnerID { get; set; }
        AeccPartSizeFilters SizeFilters { get; }
        object Type { get; set; }
    }

    public partial interface AeccPartSizeFilter
    {
        object Application { get; set; }
        object Document { get; set; }
        object Handle { get; set; }
        string Name { get; set; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        object OwnerID { get; set; }
        AeccPartDataRecord PartDataRecord { get; }
    }

    public partial interface AeccPartSizeFilters : IEnumerable
    {
        double Count { get; }
        AeccPartSizeFilter Item(object k);
    }

    public partial interface AeccPartList
    {
        object Application { get; set; }
        double Count { get; set; }
        object CreatedBy { get; set; }
        object Description { get; set; }
        object Document { get; set; }
        object Handle { get; set; }
        AeccPartFamily Item(object x);
        string Name { get; set; }
        object ObjectID { get; set; }
        object ObjectName { get; set; }
        object OwnerID { get; set; }
    }

    public partial interface AeccPartLists : IEnumerable
    {
        double Count { get; }
        AeccPartList Item(object i);
    }
}
