/*
 * Groups two Polyline objects with an MText and holds only references. Unlike
 * PolylinePairWithText, it keeps the text entity itself, so the text's content and location stay
 * reachable through it.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace obmelia.PrileNor
{
    public class twoPoly
    {
        private Polyline _Poly1;
        public Polyline Poly1 { get { return _Poly1; } set { _Poly1 = value; } }

        private Polyline _Poly2;
        public Polyline Poly2 { get { return _Poly2; } set { _Poly2 = value; } }

        private MText _text;
        public MText text { get { return _text; } set { _text = value; } }

        public twoPoly(Polyline Poly1, Polyline Poly2, MText text)
        {
            this.Poly1 = Poly1;
            this.Poly2 = Poly2;
            this.text = text;
        }
    }
}
