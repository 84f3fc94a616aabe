// Host stand-in: Autodesk.Civil.DatabaseServices.Network, part of the civil add-on: a gravity pipe network, the
// pipes and structures whose NetworkId it is, the parts list it takes parts from and the templates that name new
// parts. The COM side (AeccPipeNetwork) is served by the same object.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Pipe;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.Civil.ApplicationServices;

namespace Autodesk.Civil.DatabaseServices
{
    [RXName("AeccDbPipeNetwork", "AECC_NETWORK")]
    public partial class Network : Entity, AeccPipeNetwork
    {
        public string Name { get; set; } = "";
        public ObjectId PartsListId { get; set; }
        public ObjectId ReferenceAlignmentId { get; set; }
        public ObjectId ReferenceSurfaceId { get; set; }
        public string StructureNameTemplate { get; set; } = "Structure - (<[Next Counter(CP)]>)";
        public string PipeNameTemplate { get; set; } = "Pipe - (<[Next Counter(CP)]>)";
        /// <summary>True for a data-shortcut reference to a network of another drawing.</summary>
        public bool IsReferenceObject { get; set; }

        internal List<Pipe> PipeList => Database.Live<Pipe>().Where(p => p.NetworkId == ObjectId).OrderBy(p => p.ObjectId.OldId).ToList();
        internal List<Structure> StructureList => Database.Live<Structure>().Where(s => s.NetworkId == ObjectId).OrderBy(s => s.ObjectId.OldId).ToList();
        public ObjectIdCollection GetPipeIds() => new ObjectIdCollection(PipeList.Select(p => p.ObjectId).ToArray());
        public ObjectIdCollection GetStructureIds() => new ObjectIdCollection(StructureList.Select(s => s.ObjectId).ToArray());
        internal PartsList PartsList => PartsListId.Target as PartsList ?? PartsCatalogue.Lists(Database).First();

        /// <summary>A new network of the drawing with a name no other network has.</summary>
        public static ObjectId Create(CivilDocument doc, string name)
        {
            var db = doc.Database;
            if (string.IsNullOrEmpty(name)) throw new ArgumentException("a network needs a name");
            if (db.Live<Network>().Any(n => string.Equals(n.Name, name, StringComparison.OrdinalIgnoreCase)))
                throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.DuplicateKey, "a network named " + name + " exists");
            var net = new Network { Name = name, PartsListId = PartsCatalogue.Lists(db).First().ObjectId };
            return Add(db, net);
        }

        private static ObjectId Add(Database db, Entity e)
        {
            var id = ((BlockTableRecord)db.ModelSpaceId.Target).AppendEntity(e);
            db.TransactionManager.AddNewlyCreatedDBObject(e, true);
            return id;
        }

        /// <summary>The name a template gives the next part: its counter is one above the largest number of the network's parts named by it.</summary>
        internal string NextName(string template, IEnumerable<Part> parts)
        {
            const string counter = "<[Next Counter(CP)]>";
            if (!template.Contains(counter)) return template;
            var names = new HashSet<string>(parts.Select(p => p.Name), StringComparer.OrdinalIgnoreCase);
            int n = 1;
            while (names.Contains(template.Replace(counter, n.ToString()))) n++;
            return template.Replace(counter, n.ToString());
        }

        private void CheckPart(ObjectId familyId, ObjectId sizeId, DomainType domain)
        {
            if (!(familyId.Target is PartFamily f) || f.Domain != domain) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "not a " + domain + " part family");
            if (!(sizeId.Target is PartSize s) || s.OwnerId != familyId) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput, "the size is not of family " + f.Name);
        }

        /// <summary>
        /// applyRules is ignored in this stub, which only checks the family and size, names the
        /// pipe and appends it to model space; in the civil add-on, true applies the network's pipe
        /// rules to the new pipe.
        /// </summary>
        public void AddLinePipe(ObjectId familyId, ObjectId sizeId, LineSegment3d line, ref ObjectId newPipeId, bool applyRules)
        {
            CheckPart(familyId, sizeId, DomainType.Pipe);
            var p = new Pipe { NetworkId = ObjectId, PartFamilyId = familyId, PartSizeId = sizeId, StartPoint = line.StartPoint, EndPoint = line.EndPoint, Layer = Layer };
            p.SizeName = ((PartSize)sizeId.Target).Name;
            p.Name = NextName(PipeNameTemplate, PipeList);
            newPipeId = Add(Database, p);
        }

        /// <summary>
        /// applyRules is ignored in this stub, which sets rim and sump elevations both to the
        /// location's Z; in the civil add-on, true applies the network's structure rules to the new
        /// structure.
        /// </summary>
        public void AddStructure(ObjectId familyId, ObjectId sizeId, Point3d location, double rotation, ref ObjectId newStructureId, bool applyRules)
        {
            CheckPart(familyId, sizeId, DomainType.Structure);
            var s = new Structure { NetworkId = ObjectId, PartFamilyId = familyId, PartSizeId = sizeId, Location = location, Rotation = rotation, RimElevation = location.Z, SumpElevation = location.Z, Layer = Layer };
            s.SizeName = ((PartSize)sizeId.Target).Name;
            s.Name = NextName(StructureNameTemplate, StructureList);
            newStructureId = Add(Database, s);
        }

        // ---- the COM face (AeccPipeNetwork) ----
        string AeccPipeNetwork.Name { get => Name; set { UpgradeOpen(); Name = value; } }
        AeccPipes AeccPipeNetwork.Pipes => new StandIn.ComPipes(PipeList);
        AeccStructures AeccPipeNetwork.Structures => new StandIn.ComStructures(StructureList);
        AeccPartList AeccPipeNetwork.ReferencePartList => PartsList;
        string AeccPipeNetwork.Handle => Handle.ToString();
        long AeccPipeNetwork.ObjectID => ObjectId.OldId;
    }
}
