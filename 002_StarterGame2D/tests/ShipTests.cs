/*
 * Drives the space level through GameDriver with held and tapped gamepad buttons and checks the
 * result after each input. The left stick turns and moves the ship, with the camera close behind.
 * The right stick aims and fires the mounted gun. Start opens a pause screen: A resumes play, and
 * B leaves for the high scores and then the main menu.
 */
using System.Linq;
using GarageGames.Torque.Core;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;
using Xunit;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    public class ShipTests
    {
        /// <summary>
        /// Shots are found by their gp_DealsDamage component among registered objects only, so a
        /// shot unregistered at the end of a frame no longer counts.
        /// </summary>
        static T2DSceneObject[] Shots()
        {
            return TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>().Where(o => o.Components.FindComponent<gp_DealsDamage>() != null).ToArray();
        }

        [Fact]
        public void LeftStickSteersTheShipAndTheCameraFollowsRightStickAimsTheGunAndFires()
        {
            GameDriver game = new GameDriver().Level(Scene.SpaceMapPath, Scene.SpaceMap);
            Scene.Find<ai_SpawnSpace>("nme_spawn").Enable = false;
            T2DSceneObject hero = Scene.Find("hero");
            T2DSceneObject gun = hero.GetMountedObject("gunmount");

            // One second of right moves the ship from the origin to about x 20 while it faces 90
            // degrees.
            game.Hold(Pad.LeftThumbRightButton, 1);
            Assert.Equal(90, hero.Rotation);
            Assert.InRange(hero.Position.X, 19, 21);
            Assert.InRange(Vector2.Distance(hero.Position, Scene.Find("Camera").Position), 0, 0.5f);
            // Within 0.1 s of release the ship has no velocity left, so it does not drift.
            game.Seconds(0.1);
            Assert.Equal(Vector2.Zero, hero.Physics.Velocity);

            game.Hold(Pad.RightThumbUpButton, 0.3);
            // The gun aims up at 0 degrees though the ship faces 90, so its aim does not follow
            // the ship's turn.
            Assert.Equal(0, gun.Rotation);
            Assert.InRange(Vector2.Distance(hero.Position + new Vector2(2, 0), gun.Position), 0, 0.001f); // the link point turns with the ship
            T2DSceneObject shot = Assert.Single(Shots());
            // The shot flies straight up at 120 units a second, negative y being up.
            Assert.Equal(new Vector2(0, -120), shot.Physics.Velocity);
            // Released, the gun stops; the shot dies where the camera's view ends.
            game.Seconds(0.5);
            Assert.Empty(Shots());
            game.Hold(Pad.RightThumbLeftButton, 0.05);
            Assert.Equal(270, gun.Rotation);
        }
    
        [Fact]
        public void StartPausesTheGameAResumesItAndBQuitsToTheHighScores()
        {
            GameDriver game = new GameDriver().Level(Scene.SpaceMapPath, Scene.SpaceMap);
            T2DSceneObject hero = Scene.Find("hero");

            game.Tap(Pad.Start);
            Assert.Equal("GuiPauseScreen", GarageGames.Torque.GUI.GUICanvas.Instance.DialogControls.Single().Name);
            Assert.Equal(0, game.Engine.GameTimeScale);
            // The pause screen's map shadows the ship's: the stick moves nothing, Start pushes no second pause.
            game.Hold(Pad.LeftThumbRightButton, 0.5);
            game.Tap(Pad.Start);
            // With the time scale at 0 the engine step skips every tick, so the ship stays at the
            // origin.
            Assert.Equal(Vector2.Zero, hero.Position);
            Assert.Single(GarageGames.Torque.GUI.GUICanvas.Instance.DialogControls);

            game.Tap(Pad.A);
            Assert.Empty(GarageGames.Torque.GUI.GUICanvas.Instance.DialogControls);
            Assert.Equal(1, game.Engine.GameTimeScale);
            game.Hold(Pad.LeftThumbRightButton, 0.5);
            Assert.True(hero.Position.X > 9);

            game.Tap(Pad.Start);
            game.Tap(Pad.B);
            Assert.IsType<GuiHighScoresScreen2>(game.Screen);
            Assert.Equal(1, game.Engine.GameTimeScale);
            Assert.False(hero.IsRegistered);
            game.Tap(Pad.A);
            Assert.IsType<GuiMainMenu>(game.Screen);
        }
    }
}
