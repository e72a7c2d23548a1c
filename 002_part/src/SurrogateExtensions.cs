/// <summary>
/// Extension methods wrap Teigha handle and 3D point values in matching serialization surrogate
/// objects; an empty class with a parameterless constructor sits alongside them.
/// </summary>
internal sealed class SurrogateSupport
{
    public SurrogateSupport()
    {
    }
}

internal static class SurrogateExtensions
{
    /// <summary>
    /// Each call builds a new surrogate from the value it receives.
    /// </summary>
    public static devDept.Serialization.Teigha.Core.OdDbHandleSurrogate ToSurrogate(this Teigha.Core.OdDbHandle handle)
    {
        return new devDept.Serialization.Teigha.Core.OdDbHandleSurrogate(handle);
    }

    public static devDept.Serialization.Teigha.Core.OdGePoint3dSurrogate ToSurrogate(this Teigha.Core.OdGePoint3d point)
    {
        return new devDept.Serialization.Teigha.Core.OdGePoint3dSurrogate(point);
    }
}
