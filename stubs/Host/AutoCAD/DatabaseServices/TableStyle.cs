// Host stand-in: Autodesk.AutoCAD.DatabaseServices.TableStyle, part of the CAD host.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class TableStyle : DBObject
    {
        public object HorizontalCellMargin { get; set; }
        public object TextHeight(string arg0) { throw new NotImplementedException(); }
        public object TextStyle(string arg0) { throw new NotImplementedException(); }
    }
}
