/*
 * Checks scene parts outside the ship's own rules: the minimap view and its marks, a shadow that
 * follows its object, timed fading and the frame-rate reading, and the delegate hooks for world
 * wrap, fixed damage and steering. Each test registers the objects it needs into a quiet space
 * scene. It then steps game time and reads positions, visibility and registration.
 */
using System.Linq;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Materials;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;
using StarterGame2D.GameKit.gameplay;
using Xunit;

namespace StarterGame2D.Tests
{
    public class SceneExtrasTests
    {
        [Fact]
        public void TheMinimapShowsTheMarksOfEnemiesFarBeyondTheScreenInItsCornerAndAMarkGoesWithItsEnemy()
        {
            GameDriver game = GameDriver.QuietSpace();
            // The marked enemy template adds a minimap element to Scene.Enemy's usual parts;
            // LowDetailSize 20 is the size its marks get.
            Scene.Enemy("marked", new MiniMapElementComponent { LowDetailMaterial = new RenderMaterial { Name = "dot" }, MiniMapType = Scene.Type("minimap"), LowDetailSize = new Vector2(20) });
            Scene.Register(Scene.Make(null, 0, null, new MiniMapComponent()));
            T2DSceneObject near = GameDriver.Spawn("marked", 30, 0), far = GameDriver.Spawn("marked", 600, 0);
            game.Seconds(0.1);

            // The minimap is the one scene view that is not the play screen; 824 + 200 puts its
            // right edge at 1024.
            GUISceneview map = GUICanvas.Instance.Controls.OfType<GUISceneview>().Single(v => !(v is GuiPlay));
            Assert.Equal(new Vector2(824, 0), map.Position);
            Assert.Equal(new Vector2(200, 200), map.Size);
            T2DSceneObject[] marks = map.ShownObjects.ToArray();
            Assert.Equal(new[] { near.Position, far.Position }, marks.Select(m => m.Position));
            Assert.All(marks, m => Assert.Equal(new Vector2(20), m.Size));
            // The camera's extent is 160 by 90 around the hero, so the enemy at x 30 is in the
            // play view and the one at x 600 is not.
            Assert.Contains(near, ((GuiPlay)game.Screen).ShownObjects);
            Assert.DoesNotContain(far, ((GuiPlay)game.Screen).ShownObjects);

            // Three damage uses up all 3 of Scene.Enemy's hit points, and the enemy's mark leaves
            // the map with it.
            far.Components.FindComponent<gp_TakesDamage>().DoDamage(3);
            game.Seconds(0.1);
            Assert.Single(map.ShownObjects);
        }

        [Fact]
        public void AShadowFollowsItsObjectAtItsAngleAndOffsetScaledAndGoesWithIt()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject ship = Scene.Register(Scene.Make(null, 10, null, new T2DPhysicsComponent { Velocity = new Vector2(0, 10) },
                new gp_Shadow { Shadow = Scene.Find("Shadow"), Angle = 90, Offset = 5, Percent = 50 }).At(0, -20));
            ship.Rotation = 30;
            game.Seconds(1);
            // The shadow is found by its size: Percent 50 of the ship's 10 gives 5.
            T2DSceneObject shadow = GameDriver.Live(o => o.Size == new Vector2(5)).Single();
            // Angle 90 with Offset 5 puts the shadow 5 along x from the ship; the 0.2 tolerance
            // allows for the ship moving at 10 a second.
            Assert.True(Vector2.Distance(ship.Position + new Vector2(5, 0), shadow.Position) < 0.2f);
            Assert.Equal(30, shadow.Rotation);
            ship.Visible = false;
            game.Seconds(0.05);
            Assert.False(shadow.Visible);

            ship.MarkForDelete = true;
            game.Seconds(0.05);
            Assert.False(shadow.IsRegistered);
        }

        [Fact]
        public void AFadingObjectGoesAfterItsSecondsAndTheFrameRateIsKept()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject flash = Scene.Register(Scene.Make(null, 1, null, new gp_FadeAway { FadeSeconds = 2 }, new FrameRateComponent()));
            T2DSceneObject unset = Scene.Register(Scene.Make(null, 1, null, new gp_FadeAway()));   // its default: 5 seconds
            // The two-second fade is still present at 1.95 and gone at 2.05; the default
            // five-second fade goes between 2.05 and 5.05.
            game.Seconds(1.95);
            Assert.True(flash.IsRegistered);
            Assert.Equal(60, Game.Instance.FrameRate);
            game.Seconds(0.1);
            Assert.False(flash.IsRegistered);
            Assert.True(unset.IsRegistered);
            game.Seconds(3);
            Assert.False(unset.IsRegistered);
        }

        [Fact]
        public void TheScenesHooksWrapAtTheWorldLimitDealFixedDamageAndSteerAwayFromWhatIsHit()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject rock = Scene.Register(Scene.Make(null, 4, null, new T2DPhysicsComponent { Velocity = new Vector2(30, 0) },
                new T2DWorldLimitComponent { MoveLimitMin = new Vector2(-50), MoveLimitMax = new Vector2(50), OnWorldLimit = GameJunkCompnent.WorldWrapLimit }).At(0, 20));
            T2DSceneObject mine = Scene.Register(Scene.Make(null, 2, null, new T2DCollisionComponent
            {
                CollidesWith = Scene.Type("hero"), OnCollision = GameJunkCompnent.DoDamage_10, ResolveCollision = T2DPhysicsComponent.KillCollision,
            }));
            Scene.Register(Scene.Make(null, 4, "wall", new T2DCollisionComponent()).At(-40, -40));
            T2DSceneObject probe = Scene.Register(Scene.Make(null, 4, null, new T2DCollisionComponent { CollidesWith = Scene.Type("wall"), OnCollision = GameJunkCompnent.SteerCollision }).At(-43, -40));

            // 0.05 seconds is three ticks here, as the probe's -24 degrees (three turns of 8)
            // confirms; the hero starts at 100 hit points, so DoDamage_10 leaves 90.
            game.Seconds(0.05);
            Assert.Equal(90, Scene.Find<gp_TakesDamage>("hero").HitPoints);
            Assert.False(mine.IsRegistered);
            Assert.Equal(-8 * 3, probe.Rotation);                         // the wall on its right: 8 degrees left a tick
            // The rock moves at 30 a second from x 0, so its right edge (2 past its centre at size
            // 4) reaches 50 when its centre is at x 48, after 1.6 seconds.
            game.Seconds(1.6);
            Assert.InRange(rock.Position.X, -46, -40);                    // its right edge passed 50: back in on the left
        }
    }
}
