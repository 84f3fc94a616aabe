// Host stand-in: Autodesk.Civil.DatabaseServices.Structure, part of the civil add-on: a manhole, catch basin or
// null structure at a location, with its rim, sump and the sump depth it keeps; its pipes are the pipes of its network
// whose start or end it is. The COM side (AeccStructure) is served by the same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbStructure", "AECC_STRUCTURE")]
    public partial class Structure : Part, AeccStructure
    {
        public Point3d Location { get; set; }
        public double RimElevation { get; set; }
        public double SumpElevation { get; set; }
        public double Rotation { get; set; }
        public AeccStructureControlSumpBy ControlSumpBy { get; set; } = AeccStructureControlSumpBy.aeccDepth;
        /// <summary>Persisted: the kind of structure when set; otherwise it follows the family.</summary>
        [Persisted] internal string PartTypeName { get; set; } = "";
        public override PartType PartType
        {
            get => PartTypeName.Length > 0 ? (PartType)Enum.Parse(typeof(PartType), PartTypeName) :
                   Family?.Shape == "Null" ? PartType.StructNull : Family?.Shape == "Rectangular" ? PartType.StormInletOutletStructure : PartType.StormJunctionStructure;
            set => PartTypeName = value.ToString();
        }
        public bool IsNull => PartType == PartType.StructNull || PartType == PartType.NullStructure;
        public BoundingShapeType BoundingShape => IsNull ? BoundingShapeType.Undefined : Family?.Shape == "Rectangular" ? BoundingShapeType.Box : BoundingShapeType.Cylinder;
        public double InnerDiameterOrWidth => Family?.Shape == "Rectangular" ? SizeMetres((int)PartContextType.StructInnerWidth) : SizeMetres((int)PartContextType.StructInnerDiameter);
        public double InnerLength => Family?.Shape == "Rectangular" ? SizeMetres((int)PartContextType.StructInnerLength) : SizeMetres((int)PartContextType.StructInnerDiameter);
        public double WallThickness => SizeMetres(406);

        /// <summary>The network's pipes that start or end here, in the order they were added.</summary>
        internal List<Pipe> Pipes => Database == null ? new List<Pipe>() :
            Database.Live<Pipe>().Where(p => p.StartStructureId == ObjectId || p.EndStructureId == ObjectId).OrderBy(p => p.ObjectId.OldId).ToList();
        public int ConnectedPipesCount => Pipes.Count;
        public ObjectId ConnectedPipe(int i) => Pipes[i].ObjectId;
        /// <summary>Whether the pipe at a position flows into this structure.</summary>
        public bool IsConnectedPipeFlowingIn(int i) { var p = Pipes[i]; return p.FlowsStartToEnd ? p.EndStructureId == ObjectId : p.StartStructureId == ObjectId; }
        public bool IsConnectedPipeFlowingOut(int i) => !IsConnectedPipeFlowingIn(i);
        /// <summary>The lowest invert of the pipes here, or the rim when none is connected.</summary>
        internal double LowestInvert => Pipes.Select(p => p.StartStructureId == ObjectId ? p.StartInvert : p.EndInvert).DefaultIfEmpty(RimElevation).Min();
        /// <summary>Persisted: the sump's depth below the lowest invert, which the structure keeps (set with the depth or by a new
        /// sump elevation through the COM face; a drawing that gives none keeps the depth it is drawn with); until it has one it is
        /// worked out from the pipes.</summary>
        private double depth = double.NaN;
        [Persisted] public double SumpDepth { get => double.IsNaN(depth) ? LowestInvert - SumpElevation : depth; set => depth = value; }

        protected override IEnumerable<Point3d> Points() { yield return Location; }
        public override void TransformBy(Matrix3d m) { Location = m.Transform(Location); }

        // ---- the COM face (AeccStructure) ----
        string AeccStructure.Name { get => Name; set { UpgradeOpen(); Name = value; } }
        string AeccStructure.Description { get => Description; set { UpgradeOpen(); Description = value; } }
        string AeccStructure.Handle => Handle.ToString();
        long AeccStructure.ObjectID => ObjectId.OldId;
        string AeccStructure.ObjectName => "AeccDbStructure";
        AeccAlignment AeccStructure.Alignment { get => RefAlignmentId.Target as AeccAlignment; set { UpgradeOpen(); RefAlignmentId = DBObject.FromAcadObject(value); } }
        AeccSurface AeccStructure.Surface { get => RefSurfaceId.Target as AeccSurface; set { UpgradeOpen(); RefSurfaceId = DBObject.FromAcadObject(value); } }
        AeccStructureBoundingShape AeccStructure.BoundingShape => BoundingShape == BoundingShapeType.Box ? AeccStructureBoundingShape.aeccStructureBoundingShapeBox :
            BoundingShape == BoundingShapeType.Cylinder ? AeccStructureBoundingShape.aeccStructureBoundingShapeCylinder : AeccStructureBoundingShape.aeccStructureBoundingShapeUndefined;
        AeccPipe AeccStructure.ConnectedPipe(int i) => Pipes[i];
        AeccPipe AeccStructure.ConnectedPipes(int i) => Pipes[i];
        AeccStructureStyle AeccStructure.Style { get => StyleId.Target as AeccStructureStyle; set { UpgradeOpen(); StyleId = DBObject.FromAcadObject(value); } }
        AeccPipe AeccStructure.this[int i] => Pipes[i];
        int AeccStructure.ConnectedPipesCount => ConnectedPipesCount;
        string AeccStructure.ConnectedPipeNames => string.Join(",", Pipes.Select(p => p.Name));
        AeccStructureControlSumpBy AeccStructure.ControlSumpBy { get => ControlSumpBy; set { UpgradeOpen(); ControlSumpBy = value; } }
        AeccPartDataRecord AeccStructure.PartDataRecord => PartData;
        AeccPartFamily AeccStructure.PartFamily => Family;
        int AeccStructure.PartType => IsNull ? 101 : 100;
        AeccGeoEntityPosition AeccStructure.Position => new StandIn.ComStructurePosition(this);
        /// <summary>A depth-controlled structure puts its sump at the lowest invert less its sump depth.</summary>
        void AeccStructure.ResizeByPipeDepths() { if (ControlSumpBy == AeccStructureControlSumpBy.aeccDepth) { UpgradeOpen(); SumpElevation = LowestInvert - SumpDepth; } }
        void AeccStructure.ResizeJunctionStructureByRimAndSumpElevations(string guid, double rim, double sump) { UpgradeOpen(); RimElevation = rim; SumpElevation = sump; SumpDepth = LowestInvert - sump; }
        double AeccStructure.RimElevation { get => RimElevation; set { UpgradeOpen(); RimElevation = value; } }
        double AeccStructure.Rotation { get => Rotation; set { UpgradeOpen(); Rotation = value; } }
        double AeccStructure.StructureDiameterOrWidth => InnerDiameterOrWidth + 2 * WallThickness;
        double AeccStructure.StructureInnerDiameterOrWidth => InnerDiameterOrWidth;
        double AeccStructure.StructureLength => InnerLength + 2 * WallThickness;
        double AeccStructure.StructureHeight => RimElevation - SumpElevation;
        double AeccStructure.SumpDepth { get => SumpDepth; set { UpgradeOpen(); SumpDepth = value; SumpElevation = LowestInvert - value; } }
        double AeccStructure.SumpElevation { get => SumpElevation; set { UpgradeOpen(); SumpElevation = value; SumpDepth = LowestInvert - value; } }
        /// <summary>Sets the part data field of that description, adding it when the part has none.</summary>
        void AeccStructure.SetUdpProperty(string description, string value)
        {
            var rec = PartData;
            var f = rec.Fields.FirstOrDefault(x => string.Equals(x.Description, description, StringComparison.OrdinalIgnoreCase));
            UpgradeOpen();
            DataValues[f?.Name ?? description] = value ?? "";
        }
        void AeccStructure.Update() { }
    }
}
