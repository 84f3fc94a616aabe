// Host stand-in: Autodesk.AutoCAD.ApplicationServices.DocumentExtension, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class DocumentExtension
    {
        public static object GetAcadDocument(Autodesk.AutoCAD.ApplicationServices.Document document) => document.GetAcadDocument();
    }
}
