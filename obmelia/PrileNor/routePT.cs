/*
 * Links two Polyline routes to a PolyPT, two ints Pst and Pen, three flags and a string SN. All
 * fields come from the constructor, and the properties pass values through without checks. Because
 * only references are stored, both routes and the PolyPT can be shared with other objects and
 * changed from outside.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace obmelia.PrileNor
{
    public class routePT
    {
        ///<summary>
        ///線路1
        ///</summary>
        private Polyline _route1;
        public Polyline route1 { get { return _route1; } set { _route1 = value; } }

        ///<summary>
        ///線路2
        ///</summary>
        private Polyline _route2;
        public Polyline route2 { get { return _route2; } set { _route2 = value; } }

        /// <summary>
        /// 線路1*折彎角度=1
        /// </summary>
        private PolyPT _poly;
        public PolyPT poly { get { return _poly; } set { _poly = value; } }

        /// <summary>
        /// 線段開始點
        /// </summary>
        private int _Pst;
        /// <summary>
        /// Pst and Pen are plain ints; nothing here checks them against route1 or route2, or checks
        /// that Pst does not exceed Pen.
        /// </summary>
        public int Pst { get { return _Pst; }set { _Pst = value; } }

        /// <summary>
        /// 線段結束點
        /// </summary>
        private int _Pen;
        public int Pen { get { return _Pen; }set { _Pen = value; } }

        /// <summary>
        /// 線段是否形成閉合
        /// </summary>
        private bool _ofc;
        /// <summary>
        /// ofc, EXst and EXen are set independently, so any combination is allowed, such as a
        /// closed route with open ends. Any rule between them is up to the code that builds the
        /// object.
        /// </summary>
        public bool ofc { get { return _ofc; }set { _ofc = value; } }

        /// <summary>
        /// 開始點是否開放
        /// </summary>
        private bool _EXst;
        public bool EXst { get { return _EXst; } set { _EXst = value; } }

        /// <summary>
        /// 終點是否開放
        /// </summary>
        private bool _EXen;
        public bool EXen { get { return _EXen; } set { _EXen = value; } }

        private string _SN;
        /// <summary>
        /// SN is separate from poly.SN; changing one does not update the other.
        /// </summary>
        public string SN { get { return _SN; } set { _SN = value; } }


        /// <summary>
        /// poly may be null or shared with other routePT instances, since only the reference is
        /// stored.
        /// </summary>
        public routePT(Polyline route1,Polyline route2, PolyPT poly,int Pst, int Pen,bool ofc, bool EXst, bool EXen,string SN)
        {
            this.route1 = route1;
            this.route2 = route2;
            this.poly = poly;
            this.Pst = Pst;
            this.Pen = Pen;
            this.ofc = ofc;
            this.EXst = EXst;
            this.EXen = EXen;
            this.SN = SN;
        }
    }
}
