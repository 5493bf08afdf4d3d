/*
 * Checks through GameDriver what a ship's death in the space level sets off: a lost life and a HUD
 * update, a respawn that waits about four unpaused game seconds, the checkpoint that sets where
 * the ship returns, and the failure dialog once no life is left. Each test builds a quiet space
 * scene, finds objects by name through Scene, and steps game time so that each assertion falls on
 * a known side of a timer.
 */
using System.Linq;
using GarageGames.Torque.GUI;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;
using Xunit;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    public class LivesTests
    {
        [Fact]
        public void ADeadShipLosesALifeAndFourGameSecondsLaterComesBackAtTheCheckpointWithTheEnemiesCleared()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject hero = Scene.Find("hero");
            gp_TakesDamage health = hero.Components.FindComponent<gp_TakesDamage>();
            Scene.Find<gp_PlayerComponent>("gamePlayHolder").CheckPoint = new Vector2(30, 40);
            T2DSceneObject enemy = GameDriver.Spawn("spaceEnemy0", 100, 0);
            hero.Position = new Vector2(10, 10);

            // 150 is more than the hero's 100 hit points, so the ship dies at once; the quiet
            // scene starts with two lives (PickupTests asserts this), which leaves one.
            health.DoDamage(150);
            game.Seconds(0.1);
            Assert.False(hero.Visible);
            Assert.Equal(1, Game.Instance.Lives);
            Assert.Equal(Vector2.Zero, hero.Position);
            // The appended " |" means the match holds only if the line ends right after a single
            // hero_icon, one icon for the one remaining life.
            Assert.Contains("\"Score: 0\" \"Energy\" hero_icon:32 |", game.Shown.Last() + " |");

            game.Tap(Pad.Start);
            game.Seconds(5);                       // paused: game time stands
            game.Tap(Pad.A);
            // The ship is still hidden 3.8 game seconds after death (0.1 + 3.7) and is back by
            // 4.1, so the five paused seconds did not count.
            game.Seconds(3.7);
            Assert.False(hero.Visible);
            Assert.Equal(1, Game.Instance.Lives);
            game.Seconds(0.3);
            Assert.True(hero.Visible);
            Assert.Equal(new Vector2(30, 40), hero.Position);
            Assert.Equal(hero.Position, Scene.Find("Camera").Position);
            // Hit points come back to the holder's StartHitPoints of 100, and the enemy is gone
            // because the holder sets KillEmAll.
            Assert.Equal(100, health.HitPoints);
            Assert.False(enemy.IsRegistered);
            // The mounted object fades like the three-second SpawnSafe template and is gone 3.1
            // seconds later.
            T2DSceneObject safe = hero.GetMountedObject("");
            Assert.NotNull(safe);
            game.Seconds(3.1);
            Assert.False(safe.IsRegistered);
        }

        [Fact]
        public void TheCheckpointMovesWhenTheShipEntersACheckpointTriggerOrTheTriggerHook()
        {
            GameDriver game = GameDriver.QuietSpace();
            T2DSceneObject holder = Scene.Find("gamePlayHolder");
            gp_PlayerComponent player = holder.Components.FindComponent<gp_PlayerComponent>();
            // The checkpoint watches only the hero type, so the enemy spawned on it below leaves
            // the checkpoint at zero.
            Scene.Register(Scene.Make(null, 10, null, Scene.Component("CheckPointComponent", new { HeroType = Scene.Type("hero"), GamePlayContainer = holder })).At(30, 0));
            Scene.Register(Scene.Make(null, 10, null, new DirectionalTriggerComponent { OnEnter = GameJunkCompnent.TriggerCollision }).At(0, 30));

            GameDriver.Spawn("spaceEnemy0", 30, 0);
            game.Seconds(0.1);
            Assert.Equal(Vector2.Zero, player.CheckPoint);

            // At Acceleration 20, 1.3 seconds of right stick carry the ship into the box at (30,
            // 0), and the checkpoint takes the box's position.
            game.Hold(Pad.LeftThumbRightButton, 1.3);
            Assert.Equal(new Vector2(30, 0), player.CheckPoint);
            game.Hold(Pad.LeftThumbLeftButton, 1.5);
            game.Hold(Pad.LeftThumbDownButton, 1.5);
            Assert.Equal(new Vector2(0, 30), player.CheckPoint);
        }

        [Fact]
        public void LosingTheLastLifeShowsTheFailureDialogWhoseAcceptLeadsToTheHighScores()
        {
            GameDriver game = GameDriver.QuietSpace();
            Game.Instance.Lives = 0;
            Game.Instance.PlayerScore = 1200;

            Scene.Find<gp_TakesDamage>("hero").DoDamage(100);
            game.Seconds(5);
            // A death at zero lives takes the count to -1 and opens the score dialog; the ship
            // does not come back.
            Assert.Equal(-1, Game.Instance.Lives);
            Assert.False(Scene.Find("hero").Visible);
            Assert.Single(GUICanvas.Instance.DialogControls.OfType<GuiScoreScreen>());
            Assert.Contains("\"Failure.\" \"Level Score: 1200\"", game.Shown.Last());

            game.Tap(Pad.A);
            Assert.IsType<GuiHighScoresScreen2>(game.Screen);
            Assert.Null(Scene.Find("hero"));
        }
    }
}
