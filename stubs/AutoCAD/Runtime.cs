// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime: command registration attribute, the host's exception type,
// and DisposableWrapper (the base of database objects, compared with Nothing through = and <>).
using System;

namespace Autodesk.AutoCAD.Runtime
{
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed partial class CommandMethodAttribute : Attribute
    {
        public string GlobalName { get; }
        public CommandMethodAttribute(string globalName) { GlobalName = globalName; }
    }

    public enum ErrorStatus { OK = 0, InvalidInput = 5, NotApplicable = 3, InvalidExtents = 63, NotInDatabase = 30, WasErased = 34, KeyNotFound = 24, DuplicateKey = 64, FileNotFound = 87, InvalidIndex = 9, UserBreak = 2, NullObjectId = 36, NotOpenForWrite = 38 }

    public partial class Exception : System.Exception
    {
        public ErrorStatus ErrorStatus { get; }
        public Exception() : base("eInvalidInput") { ErrorStatus = ErrorStatus.InvalidInput; }
        public Exception(ErrorStatus status, string message) : base(message) { ErrorStatus = status; }
        public Exception(string message) : base(message) { ErrorStatus = ErrorStatus.InvalidInput; }
    }

    public abstract partial class DisposableWrapper : IDisposable
    {
        public virtual void Dispose() { }
        public static bool operator ==(DisposableWrapper a, DisposableWrapper b) => ReferenceEquals(a, b);
        public static bool operator !=(DisposableWrapper a, DisposableWrapper b) => !ReferenceEquals(a, b);
        public override bool Equals(object o) => ReferenceEquals(this, o);
        public override int GetHashCode() => System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this);
    }

    public partial class RXObject : DisposableWrapper
    {
    }

}
