// Host stand-in: Autodesk.AutoCAD.Interop.Common.AcadModelSpace, part of the CAD host's COM automation.
using System;

namespace Autodesk.AutoCAD.Interop.Common
{
    public partial interface AcadModelSpace
    {
        Autodesk.AutoCAD.Interop.Common.AcadTable AddTable(double[] insertionPoint, long rows, int columns, int rowHeight, int columnWidth);
        Autodesk.AutoCAD.Interop.Common.Acad3DPolyline Add3DPoly(double[] pts);
        Autodesk.AutoCAD.Interop.Common.AcadLWPolyline AddLightWeightPolyline(object plpt);
        Autodesk.AutoCAD.Interop.Common.AcadLine AddLine(object startPoint, object endPoint);
        /// <summary>
        /// Scales and rotation are whole numbers in this stub, while the COM InsertBlock takes
        /// doubles.
        /// </summary>
        Autodesk.AutoCAD.Interop.Common.AcadBlockReference InsertBlock(double[] at, string name, int xs, int ys, int zs, int rotation);
    }
}
