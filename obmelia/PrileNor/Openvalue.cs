/*
 * Carries a set of figures for one selection of entities: a Point3d center, two extents, a
 * thickness, a material string, an item number, an area, a total length and two counts. The
 * constructor copies each argument into its field, and the properties add no checks. Negative
 * sizes, zero counts or a null list are therefore stored exactly as given. Nothing derives one
 * value from another, so the area, the length and the counts stay independent of the entity list.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace obmelia.PrileNor
{
    public class Openvalue
    {
        ///<summary>
        ///中心點
        ///</summary>
        private Point3d _Center;
        public Point3d Center { get { return _Center; } set { _Center = value; } }
        ///<summary>
        ///長度
        ///</summary>
        private double _MaxW;
        public double MaxW { get { return _MaxW; } set { _MaxW = value; } }
        ///<summary>
        ///寬度
        ///</summary>
        private double _MaxH;
        public double MaxH { get { return _MaxH; } set { _MaxH = value; } }
        ///<summary>
        ///母框選物件
        ///</summary>
        private List<Entity> _SI;
        /// <summary>
        /// The list itself is stored, not a copy, so later edits by the caller to that list are
        /// seen here.
        /// </summary>
        public List<Entity> SI { get { return _SI; } set { _SI = value; } }
        ///<summary>
        ///厚度
        ///</summary>
        private double _thinckness;
        public double thinckness { get { return _thinckness; } set { _thinckness = value; } }
        ///<summary>
        ///材質
        ///</summary>
        private string _material;
        public string material { get { return _material; } set { _material = value; } }
        ///<summary>
        ///件號
        ///</summary>
        private int _Snumber;
        public int Snumber { get { return _Snumber; } set { _Snumber = value; } }
        ///<summary>
        ///開口空間
        ///</summary>
        private double _OpenArea;
        public double OpenArea { get { return _OpenArea; } set { _OpenArea = value; } }
        ///<summary>
        ///開口線總長
        ///</summary>
        private double _PClenght;
        /// <summary>
        /// PClenght and PCcount are set separately; nothing here keeps the total length consistent
        /// with the count.
        /// </summary>
        public double PClenght { get { return _PClenght; } set { _PClenght = value; } }

        private int _PCcount;
        public int PCcount { get { return _PCcount; } set { _PCcount = value; } }

        private int _count;
        public int count { get { return _count; } set { _count = value; } }
        /// <summary>
        /// The last two parameters are both int, so swapping PCcount and count in a positional call
        /// compiles without error and stores the values in the wrong fields.
        /// </summary>
        public Openvalue(Point3d Center, double MaxW, double MaxH, List<Entity> SI, double thinckness, string material,
                         int Snumber, double OpenArea, double PClenght, int PCcount, int count)
        {
            this.Center = Center;
            this.MaxW = MaxW;
            this.MaxH = MaxH;
            this.SI = SI;
            this.thinckness = thinckness;
            this.material = material;
            this.Snumber = Snumber;
            this.OpenArea = OpenArea;
            this.PCcount = PCcount;
            this.PClenght = PClenght;
            this.count = count;
        }
    }
}
