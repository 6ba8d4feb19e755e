// Part of the AutoCAD stand-in (Autodesk.AutoCAD.Colors): the names a Chinese AutoCAD shows for the seven standard
// colours, given by Color.ColorNameForDisplay and Color.ToString (006 MyHBN compares them with 红/绿/白).
namespace Autodesk.AutoCAD.Colors
{
    internal static partial class Aci
    {
        private static readonly string[] names = { "红", "黄", "绿", "青", "蓝", "洋红", "白" };
        public static string Name(short index) => index >= 1 && index <= 7 ? names[index - 1] : null;
    }
}
