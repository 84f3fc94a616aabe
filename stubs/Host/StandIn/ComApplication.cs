// Host stand-in: the COM automation application object of the host and of its civil add-on. One object plays
// the CAD application and each civil application that GetInterfaceObject hands out; documents are ComDocument.
using System;
using Autodesk.AECC.Interop.UiLand;
using Autodesk.AutoCAD.Interop;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace StandIn
{
    public partial class ComApplication : AcadApplication, IAcadApplication, IAeccApplication, AeccApplication
    {
        private static AcadDocument Active => ComDocument.Of(AcApp.DocumentManager.MdiActiveDocument);
        private static void Activate(object doc) { if (doc is ComDocument d) AcApp.DocumentManager.MdiActiveDocument = d.Document; }

        /// <summary>The civil applications by ProgId ("AeccXUiLand.AeccApplication.13.0" ...): this same object.</summary>
        public object GetInterfaceObject(string progId)
        {
            if (progId != null && progId.StartsWith("AeccXUi", StringComparison.OrdinalIgnoreCase)) return this;
            throw new System.Runtime.InteropServices.COMException("Problem in loading application " + progId);
        }

        AcadDocument AcadApplication.ActiveDocument { get => Active; set => Activate(value); }
        string AcadApplication.Version { get => AcApp.Version.Major + "." + AcApp.Version.Minor; set { } }
        void AcadApplication.ZoomWindow(object corner1, object corner2) { }
        IAeccApplication IAcadApplication.GetInterfaceObject(string progId) => (IAeccApplication)GetInterfaceObject(progId);
        string IAcadApplication.Version { get => ((AcadApplication)this).Version; set { } }
        IAcadApplication IAeccApplication.Application => this;
        AcadDocument IAeccApplication.ActiveDocument { get => Active; set => Activate(value); }
        void IAeccApplication.Init(IAcadApplication acadApplication) { }
        object AeccApplication.ActiveDocument { get => Active; set => Activate(value); }
    }
}
