// Stand-in for AutoCAD's Autodesk.AutoCAD.Colors: ACI (index) and true colours.
using System;

namespace Autodesk.AutoCAD.Colors
{
    public enum ColorMethod { ByLayer = 192, ByBlock = 193, ByColor = 194, ByAci = 195, Foreground = 197, None = 200 }

    public sealed partial class Color
    {
        public ColorMethod ColorMethod { get; }
        public short ColorIndex { get; }
        public byte Red { get; }
        public byte Green { get; }
        public byte Blue { get; }
        private Color(ColorMethod m, short index, byte r, byte g, byte b) { ColorMethod = m; ColorIndex = index; Red = r; Green = g; Blue = b; }

        public static Color FromColorIndex(ColorMethod method, short index)
        {
            if (method == ColorMethod.ByLayer) index = 256;
            if (method == ColorMethod.ByBlock) index = 0;
            if (index == 256) method = ColorMethod.ByLayer;
            else if (index == 0) method = ColorMethod.ByBlock;
            var rgb = Aci.Rgb(index);
            return new Color(method, index, rgb.R, rgb.G, rgb.B);
        }
        public static Color FromRgb(byte r, byte g, byte b) => new Color(ColorMethod.ByColor, Aci.Nearest(r, g, b), r, g, b);
        public string ColorNameForDisplay => ToString();
        public override string ToString()
        {
            if (ColorMethod == ColorMethod.ByLayer) return "BYLAYER";
            if (ColorMethod == ColorMethod.ByBlock) return "BYBLOCK";
            if (ColorMethod == ColorMethod.ByColor) return $"{Red},{Green},{Blue}";
            return Aci.Name(ColorIndex) ?? ColorIndex.ToString();
        }
        public override bool Equals(object o) => o is Color c && c.ColorMethod == ColorMethod && c.ColorIndex == ColorIndex && c.Red == Red && c.Green == Green && c.Blue == Blue;
        public override int GetHashCode() => ColorIndex;
    }

    /// <summary>The standard AutoCAD colour index palette, computed from its hue/value pattern.</summary>
    internal static partial class Aci
    {
        public static System.Drawing.Color Rgb(int i)
        {
            switch (i)
            {
                case 1: return System.Drawing.Color.FromArgb(255, 0, 0);
                case 2: return System.Drawing.Color.FromArgb(255, 255, 0);
                case 3: return System.Drawing.Color.FromArgb(0, 255, 0);
                case 4: return System.Drawing.Color.FromArgb(0, 255, 255);
                case 5: return System.Drawing.Color.FromArgb(0, 0, 255);
                case 6: return System.Drawing.Color.FromArgb(255, 0, 255);
                case 7: case 0: case 256: return System.Drawing.Color.FromArgb(255, 255, 255);
                case 8: return System.Drawing.Color.FromArgb(128, 128, 128);
                case 9: return System.Drawing.Color.FromArgb(192, 192, 192);
            }
            if (i >= 250 && i <= 255) { int g = new[] { 51, 91, 132, 173, 214, 255 }[i - 250]; return System.Drawing.Color.FromArgb(g, g, g); }
            if (i < 10 || i > 249) return System.Drawing.Color.White;
            int hue = (i - 10) / 10 * 15;                       // 24 hues, 15 degrees apart
            int row = (i - 10) % 10;                            // even rows full colour, odd rows pale
            double v = new[] { 1.0, 1.0, 0.8, 0.8, 0.6, 0.6, 0.5, 0.5, 0.3, 0.3 }[row];
            double s = row % 2 == 0 ? 1.0 : 0.5;
            return Hsv(hue, s, v);
        }
        private static System.Drawing.Color Hsv(double h, double s, double v)
        {
            double c = v * s, x = c * (1 - Math.Abs(h / 60 % 2 - 1)), m = v - c;
            double r, g, b;
            if (h < 60) { r = c; g = x; b = 0; } else if (h < 120) { r = x; g = c; b = 0; } else if (h < 180) { r = 0; g = c; b = x; }
            else if (h < 240) { r = 0; g = x; b = c; } else if (h < 300) { r = x; g = 0; b = c; } else { r = c; g = 0; b = x; }
            return System.Drawing.Color.FromArgb((int)Math.Round((r + m) * 255), (int)Math.Round((g + m) * 255), (int)Math.Round((b + m) * 255));
        }
        public static short Nearest(byte r, byte g, byte b)
        {
            short best = 7; int bestD = int.MaxValue;
            for (short i = 1; i < 256; i++)
            {
                var c = Rgb(i); int d = (c.R - r) * (c.R - r) + (c.G - g) * (c.G - g) + (c.B - b) * (c.B - b);
                if (d < bestD) { bestD = d; best = i; }
            }
            return best;
        }
    }
}
