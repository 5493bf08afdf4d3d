/*
 * Steps a new game through both splash screens and the start screen to the main menu, reading what
 * each screen shows from game.Shown.
 */
using System.Linq;
using GarageGames.Torque.GUI;
using Xunit;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    public class StartUpTests
    {
        [Fact]
        public void SplashesFadeForFourSecondsEachThenStartScreenLeadsToMenuWithPlayHighlighted()
        {
            GameDriver game = new GameDriver();
            game.Seconds(3.9);
            Assert.Equal(new[] { "GuiSplashScreen: splashStudio" }, game.Shown);
            // At 4.1 s the second splash has replaced the first; at 8.1 s the start screen shows.
            game.Seconds(0.2);
            Assert.Equal("GuiSplashScreen: SplashGG", game.Shown.Last());
            game.Seconds(4.0);
            Assert.Equal("GuiStartScreen: StartScreen \"Press Start\"", game.Shown.Last());

            game.Tap(Pad.Start);

            Assert.IsType<GuiMainMenu>(game.Screen);
            Assert.Equal("GuiMainMenu: MainMenuScreen play play_hi scores options buy quit", game.Shown.Last());
        }
    }
}
