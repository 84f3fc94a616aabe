// Host stand-in: Autodesk.Civil.DatabaseServices.Pipe, part of the civil add-on: a straight gravity pipe given by
// its centre line, connected at each end to a structure (or to none), with its part size, flow direction and
// hydraulic and energy grade lines. The COM side (AeccPipe) is served by the same object.
using System;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbPipe", "AECC_PIPE")]
    public partial class Pipe : Part, AeccPipe
    {
        public Point3d StartPoint { get; set; }
        public Point3d EndPoint { get; set; }
        public ObjectId StartStructureId { get; set; }
        public ObjectId EndStructureId { get; set; }
        public FlowDirectionMethodType FlowDirectionMethod { get; set; }
        public double FlowRate { get; set; }
        public double HydraulicGradeLineUp { get; set; }
        public double HydraulicGradeLineDown { get; set; }
        public double EnergyGradeLineUp { get; set; }
        public double EnergyGradeLineDown { get; set; }

        /// <summary>Round pipes have an inner diameter; box sections an inner width and height (all in metres).</summary>
        public bool IsBox => Family?.Shape == "Rectangular";
        public double InnerDiameterOrWidth => IsBox ? SizeMetres((int)PartContextType.PipeInnerWidth) : SizeMetres((int)PartContextType.PipeInnerDiameter);
        public double InnerHeight => IsBox ? SizeMetres((int)PartContextType.PipeInnerHeight) : SizeMetres((int)PartContextType.PipeInnerDiameter);
        public double WallThickness => SizeMetres(406);
        public double OuterDiameterOrWidth => InnerDiameterOrWidth + 2 * WallThickness;
        object Autodesk.AECC.Interop.Pipe.AeccPipe.InnerDiameterOrWidth => InnerDiameterOrWidth;
        public double OuterHeight => InnerHeight + 2 * WallThickness;
        /// <summary>
        /// Radius is always 0 and SubEntityType is always Line, because every pipe in this stub is
        /// straight. The host also has curved pipes, whose radius is not 0.
        /// </summary>
        public double Radius => 0;
        public PartSubEntityType SubEntityType => PartSubEntityType.Line;
        public double Length2D => new Point2d(StartPoint.X, StartPoint.Y).GetDistanceTo(new Point2d(EndPoint.X, EndPoint.Y));
        public double Length3DCenterToCenter => StartPoint.DistanceTo(EndPoint);
        /// <summary>The slope in absolute value (rise or fall over run), as the host documents it.</summary>
        public double Slope => Length2D == 0 ? 0 : Math.Abs(EndPoint.Z - StartPoint.Z) / Length2D;
        public double StartInvert => StartPoint.Z - InnerHeight / 2;
        public double EndInvert => EndPoint.Z - InnerHeight / 2;
        /// <summary>The centre line runs from parameter 0 at the start to 1 at the end.</summary>
        public double StartParam => 0;
        public double EndParam => 1;
        public Point3d GetPointAtParam(double p) => StartPoint + (EndPoint - StartPoint) * p;
        public double GetParamAtPoint(Point3d pt) => Length3DCenterToCenter == 0 ? 0 : StartPoint.DistanceTo(GetClosestPointTo(pt)) / Length3DCenterToCenter;
        public Point3d GetClosestPointTo(Point3d pt)
        {
            var d = EndPoint - StartPoint; double l2 = d.DotProduct(d);
            double t = l2 == 0 ? 0 : Math.Max(0, Math.Min(1, (pt - StartPoint).DotProduct(d) / l2));
            return StartPoint + d * t;
        }
        /// <summary>Whether the flow runs from start to end.</summary>
        internal bool FlowsStartToEnd => FlowDirectionMethod != FlowDirectionMethodType.EndToStart;

        /// <summary>
        /// This stub ignores applyRules and only sets the end's structure id. In the host, true
        /// applies the part's design rules after connecting.
        /// </summary>
        public void ConnectToStructure(ConnectorPositionType end, ObjectId structureId, bool applyRules)
        {
            if (!(structureId.Target is Structure s) || s.NetworkId != NetworkId) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "the structure is not of the pipe's network");
            UpgradeOpen();
            if (end == ConnectorPositionType.Start) StartStructureId = structureId; else EndStructureId = structureId;
        }
        public void Disconnect(ConnectorPositionType end)
        {
            UpgradeOpen();
            if (end == ConnectorPositionType.Start) StartStructureId = ObjectId.Null; else EndStructureId = ObjectId.Null;
        }
        /// <summary>Keeps the inverts when the size changes: the centre line moves with the new inner height.</summary>
        private double heightBefore;
        public new void SwapPartFamilyAndSize(ObjectId familyId, ObjectId sizeId) { heightBefore = InnerHeight; base.SwapPartFamilyAndSize(familyId, sizeId); }
        protected override void OnResized()
        {
            double dz = (InnerHeight - heightBefore) / 2;
            StartPoint += new Vector3d(0, 0, dz); EndPoint += new Vector3d(0, 0, dz);
        }

        protected override System.Collections.Generic.IEnumerable<Point3d> Points() { yield return StartPoint; yield return EndPoint; }
        public override void TransformBy(Matrix3d m) { StartPoint = m.Transform(StartPoint); EndPoint = m.Transform(EndPoint); }

        /// <summary>
        /// Moves one end along the pipe's line (keeping its grade) to the centre, inside or outside wall of the structure
        /// there, or (OuterCrown) to where it is, pulled back by the offset into the pipe.
        /// </summary>
        public void AdjustEndpoint(ConnectorPositionType pipeEnd, PipeEndLocation location, double offset)
        {
            bool start = pipeEnd == ConnectorPositionType.Start;
            Point3d end = start ? StartPoint : EndPoint, other = start ? EndPoint : StartPoint;
            var dir = new Vector2d(other.X - end.X, other.Y - end.Y);
            if (dir.Length == 0) return;
            dir = dir.GetNormal();
            var s = (start ? StartStructureId : EndStructureId).Target as Structure;
            Point2d at;
            if (location == PipeEndLocation.OuterCrown || s == null) at = new Point2d(end.X, end.Y) + dir * offset;
            else
            {
                double r = location == PipeEndLocation.Center ? 0 : s.InnerDiameterOrWidth / 2 + (location == PipeEndLocation.Outside ? s.WallThickness : 0);
                at = new Point2d(s.Location.X, s.Location.Y) + dir * r;
            }
            double along = (at - new Point2d(end.X, end.Y)).DotProduct(dir);
            double grade = Length2D == 0 ? 0 : (other.Z - end.Z) / Length2D;
            var moved = new Point3d(at.X, at.Y, end.Z + grade * along);
            UpgradeOpen();
            if (start) StartPoint = moved; else EndPoint = moved;
        }
        public ObjectIdCollection GetProfileViewsDisplayingMe() => new ObjectIdCollection(ProfileViewParts().Select(p => p.ProfileViewId).Distinct().ToArray());
        public Vector3d GetSecondDerivative(double param) => new Vector3d(0, 0, 0);

        // ---- the COM face (AeccPipe) ----
        string IAeccPipe.Handle => Handle.ToString();
        long AeccPipe.ObjectID => ObjectId.OldId;
        AeccAlignment AeccPipe.Alignment { get => RefAlignmentId.Target as AeccAlignment; set { UpgradeOpen(); RefAlignmentId = DBObject.FromAcadObject(value); } }
        AeccSurface AeccPipe.Surface { get => RefSurfaceId.Target as AeccSurface; set { UpgradeOpen(); RefSurfaceId = DBObject.FromAcadObject(value); } }
        AeccGeoEntityPosition AeccPipe.StartPoint => new StandIn.ComPipeEnd(this, true);
        AeccGeoEntityPosition AeccPipe.EndPoint => new StandIn.ComPipeEnd(this, false);
        AeccStructure AeccPipe.StartStructure => StartStructureId.Target as Structure;
        AeccStructure AeccPipe.EndStructure => EndStructureId.Target as Structure;
        AeccPipeFlowDirection AeccPipe.FlowDirection
        {
            get => FlowDirectionMethod == FlowDirectionMethodType.EndToStart ? AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart :
                   FlowDirectionMethod == FlowDirectionMethodType.Bidirectional ? AeccPipeFlowDirection.aeccPipeFlowDirectionBidirectional : AeccPipeFlowDirection.aeccPipeFlowDirectionStartToEnd;
            set
            {
                UpgradeOpen();
                FlowDirectionMethod = value == AeccPipeFlowDirection.aeccPipeFlowDirectionEndToStart ? FlowDirectionMethodType.EndToStart :
                    value == AeccPipeFlowDirection.aeccPipeFlowDirectionBidirectional ? FlowDirectionMethodType.Bidirectional : FlowDirectionMethodType.StartToEnd;
            }
        }
        string AeccPipe.Description { get => Description; set { UpgradeOpen(); Description = value; } }
        public double HGLUp { get => HydraulicGradeLineUp; set { UpgradeOpen(); HydraulicGradeLineUp = value; } }
        public double HGLDown { get => HydraulicGradeLineDown; set { UpgradeOpen(); HydraulicGradeLineDown = value; } }
        public double EGLUp { get => EnergyGradeLineUp; set { UpgradeOpen(); EnergyGradeLineUp = value; } }
        public double EGLDown { get => EnergyGradeLineDown; set { UpgradeOpen(); EnergyGradeLineDown = value; } }
        double AeccPipe.Length3D => Length3DCenterToCenter;
        /// <summary>The material: the family's unless the pipe was given one.</summary>
        string AeccPipe.Material { get => Convert.ToString(PartData.Lookup("Mat")?.Value ?? ""); set { UpgradeOpen(); DataValues["Mat"] = value ?? ""; } }
        /// <summary>Cover over the outside crown against the reference surface at the ends (0 without a surface).</summary>
        double AeccPipe.MaximumCover => Covers().DefaultIfEmpty(0).Max();
        double AeccPipe.MinimumCover => Covers().DefaultIfEmpty(0).Min();
        private System.Collections.Generic.IEnumerable<double> Covers()
        {
            if (!(RefSurfaceId.Target is Autodesk.Civil.DatabaseServices.Surface s)) yield break;
            foreach (var p in new[] { StartPoint, EndPoint })
            {
                double z;
                try { z = Convert.ToDouble(s.FindElevationAtXY(p.X, p.Y)); } catch (System.Exception) { continue; }
                yield return z - (p.Z + OuterHeight / 2);
            }
        }
        AeccPartDataRecord AeccPipe.PartDataRecord => PartData;
        AeccPartFamily AeccPipe.PartFamily => Family;
        int AeccPipe.PartType => 1;
        double[] AeccPipe.PointAtParam(double p) => DBObject.ComPoint(GetPointAtParam(p));
        double AeccPipe.Slope
        {
            get => Slope;
            set { UpgradeOpen(); EndPoint = new Point3d(EndPoint.X, EndPoint.Y, StartPoint.Z + value * Length2D); }
        }
        AeccPipeStyle AeccPipe.Style { get => StyleId.Target as AeccPipeStyle; set { UpgradeOpen(); StyleId = DBObject.FromAcadObject(value); } }
        int AeccPipe.SweptShape => IsBox ? (int)AeccSweptShape.eShapeBox : (int)AeccSweptShape.eShapeCircular;
        /// <summary>
        /// Does nothing in this stub. In the host, Update regenerates the object's display.
        /// </summary>
        void AeccPipe.Update() { }
        object AeccPipe.this[double index] => throw new NotImplementedException("pipe properties by number");
        void AeccPipe.GetXData(string app, out object types, out object values)
        {
            var rb = GetXDataForApplication(app);
            types = rb?.AsArray().Select(t => t.TypeCode).ToArray();
            values = rb?.AsArray().Select(t => t.Value).ToArray();
        }
        void AeccPipe.SetXData(short[] codes, object[] values) => XData = new ResultBuffer(codes.Select((c, i) => new TypedValue(c, values[i])).ToArray());
        /// <summary>Takes the size of the family (by its GUID) whose inner diameter or width is nearest to, or the first not below, the one asked for.</summary>
        void AeccPipe.ResizeByInnerDiaOrWidth(string guid, double inner, bool useClosest)
        {
            var fam = PartsCatalogue.Lists(Database).SelectMany(l => l.Families).FirstOrDefault(f => f.Guid == guid) ?? throw new ArgumentException("no part family " + guid);
            var sizes = fam.Sizes.Select(s => (s, w: (fam.Shape == "Rectangular" ? s.SizeDataRecord.Number((int)PartContextType.PipeInnerWidth) : s.SizeDataRecord.Number((int)PartContextType.PipeInnerDiameter)) / 1000)).ToList();
            var pick = useClosest ? sizes.OrderBy(x => Math.Abs(x.w - inner)).FirstOrDefault() : sizes.Where(x => x.w >= inner - 1e-9).OrderBy(x => x.w).FirstOrDefault();
            if (pick.s == null) throw new ArgumentException("no size of " + fam.Name + " fits " + inner);
            SwapPartFamilyAndSize(fam.ObjectId, pick.s.ObjectId);
        }
        void AeccPipe.SwapPartFamilyAndSize(string guid, AeccPartSizeFilter size)
        {
            var s = (PartSize)size;
            if (s.Family?.Guid != guid) throw new ArgumentException("the size is not of family " + guid);
            SwapPartFamilyAndSize(s.OwnerId, s.ObjectId);
        }
    }
}
