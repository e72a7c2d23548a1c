// Stand-in for the Teigha (ODA) drawing types and the devDept serialization surrogates that
// 002_part/src/SurrogateExtensions.cs names; written for this project, not the vendors' code.
namespace Teigha.Core
{
    /// <summary>A drawing object's handle: a 64-bit number.</summary>
    public class OdDbHandle
    {
        public OdDbHandle(ulong value) { Value = value; }
        public ulong Value { get; }
    }

    /// <summary>A 3D point.</summary>
    public class OdGePoint3d
    {
        public OdGePoint3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
    }
}

namespace devDept.Serialization.Teigha.Core
{
    /// <summary>Serializable copy of an OdDbHandle.</summary>
    public class OdDbHandleSurrogate
    {
        public OdDbHandleSurrogate(global::Teigha.Core.OdDbHandle handle) { Value = handle.Value; }
        public ulong Value { get; set; }
    }

    /// <summary>Serializable copy of an OdGePoint3d.</summary>
    public class OdGePoint3dSurrogate
    {
        public OdGePoint3dSurrogate(global::Teigha.Core.OdGePoint3d point) { X = point.X; Y = point.Y; Z = point.Z; }
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }
}
