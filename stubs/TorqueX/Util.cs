// Stand-in for the Torque X engine's small helpers: random numbers (GarageGames.Torque.Util),
// RectangleF (MathUtil), RenderMaterial (Materials), and the namespaces the game imports but
// takes nothing from, each holding one internal type so that its using compiles.
using System;

namespace GarageGames.Torque.Util
{
    public static class TorqueUtil
    {
        /// <summary>The source of every number; a test may put its own in.</summary>
        public static Random Random { get; set; } = new Random();

        /// <summary>In [0, 1).</summary>
        public static float GetFastRandomFloat()
        {
            return (float)Random.NextDouble();
        }

        /// <summary>In [0, max): max itself is never returned.</summary>
        public static int GetFastRandomInt(int max)
        {
            return Random.Next(max);
        }

        /// <summary>In [min, max]: max included.</summary>
        public static int GetFastRandomInt(int min, int max)
        {
            return Random.Next(min, max + 1);
        }
    }
}

namespace GarageGames.Torque.MathUtil
{
    public struct RectangleF
    {
        public RectangleF(float x, float y, float width, float height)
        {
            X = x;
            Y = y;
            Width = width;
            Height = height;
        }

        public float X;
        public float Y;
        public float Width;
        public float Height;
    }
}

namespace GarageGames.Torque.Materials
{
    /// <summary>A material's name; the images are missing art.</summary>
    public class RenderMaterial
    {
        public string Name { get; set; }
    }
}

namespace GarageGames.Torque.Core.Xml { internal static class NotUsed { } }
namespace GarageGames.Torque.Platform { internal static class NotUsed { } }
namespace GarageGames.Torque.RenderManager { internal static class NotUsed { } }
namespace GarageGames.Torque.SceneGraph { internal static class NotUsed { } }
