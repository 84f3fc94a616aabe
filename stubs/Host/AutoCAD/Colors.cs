// Host stand-in: entity colours (by layer, by block, colour index or true colour).
using System;

namespace Autodesk.AutoCAD.Colors
{
    public enum ColorMethod { ByLayer = 192, ByBlock = 193, ByColor = 194, ByAci = 195, None = 200 }

    public sealed partial class Color
    {
        private Color(ColorMethod method, short index, byte r, byte g, byte b) { ColorMethod = method; ColorIndex = index; Red = r; Green = g; Blue = b; }
        public ColorMethod ColorMethod { get; }
        /// <summary>The colour index: 256 by layer, 0 by block, 1 to 255 an index colour.</summary>
        public short ColorIndex { get; }
        public byte Red { get; }
        public byte Green { get; }
        public byte Blue { get; }
        public bool IsByLayer => ColorMethod == ColorMethod.ByLayer;
        public bool IsByBlock => ColorMethod == ColorMethod.ByBlock;
        public bool IsByAci => ColorMethod == ColorMethod.ByAci;
        public static Color FromColorIndex(ColorMethod method, short index)
        {
            if (method == ColorMethod.ByLayer) index = 256;
            else if (method == ColorMethod.ByBlock) index = 0;
            var (r, g, b) = AciToRgb(index);
            return new Color(method, index, r, g, b);
        }
        public static Color FromRgb(byte red, byte green, byte blue) => new Color(ColorMethod.ByColor, NearestIndex(red, green, blue), red, green, blue);
        public System.Drawing.Color ColorValue => System.Drawing.Color.FromArgb(Red, Green, Blue);
        public string ColorName => IsByLayer ? "BYLAYER" : IsByBlock ? "BYBLOCK" : ColorMethod == ColorMethod.ByColor ? $"{Red},{Green},{Blue}" : ColorIndex.ToString();
        public string ColorNameForDisplay => ColorName;
        public override string ToString() => ColorName;
        public override bool Equals(object o) => o is Color c && c.ColorMethod == ColorMethod && c.ColorIndex == ColorIndex && c.Red == Red && c.Green == Green && c.Blue == Blue;
        public override int GetHashCode() => ColorIndex ^ (Red << 8) ^ (Green << 16) ^ (Blue << 24);
        public static bool operator ==(Color a, Color b) => a is null ? b is null : a.Equals(b);
        public static bool operator !=(Color a, Color b) => !(a == b);

        // the first nine index colours; the rest are shaded from the hue wheel of 10..249 and the greys of 250..255
        private static readonly (byte, byte, byte)[] basic = { (0, 0, 0), (255, 0, 0), (255, 255, 0), (0, 255, 0), (0, 255, 255), (0, 0, 255), (255, 0, 255), (255, 255, 255), (128, 128, 128), (192, 192, 192) };
        /// <summary>
        /// Index colours 10 to 249 are computed from a hue formula here, so their Red, Green and
        /// Blue may not match AutoCAD's own palette for the same index.
        /// </summary>
        private static (byte, byte, byte) AciToRgb(short i)
        {
            if (i >= 0 && i <= 9) return basic[i];
            if (i >= 250 && i <= 255) { var v = (byte)(51 + (i - 250) * 40.8); return (v, v, v); }
            if (i < 10 || i > 249) return (255, 255, 255);
            double hue = ((i - 10) / 10) * 15.0; bool odd = i % 2 == 1; int shade = (i % 10) / 2;
            double val = new[] { 1.0, 0.8, 0.6, 0.5, 0.3 }[shade], sat = odd ? 0.5 : 1.0;
            double c = val * sat, x = c * (1 - Math.Abs(hue / 60 % 2 - 1)), m = val - c;
            double r = 0, g = 0, b = 0;
            if (hue < 60) (r, g, b) = (c, x, 0); else if (hue < 120) (r, g, b) = (x, c, 0); else if (hue < 180) (r, g, b) = (0, c, x);
            else if (hue < 240) (r, g, b) = (0, x, c); else if (hue < 300) (r, g, b) = (x, 0, c); else (r, g, b) = (c, 0, x);
            return ((byte)((r + m) * 255), (byte)((g + m) * 255), (byte)((b + m) * 255));
        }
        private static short NearestIndex(byte r, byte g, byte b)
        {
            short best = 1; double bd = double.MaxValue;
            for (short i = 1; i < 256; i++) { var (rr, gg, bb) = AciToRgb(i); double d = (rr - r) * (rr - r) + (gg - g) * (gg - g) + (bb - b) * (bb - b); if (d < bd) { bd = d; best = i; } }
            return best;
        }
    }
}
