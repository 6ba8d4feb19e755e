/*
 * Ties two Polyline objects to a string; the constructor sets all three. twoPoly holds a similar
 * pair but keeps an MText entity instead of a string.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace obmelia.PrileNor
{
    public class PolylinePairWithText
    {
        private Polyline _Polyline1;
        public Polyline Polyline1 { get { return _Polyline1; } set { _Polyline1 = value; } }

        private Polyline _Polyline2;
        public Polyline Polyline2 { get { return _Polyline2; } set { _Polyline2 = value; } }

        private string _ClosestText;
        public string ClosestText { get { return _ClosestText; } set { _ClosestText = value; } }

        public PolylinePairWithText(Polyline poly1, Polyline poly2, string text)
        {
            Polyline1 = poly1;
            Polyline2 = poly2;
            ClosestText = text;
        }
    }
}
