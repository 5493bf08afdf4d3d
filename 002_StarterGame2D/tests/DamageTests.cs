/*
 * Checks damage as the game takes it. Shots lower an enemy's hit points until it dies, and its
 * death scores, plays a sound and leaves a fading effect. Hit effects mount at set fractions of
 * health, and hidden or dead objects take no more damage. Player hits rumble the pad, and a player
 * object is never deleted. A dead enemy drops its prize or a bonus by the dice, but only near the
 * hero.
 */
using System.Linq;
using GarageGames.Torque.Core;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using Microsoft.Xna.Framework;
using StarterGame2D.GameKit.gameplay;
using Xunit;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    public class DamageTests
    {
        /// <summary>
        /// Counts every object mounted on obj, whatever its mount name.
        /// </summary>
        static int Mounted(T2DSceneObject obj)
        {
            var list = new System.Collections.Generic.List<T2DSceneObject>();
            obj.GetMountedObjects("*", list);
            return list.Count;
        }

        [Fact]
        public void ShotsDamageAnEnemyUntilItDiesScoringItsPointsWithItsEffectAndSound()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject enemy = GameDriver.Spawn("spaceEnemy0", 0, -20);
            gp_TakesDamage health = enemy.Components.FindComponent<gp_TakesDamage>();

            // Fires straight up at the enemy placed 20 above. The extra 0.2 s lets the last shots
            // arrive.
            game.Hold(Pad.RightThumbUpButton, 0.45);
            game.Seconds(0.2);
            Assert.Equal(2, health.HitPoints);
            Assert.True(enemy.IsRegistered);
            Assert.Equal("Score: 0", Game.Instance.ScoreString);

            game.Hold(Pad.RightThumbUpButton, 0.7);
            game.Seconds(0.2);
            Assert.False(enemy.IsRegistered);
            Assert.Equal("Score: 100", Game.Instance.ScoreString);
            Assert.Contains("\"Score: 100\"", game.Shown.Last());
            Assert.Equal("explosion01", game.LastSound);
            // The death effect is the object with a fade-away component that stands where the
            // enemy died.
            Assert.Contains(GameDriver.Live(o => o.Components.FindComponent<gp_FadeAway>() != null), o => o.Position == enemy.Position);
        }

        [Fact]
        public void HitEffectsMountAtSeventyAndThirtyFivePercentAndOnEveryHitThenDeathTakesNoMore()
        {
            GameDriver.QuietSpace();
            // The template is changed before cloning, so the spawned copy carries 10 hit points
            // and the four effects.
            T2DSceneObject template = Scene.Enemy("tough");
            gp_TakesDamage setup = template.Components.FindComponent<gp_TakesDamage>();
            setup.HitPoints = 10;
            setup.OnHitEffect = Scene.Effect(null);
            setup.HitEffect1 = Scene.Effect(null);
            setup.HitEffect2 = Scene.Effect(null);
            setup.HitEffect3 = Scene.Effect(null);
            T2DSceneObject enemy = GameDriver.Spawn("tough", 0, -20);
            gp_TakesDamage health = enemy.Components.FindComponent<gp_TakesDamage>();

            health.DoDamage(3);   // 7: on-hit and first effects
            // Every hit mounts one on-hit effect, so each step of two also mounts one of the
            // threshold effects.
            Assert.Equal(2, Mounted(enemy));
            health.DoDamage(1);   // 6, under 70 % of 10
            Assert.Equal(4, Mounted(enemy));
            health.DoDamage(3);   // 3, not under 35 %
            Assert.Equal(5, Mounted(enemy));
            health.DoDamage(1);   // 2
            Assert.Equal(7, Mounted(enemy));

            // While the enemy is hidden, damage leaves its hit points alone.
            enemy.Visible = false;
            health.DoDamage(5);
            Assert.Equal(2, health.HitPoints);
            enemy.Visible = true;
            health.DoDamage(5);
            health.DoDamage(5);
            // The first hit of 5 takes 2 down to -3 and kills the enemy. The second finds it dead
            // and changes nothing, so the 100 points are paid only once.
            Assert.Equal(-3, health.HitPoints);
            Assert.Equal(100, Game.Instance.PlayerScore);
            Assert.True(enemy.MarkForDelete);
        }

        [Fact]
        public void ThePlayerHitRumblesThePadAndAtNoHitPointsIsNotDeleted()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject hero = Scene.Find("hero");
            gp_TakesDamage health = hero.Components.FindComponent<gp_TakesDamage>();

            health.DoDamage(10);
            // The hit sets the controls' rumble at once. The pad motor and the shown health level
            // follow once frames run.
            Assert.Equal(1, hero.Components.FindComponent<in_DualStickControls>().Rumble);
            game.Seconds(0.1);
            Assert.Equal(90, Game.Instance.HealthLevel);
            Assert.InRange(GarageGames.Torque.Sim.InputManager.Instance.GamePad(0).LeftMotor, 0.5f, 1f);

            health.DoDamage(200);
            // Even 200 damage, far past the player's hit points, leaves the hero in the scene.
            Assert.False(hero.MarkForDelete);

            Scene.Make("playerTemplate", 6, null, new gp_TakesDamage { HitPoints = 10, ThePlayer = true });
            T2DSceneObject player = GameDriver.Spawn("playerTemplate", 0, 40);      // a player cloned from its template is kept too
            player.Components.FindComponent<gp_TakesDamage>().DoDamage(10);
            Assert.False(player.MarkForDelete);
        }

        [Fact]
        public void ADeadEnemyDropsItsPrizeOrABonusByTheOddsAndOnlyInsideTheHerosRange()
        {
            GameDriver.QuietSpace();
            Scene.Find<gp_PrizeDropComponent>("spaceEnemy0").PrizePercent = 30;
            Scene.Find<gp_PrizeDropComponent>("spaceEnemy0").BonusPercent = 50;
            // Spawns an enemy at x, fixes its dice, kills it with 3 damage and names each new
            // pickup by its star colour, or "bonus" where it has no star. Pickups that were
            // already there are left out.
            string[] Drop(float x, params int[] rolls)
            {
                var before = GameDriver.Live(o => o.TestObjectType(Scene.Type("BonusPickup")));
                T2DSceneObject enemy = GameDriver.Spawn("spaceEnemy0", x, 0);
                TorqueUtil.Random = new GameDriver.Rolls(rolls);
                enemy.Components.FindComponent<gp_TakesDamage>().DoDamage(3);
                return GameDriver.Live(o => o.TestObjectType(Scene.Type("BonusPickup")) && !before.Contains(o))
                    .Select(o => o.Components.FindComponent<gp_StarBonus>()?.StarColor.ToString() ?? "bonus").ToArray();
            }

            // The first roll is set against PrizePercent 30 and the second against the gold
            // cut-off.
            Assert.Equal(new[] { "Silver" }, Drop(0, 29, 10));       // prize roll under 30 %: the silver star
            Assert.Equal(new[] { "Gold" }, Drop(0, 29, 9));          // star roll under 10: gold instead
            Assert.Equal(new[] { "bonus" }, Drop(0, 30, 49, 0));     // no prize; bonus roll under 50 %: a bonus item
            Assert.Empty(Drop(0, 30, 50));                           // neither
            // At x = 300 even rolls of 0 and 0, which give gold at x = 0, drop nothing.
            Assert.Empty(Drop(300, 0, 0));                           // at the edge of the hero's range: nothing

            Scene.Find<gp_PrizeDropComponent>("spaceEnemy0").ThePrize = Scene.Find("BronzeStar");
            Assert.Equal(new[] { "Bronze" }, Drop(0, 0, 1));         // other colours turn gold only on 0
            Assert.Equal(new[] { "Gold" }, Drop(0, 0, 0));
        }
    }
}
