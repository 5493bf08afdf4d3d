// Stand-in for XNA 3.1's Microsoft.Xna.Framework.Net (not in MonoGame): the game imports the
// namespace and takes nothing from it.
namespace Microsoft.Xna.Framework.Net
{
    internal static class NetworkingNotUsed
    {
    }
}
