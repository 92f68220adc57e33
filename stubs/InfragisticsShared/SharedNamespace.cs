// Stand-in for the Infragistics shared library (Infragistics.Shared), which no registry serves.
// Part 020 only imports the namespace; an empty namespace leaves no metadata, so it holds one type.
namespace Infragistics.Shared
{
    internal static class SharedNamespace
    {
    }
}
