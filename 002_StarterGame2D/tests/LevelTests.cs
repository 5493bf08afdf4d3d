/*
 * Follows the level flow. The load screen opens space, where reaching the planet gate ends the
 * flight with a score dialog that opens that planet's loader and then the planet. Later flights
 * start at the last planet with the gate on the next one. The planet tests count the waves a
 * planet sends, while its hero can be seen, until the boss comes.
 */
using System.Collections.Generic;
using System.Linq;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Xunit;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    public class LevelTests
    {
        /// <summary>
        /// Returns the one open dialog of type T, or null if there is none.
        /// </summary>
        static T Dialog<T>() where T : GUIControl
        {
            return GUICanvas.Instance.DialogControls.OfType<T>().SingleOrDefault();
        }

        static List<T2DSceneObject> Spawned()
        {
            // Mounted enemies, such as boss guns, are left out.
            return GameDriver.Live(o => o.TestObjectType(Scene.Type("nme")) && !o.IsMounted);
        }

        [Fact]
        public void TheLoadScreenOpensSpaceWhereThePlanetGateEndsTheFlightWithItsScoreDialogThatLeadsToThePlanet()
        {
            GameDriver game = new GameDriver();
            Scene.AllLevels(game);
            Game.Instance.newGame();
            Game.Instance.Lives = 2;
            GUICanvas.Instance.SetContentControl(new GuiLoadScreen());
            // A on the load screen starts the flight.
            game.Tap(Pad.A);
            game.Seconds(0.2);
            Assert.IsType<GuiPlay>(game.Screen);
            T2DSceneObject hero = Scene.Find("hero");
            // On the first flight the gate sits on the ice planet.
            Assert.Equal(Scene.Find("IcePlanet").Position, Scene.Find("PlanetGate").Position);
            game.Seconds(3);
            Assert.NotEmpty(Spawned());
            Game.Instance.stars[5] = 1;
            Game.Instance.PlayerScore = 700;

            // Placed just short of the gate, the hero flies right for a second to reach it.
            hero.Position = new Vector2(175, 0);
            game.Hold(Pad.LeftThumbRightButton, 1);
            game.Seconds(0.1);
            Assert.NotNull(Dialog<GuiSpaceScoreScreen>());
            Assert.Contains("\"Victory!\" \"Level Score: 700\"", game.Shown.Last());
            // 2200 is 700 plus 1500 for the one gold star in stars[5].
            Assert.Contains("\"Total Score: 2200\"", game.Shown.Last());
            // The gate clears the spawned enemies, takes off the hero's gun mount, stops the
            // spawner and the hero's thrust.
            Assert.Empty(Spawned());
            Assert.Null(hero.GetMountedObject("gunmount"));
            Assert.False(Scene.Find<ai_SpawnSpace>("nme_spawn").Enable);
            Assert.Equal(0, hero.Components.FindComponent<in_DualStickControls>().Acceleration);

            game.Tap(Pad.A);
            Assert.Equal("GuiLoadIcePlanet", game.Screen.GetType().Name);
            // The space level is unloaded with the loader screen, so the hero is gone.
            Assert.Null(Scene.Find("hero"));
            game.Tap(Pad.A);
            game.Seconds(0.2);
            Assert.IsType<GuiPlay>(game.Screen);
            Assert.NotNull(Scene.Find<IcePlanetControlComponent>("IceControl"));
            // The score carries over into the planet level.
            Assert.Equal(2200, Game.Instance.PlayerScore);
        }

        [Theory]
        [InlineData(1, "GuiLoadJunglePlanet", "Jungle")]
        [InlineData(2, "GuiLoadDesertPlanet", "Desert")]
        [InlineData(3, "GuiLoadTerranPlanet", "Terran")]
        public void LaterFlightsStartAtTheLastPlanetAndTheirGateDialogLeadsToTheNextOne(int planetsDone, string loadScreen, string next)
        {
            GameDriver game = new GameDriver();
            Scene.AllLevels(game);
            game.Level(Scene.SpaceMapPath, Scene.SpaceMap, planetsDone: planetsDone);
            T2DSceneObject last = Scene.Find(Scene.Planets[planetsDone - 1] + "Planet");
            Assert.Equal(last.Position, Scene.Find("hero").Position);
            // The hero starts at the last planet and uses it as its respawn checkpoint.
            Assert.Equal(last.Position, Scene.Find<gp_PlayerComponent>("gamePlayHolder").CheckPoint);
            Assert.Equal(Scene.Find(next + "Planet").Position, Scene.Find("PlanetGate").Position);
            game.Seconds(3);
            Assert.Empty(GUICanvas.Instance.DialogControls);              // the help is for the first flight only

            Scene.Find("hero").Position = Scene.Find("PlanetGate").Position;
            game.Seconds(0.1);
            // The gate dialog here is dismissed with Start.
            game.Tap(Pad.Start);
            Assert.Equal(loadScreen, game.Screen.GetType().Name);
            InputManager.Instance.Keyboard.Press(Keys.Enter);               // every planet's loader takes Enter
            game.Seconds(0.02);
            InputManager.Instance.Keyboard.Release(Keys.Enter);
            game.Seconds(0.2);
            Assert.IsType<GuiPlay>(game.Screen);
            Assert.NotNull(Scene.Find(next + "Control"));
        }

        [Theory]
        [InlineData("Ice", 0, 50)]
        [InlineData("Jungle", 1, 65)]
        [InlineData("Desert", 2, 100)]
        [InlineData("Terran", 2, 120)]
        public void APlanetSendsItsDifficultysNumberOfWavesWhileTheShipIsSeenThenTheBoss(string planet, int difficulty, int events)
        {
            GameDriver game = new GameDriver();
            // The dice are set before the level loads, so every random draw the level makes uses
            // them.
            TorqueUtil.Random = new GameDriver.Rolls(8, 3, 11) { Fraction = 0 };
            game.Level(Scene.PlanetPath(planet), Scene.Planet(planet, Scene.Boss(1), 3), difficulty);
            // A hidden hero holds back the waves, as the empty list after five seconds shows.
            Scene.Find("hero").Visible = false;
            game.Seconds(5);
            Assert.Empty(Spawned());

            Scene.Find("hero").Visible = true;
            game.Seconds(1.6);
            Assert.Single(Spawned());
            T2DSceneObject boss = null;
            int frame = 0, lastWave = 0, waves = 1;
            // Steps frame by frame, for up to 300 s, until the boss appears. It records each rise
            // in the live enemy count as a new wave, along with the frame it came on.
            while (boss == null && frame++ < 60 * 300)
            {
                game.Seconds(1 / 60.0);
                if (Spawned().Count > waves)
                    (waves, lastWave) = (Spawned().Count, frame);
                boss = GameDriver.Live(o => o.Components.FindComponent<BossCountComponent>() != null).SingleOrDefault();
            }
            // events counts the waves plus the boss.
            Assert.Equal(events - 1, waves);
            // The boss arrives 8 s after the last wave.
            Assert.Equal(8, (frame - lastWave) / 60.0, 1);
            Assert.Equal(new Vector2(0, 78), boss.Position);
            // The boss comes with three guns mounted.
            Assert.Equal(3, GameDriver.Live(o => o.MountedTo == boss && o.TestObjectType(Scene.Type("nme"))).Count);
        }
    }
}
