/*
 * Checks each pickup template from Scene.Common when the ship touches it, the blinking and timeout
 * of a pickup nobody touches, and the star price of an extra life at each difficulty. Pickups are
 * spawned on or beside the hero at the origin, so the touch happens within a tenth of a second.
 */
using System.Linq;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;
using Xunit;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    public class PickupTests
    {
        [Fact]
        public void PickupsTouchedByTheShipHealBombCountStarsAndChangeTheGunThenGo()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject hero = Scene.Find("hero");
            gp_TakesDamage health = hero.Components.FindComponent<gp_TakesDamage>();
            health.DoDamage(40);

            T2DSceneObject heal = GameDriver.Spawn("HealthPickup", 2, 0);
            game.Seconds(0.1);
            // 100 - 40 + 25 = 85; the second pickup then stops at MaxHitPoints 100 instead of
            // reaching 110.
            Assert.Equal(85, health.HitPoints);
            Assert.False(heal.IsRegistered);
            Assert.NotNull(hero.GetMountedObject(""));
            GameDriver.Spawn("HealthPickup", 0, 2);
            game.Seconds(0.1);
            Assert.Equal(100, health.HitPoints);

            T2DSceneObject near = GameDriver.Spawn("spaceEnemy0", 40, 20), far = GameDriver.Spawn("spaceEnemy0", 250, 0);
            // The Blast is 200 across, so the enemy at (40, 20) is inside it and takes 10 damage
            // against its 3 hit points, while the one at x 250 is outside.
            GameDriver.Spawn("BombPickup", 0, 0);
            game.Seconds(0.1);
            Assert.False(near.IsRegistered);
            Assert.True(far.IsRegistered);

            GameDriver.Spawn("BronzeStar", 0, 0);
            GameDriver.Spawn("SilverStar", 0, 0);
            GameDriver.Spawn("GoldStar", 0, 0);
            game.Seconds(0.1);
            Assert.Equal(new[] { 1, 1, 1, 1, 1, 1 }, Game.Instance.stars);
            Assert.Equal(16, Game.Instance.StarCount);
            Assert.Equal("powerUp1", game.LastSound);

            GameDriver.Spawn("WeaponPickup", 0, 0);
            game.Hold(Pad.RightThumbRightButton, 0.15);
            // Physics tells the shots apart from the Blast, which also deals damage; the test
            // expects exactly three shots, one volley.
            T2DSceneObject[] shots = GameDriver.Live(o => o.Components.FindComponent<gp_DealsDamage>() != null && o.Physics != null).ToArray();
            // With ProjectileCount 3 at speed 150, the shots spread 5 degrees apart, giving
            // vertical speeds of about -13.07, 0 and 13.07.
            Assert.Equal(new[] { -150f * (float)System.Math.Sin(MathHelper.ToRadians(5)), 0f, 150f * (float)System.Math.Sin(MathHelper.ToRadians(5)) },
                shots.Select(s => (float)System.Math.Round(s.Physics.Velocity.Y, 3)).OrderBy(y => y).ToArray(), new RoundedComparer());
        }

        [Fact]
        public void AnUntouchedPickupBlinksForItsLastThreeSecondsAndGoesAtItsTime()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject star = GameDriver.Spawn("GoldStar", 100, 0);
            game.Seconds(6.9);
            Assert.True(star.Visible);
            bool hidden = false;
            // 180 frames of 1/60 cover seconds 6.9 to 9.9 of the star's 10 FadeSeconds; a single
            // hidden frame is enough to show the blink.
            for (int i = 0; i < 180; i++)
            {
                game.Seconds(1 / 60.0);
                hidden |= !star.Visible;
            }
            Assert.True(hidden);
            Assert.True(star.IsRegistered);
            game.Seconds(0.2);
            Assert.False(star.IsRegistered);
        }

        [Theory]
        [InlineData(0, 60)]
        [InlineData(1, 80)]
        [InlineData(2, 100)]
        public void StarsBuyALifeAtTheDifficultysPriceUpToFiveLives(int difficulty, int price)
        {
            GameDriver game = GameDriver.QuietSpace(difficulty);
            Game.Instance.StarCount = price - 1;
            game.Seconds(0.1);
            Assert.Equal(2, Game.Instance.Lives);

            // For example, at difficulty 1, 83 stars buy one life for 80 and leave 3; at five
            // lives the stars are still taken but no life is added.
            Game.Instance.StarCount = price + 3;
            game.Seconds(0.1);
            Assert.Equal(3, Game.Instance.Lives);
            Assert.Equal(3, Game.Instance.StarCount);
            Assert.Equal("oneup", game.LastSound);
            // The extra life leaves exactly one small fading object, size 2 like UpOne, at the
            // hero's position.
            Assert.Single(GameDriver.Live(o => o.Components.FindComponent<GameKit.gameplay.gp_FadeAway>() != null && o.Size.X == 2 && o.Position == Scene.Find("hero").Position));

            Game.Instance.Lives = 5;
            Game.Instance.StarCount = price;
            game.Seconds(0.1);
            Assert.Equal(5, Game.Instance.Lives);
            Assert.Equal(0, Game.Instance.StarCount);
        }

        sealed class RoundedComparer : System.Collections.Generic.IEqualityComparer<float>
        {
            public bool Equals(float a, float b) => System.Math.Abs(a - b) < 0.01f;
            /// <summary>
            /// A constant hash keeps values that the tolerance counts as equal from ever landing in
            /// different buckets.
            /// </summary>
            public int GetHashCode(float f) => 0;
        }
    }
}
