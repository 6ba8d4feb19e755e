// Stand-in for AutoCAD's application layer (Autodesk.AutoCAD.ApplicationServices.Core.Application, documents,
// document windows), jigs and the world-draw interface; the drawing shown is the stand-in's database.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.StandIn;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public partial class DocumentLock : IDisposable { public void Dispose() { } }

    public partial class Document
    {
        public Database Database { get; private set; }
        public Editor Editor { get; }
        public Windows.Window Window { get; } = new Windows.Window();
        internal Document(Database db) { Database = db; Editor = new Editor(this); }
        public DatabaseServices.TransactionManager TransactionManager => Database.TransactionManager;
        /// <summary>
        /// No lock is taken here, as DocumentLock.Dispose does nothing; in AutoCAD the document
        /// stays locked until the returned lock is disposed.
        /// </summary>
        public DocumentLock LockDocument() => new DocumentLock();
        /// <summary>
        /// The three flags are ignored and the command is only queued with the host; AutoCAD runs
        /// the string as command input once it is idle.
        /// </summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand) => Host.Queue(command);
        internal void Replace(Database db) { Database = db; }
    }

    public partial class DocumentCollection
    {
        public Document MdiActiveDocument { get; set; }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static partial class Application
    {
        public static DocumentCollection DocumentManager { get; } = new DocumentCollection { MdiActiveDocument = new Document(new Database()) };
        /// <summary>Quits the host program.</summary>
        public static void Quit() => Host.Quit();
    }
}

namespace Autodesk.AutoCAD.Windows
{
    public partial class Window
    {
        public void Focus() { }
    }
}

namespace Autodesk.AutoCAD.GraphicsInterface
{
    public abstract partial class Drawable : Runtime.RXObject { }
    public partial class WorldGeometry
    {
        internal readonly List<Drawable> drawn = new List<Drawable>();
        public bool Draw(Drawable d) { drawn.Add(d); return true; }
    }
    public partial class WorldDraw
    {
        public WorldGeometry Geometry { get; } = new WorldGeometry();
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    public enum SamplerStatus { OK = 0, NoChange = 1, Cancel = 2 }
    /// <summary>The stand-in's jig takes the next point from the prompt, then samples once.</summary>
    public partial class JigPrompts
    {
        private readonly Editor ed;
        internal JigPrompts(Editor e) { ed = e; }
        internal PromptResult Last;
        public PromptPointResult AcquirePoint(string message)
        {
            var r = ed.GetPoint(new PromptPointOptions(message));
            Last = r; return r;
        }
    }
    public abstract partial class Jig
    {
        protected abstract SamplerStatus Sampler(JigPrompts prompts);
        internal abstract bool DoUpdate();
        internal PromptResult Run(Editor ed)
        {
            var p = new JigPrompts(ed);
            var s = Sampler(p);
            if (s == SamplerStatus.Cancel || p.Last == null || p.Last.Status != PromptStatus.OK) return new PromptResult(p.Last?.Status ?? PromptStatus.Cancel);
            DoUpdate();
            return new PromptResult(PromptStatus.OK);
        }
    }
    public abstract partial class DrawJig : Jig
    {
        protected abstract bool WorldDraw(GraphicsInterface.WorldDraw draw);
        internal override bool DoUpdate() => WorldDraw(new GraphicsInterface.WorldDraw());
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum DxfCode { Start = 0, Text = 1, BlockName = 2, LayerName = 8, Color = 62, Operator = -4, ExtendedDataRegAppName = 1001 }
    public partial struct TypedValue
    {
        public short TypeCode { get; }
        public object Value { get; }
        public TypedValue(int typeCode, object value) { TypeCode = (short)typeCode; Value = value; }
        public TypedValue(int typeCode) : this(typeCode, null) { }
    }
}
