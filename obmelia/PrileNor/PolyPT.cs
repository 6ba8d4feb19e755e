/*
 * Bundles two Polyline objects with the figures that go with them: two thickness values, a length,
 * two angles, an int AngleDT, K, Num, a string SN and a Point3d start point. The constructor
 * assigns all twelve fields in parameter order. The properties pass values through unchanged.
 * routePT keeps one of these in its poly property, so the two objects often travel together.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.ComponentModel.Design;
namespace obmelia.PrileNor
{
   public class PolyPT
    {
        private Polyline _Poly_red;
        /// <summary>
        /// Poly_red and Poly_white share a type and nothing links them, so only their names tell
        /// them apart; passing them to the constructor in reverse order is not caught.
        /// </summary>
        public Polyline Poly_red { get { return _Poly_red; } set { _Poly_red = value; } }
        private Polyline _Poly_white; 
        public Polyline Poly_white { get { return _Poly_white; } set { _Poly_white = value; } }

        private double _Thickness;
        public double Thickness { get { return _Thickness; }set { _Thickness=value; } }

        private double _RMthickness;
        public double RMthickness { get { return _RMthickness; } set { _RMthickness = value; } }

        private double _Lenght;
        public double Lenght { get { return _Lenght; }set { _Lenght = value; } }

        private double _Angle1;
        /// <summary>
        /// Angle1 and Angle2 are plain doubles; no unit or range is enforced here.
        /// </summary>
        public double Angle1 { get { return _Angle1; }set { _Angle1 = value; } }

        private double _Angle2;
        public double Angle2 { get { return _Angle2; }set { _Angle2 = value; } }

        /// <summary>
        /// AngleDT is an int, unlike the two double angles, so any value assigned to it loses its
        /// fractional part before it gets here.
        /// </summary>
        private int _AngleDT;
        public int AngleDT { get { return _AngleDT; } set { _AngleDT = value; } }

        private double _K;
        public double K { get { return _K; }set { _K = value; } }

        private double _Num;
        /// <summary>
        /// Num is a double, so it can hold a fractional value even where a whole number might be
        /// expected.
        /// </summary>
        public double Num { get { return _Num; }set { _Num = value; } }

        private string _SN;
        public string SN { get { return _SN; }set { _SN = value; } }

        private Point3d _StartPoint;
        public Point3d StartPoint { get { return _StartPoint; }set { _StartPoint = value; } }

        /// <summary>
        /// Many neighbouring parameters share a type (two Polylines, seven doubles), so a
        /// positional call with arguments out of order still compiles.
        /// </summary>
        public PolyPT(Polyline Poly_red,Polyline Poly_white,double Thickness,double RMthickness,double Lenght,double Angle1,double Angle2,int AngleDT,double K,double Num,string SN,Point3d StartPoint)
        {
            this.Poly_red = Poly_red;
            this.Poly_white = Poly_white;
            this.Thickness = Thickness;
            this.RMthickness =RMthickness;
            this.Lenght = Lenght;
            this.Angle1 = Angle1;
            this.Angle2 = Angle2;
            this.AngleDT = AngleDT;
            this.K = K;
            this.Num = Num;
            this.SN = SN;
            this.StartPoint = StartPoint;
        }
    }
}
