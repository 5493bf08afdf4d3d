/*
 * Fights each of the four bosses on its planet level and kills the boss ship's three mounted guns.
 * It checks that only the gun deaths count, that each death scores, and that the last death stops
 * the ship and clears the other enemies. It then checks the crash that shrinks the ship and pulls
 * its shadow in, the explosion, and the score dialog whose A press records the planet and opens
 * the next load screen, or the win screen after the fourth.
 */
using System.Collections.Generic;
using System.Linq;
using GarageGames.Torque.GUI;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;
using Xunit;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    public class BossTests
    {
        /// <summary>
        /// Lists the names of the mounts still in use (those not marked for delete), without
        /// repeats and sorted, so the comparison does not depend on mount order.
        /// </summary>
        static List<string> Mounts(T2DSceneObject boss)
        {
            List<T2DSceneObject> mounted = new List<T2DSceneObject>();
            boss.GetMountedObjects("*", mounted);
            return mounted.Where(m => !m.MarkForDelete).Select(m => m.MountedName).Distinct().OrderBy(n => n).ToList();
        }

        [Theory]
        [InlineData(1, "Engine1 Engine2 Engine3 Engine4 Engine5 Engine6 Gun1 Gun2 Gun3 Launcher1 LinkPoint8 LinkPoint9")]
        [InlineData(2, "Engine1 Engine2 Engine3 Engine4 Engine5 Engine6 Gun1 Gun2 Gun3 LinkPoint8 LinkPoint9")]
        [InlineData(3, "Engine1 Engine2 Engine3 Engine4 Gun1 Gun2 Gun3 Gun4 Gun5 Launcher1")]
        [InlineData(4, "Engine1 Engine2 Engine3 Engine4 Gun1 Gun2 Gun3 Gun4 Gun5 Launcher1")]
        public void EachBossGunsDeathIsCountedAndTheLastStartsTheCrashThatEndsInTheScoreDialog(int number, string keptMounts)
        {
            string planet = Scene.Planets[number - 1];
            // planetsDone is one less than the boss number, so the boss met is the one that guards
            // the next planet.
            GameDriver game = new GameDriver(trial: false).Level(Scene.PlanetPath(planet), Scene.Planet(planet, Scene.Boss(number), 3), planetsDone: number - 1);
            T2DSceneObject boss = GameDriver.Spawn("bossShip", 0, 0);
            BossCountComponent count = boss.Components.FindComponent<BossCountComponent>();
            T2DSceneObject[] guns = GameDriver.Live(o => o.MountedTo == boss && o.TestObjectType(Scene.Type("nme"))).ToArray();
            Assert.Equal(3, guns.Length);
            game.Seconds(2);
            // This ordinary enemy is there only to show that the boss's death removes it too.
            T2DSceneObject enemy = GameDriver.Spawn("spawn_2L", 60, 60);

            guns[0].Components.FindComponent<gp_TakesDamage>().DoDamage(1);
            // One point of damage does not kill the gun, so nothing is counted yet.
            Assert.Equal(0, count.HitCount);
            guns[0].Components.FindComponent<gp_TakesDamage>().DoDamage(1);
            guns[1].Components.FindComponent<gp_TakesDamage>().DoDamage(2);
            game.Seconds(0.1);
            Assert.Equal(2, count.HitCount);
            Assert.Equal(new Vector2(50), boss.Size);
            // 1000 after two guns and a 1500 level score after the third come to 500 for each gun.
            Assert.Equal(1000, Game.Instance.PlayerScore);

            guns[2].Components.FindComponent<gp_TakesDamage>().DoDamage(2);
            game.Seconds(0.1);
            Assert.Equal(3, count.HitCount);
            Assert.Equal(Vector2.Zero, boss.Physics.Velocity);
            Assert.False(enemy.IsRegistered);
            // Engine1-4 hold the electric effects now, Gun1-3 the guns' wrecks.
            Assert.Equal(keptMounts, string.Join(" ", Mounts(boss)));
            Assert.True(boss.Size.Y < 50);
            float offset = boss.Components.FindComponent<gp_Shadow>().Offset;
            // Six frames make 0.1 s. Boss 1 gives 10 × 0.995⁶ ≈ 9.704 and the others 10 × 0.9⁶ ≈
            // 5.314.
            Assert.Equal(10 * System.Math.Pow(number == 1 ? 0.995 : 0.9, 6), offset, 3);   // six ticks of the crash: the shadow closes in
            // The shadow is found as the only live object whose width lies between 35 and 43.
            T2DSceneObject shadow = GameDriver.Live(o => o.Size.X > 35 && o.Size.X < 43).Single();
            Assert.Equal(offset, Vector2.Distance(shadow.Position, boss.Position), 0);

            game.Seconds(2.3);
            Assert.False(boss.IsRegistered);
            Assert.Equal("explosion03", game.LastSound);
            Assert.Equal(0, Scene.Find<in_DualStickControls>("hero").Acceleration);
            Assert.NotNull(GUICanvas.Instance.DialogControls.OfType<GuiScoreScreen>().SingleOrDefault());
            Assert.Contains("\"Victory!\" \"Level Score: 1500\"", game.Shown.Last());

            // A on the score dialog records this planet as done and clears every dialog.
            game.Tap(Pad.A);
            Assert.Equal(number, Game.Instance.PlanetDone);
            Assert.Equal(number < 4 ? "GuiLoadScreen" : "GuiWin", game.Screen.GetType().Name);
            Assert.Empty(GUICanvas.Instance.DialogControls);
        }
    }
}
