/*
 * Groups what describes one framed area: two strings, a list of AutoCAD entities, a width, a
 * height and a Point3d. The constructor fills every field from its arguments. Every property is a
 * plain get/set over its backing field, so nothing is validated or recomputed when one value
 * changes. For example, resizing the frame through Size_w does not touch the entity list or the
 * point.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using Autodesk.AutoCAD.Geometry;



namespace obmelia.PrileNor
{
    public class FrameE
    {
        ///<summary>
        ///外框至AB1
        ///</summary>
        private string _Name;
        public string Name { get { return _Name; } set { _Name = value; } }

        ///<summary>
        ///外框標範
        ///</summary>
        private string _Text;
        public string Text { get { return _Text; } set { _Text = value; } }

        ///<summary>
        ///外框內圖具
        ///</summary>
        private List<Entity> _EN;
        /// <summary>
        /// Only the caller's list reference is kept, not a copy, so entities added or removed
        /// through either reference show up in both; a null list is accepted as is.
        /// </summary>
        public List<Entity> EN { get { return _EN; } set { _EN = value; } }

        ///<summary>
        ///標框寬度
        ///</summary>
        private double _Size_w;
        public double Size_w { get { return _Size_w; } set { _Size_w = value; } }

        ///<summary>
        ///標框高度
        ///</summary>
        private double _Size_h;
        public double Size_h { get { return _Size_h; } set { _Size_h = value; } }

        ///<summary>
        ///插入中心點
        ///</summary>
        private Point3d _position;
        /// <summary>
        /// Point3d is an immutable struct, so the getter returns a copy; moving the frame means
        /// assigning a new Point3d through the setter.
        /// </summary>
        public Point3d position { get { return _position; } set { _position = value; } }

        public FrameE(string Name,string Text,List<Entity> EN,double Size_w,double Size_h, Autodesk.AutoCAD.Geometry.Point3d position)
        {
            this.Name = Name;
            this.Text = Text;
            this.EN = EN;
            this.Size_w=Size_w;
            this.Size_h = Size_h;
            this.position = position;
        }
    }
}
