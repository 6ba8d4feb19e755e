/*
 * Pairs a string with two Point3d values, textPT and linePT; the constructor sets all three, and
 * the points come back as copies because Point3d is a struct.
 */
using Autodesk.AutoCAD.Geometry;

namespace obmelia.PrileNor
{
    public class textANDline
    {
        private string _text;
        public string text { get { return _text; } set { _text = value; } }
        private Point3d _textPT;
        public Point3d textPT { get { return _textPT; } set { _textPT = value; } }
        private Point3d _linePT;
        public Point3d linePT { get { return _linePT; } set { _linePT = value; } }
        public textANDline(string text,Point3d textPT,Point3d linePT)
        {
            this.text = text;
            this.textPT = textPT;
            this.linePT = linePT;
        }
    }
}
