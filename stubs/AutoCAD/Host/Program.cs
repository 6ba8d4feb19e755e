// Stand-in for the AutoCAD program's entry point: see Autodesk.AutoCAD.StandIn.Host.
internal static class Program
{
    [System.STAThread]
    private static int Main(string[] args) => Autodesk.AutoCAD.StandIn.Host.Run(args);
}
