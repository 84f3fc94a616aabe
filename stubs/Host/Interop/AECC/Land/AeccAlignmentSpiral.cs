// Host stand-in: Autodesk.AECC.Interop.Land.AeccAlignmentSpiral, part of the civil add-on's COM automation.
using System;

namespace Autodesk.AECC.Interop.Land
{
    public partial interface AeccAlignmentSpiral
    {
        /// <summary>
        /// Declares the spiral members that callers use, each one readable and writable.
        /// </summary>
        object Direction { get; set; }
        object EntityBefore { get; set; }
        int Id { get; set; }
        object Length { get; set; }
        object RadiusIn { get; set; }
        object RadiusOut { get; set; }
        double SPIEasting { get; set; }
        double SPINorthing { get; set; }
        object SpiralType { get; set; }
        double StartEasting { get; set; }
        double StartingStation { get; set; }
        double StartNorthing { get; set; }
    }
}
