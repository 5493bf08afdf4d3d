using System.Linq;
using GarageGames.Torque.GUI;
using Xunit;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    public class MainMenuTests
    {
        static string Highlighted(GameDriver game)
        {
            return game.Shown.Last().Split(' ').Single(word => word.EndsWith("_hi"));
        }

        [Fact]
        public void DPadMovesTheHighlightAndWrapsAtBothEnds()
        {
            GameDriver game = new GameDriver().ToMainMenu();

            game.Tap(Pad.DPadUp);
            Assert.Equal("quit_hi", Highlighted(game));
            game.Tap(Pad.DPadDown);
            Assert.Equal("play_hi", Highlighted(game));
            game.Tap(Pad.DPadDown);
            Assert.Equal("scores_hi", Highlighted(game));
        }

        [Fact]
        public void LeftStickReachesTheMenuThroughItsOwnCommandNumbering()
        {
            GameDriver game = new GameDriver().ToMainMenu();

            // The menu binds MoveCommandType.Player1Backward (stick down) to moving up.
            game.Tap(Pad.LeftThumbDown);
            Assert.Equal("quit_hi", Highlighted(game));
            game.Tap(Pad.LeftThumbUp);
            Assert.Equal("play_hi", Highlighted(game));
        }

        [Fact]
        public void QuitInTrialModeOpensTheBuyScreenWhoseBEndsTheProgram()
        {
            GameDriver game = new GameDriver().ToMainMenu();
            game.Tap(Pad.DPadUp);

            game.Tap(Pad.A);
            Assert.IsType<GuiBuyScreen>(game.Screen);
            Assert.False(game.Engine.IsExiting);

            game.Tap(Pad.B);
            Assert.True(game.Engine.IsExiting);
        }

        [Fact]
        public void QuitOutsideTrialModeEndsTheProgramFromAMenuWithoutBuy()
        {
            GameDriver game = new GameDriver(trial: false).ToMainMenu();
            Assert.Equal("GuiMainMenu: MainMenuScreen play play_hi scores options quit", game.Shown.Last());

            game.Tap(Pad.DPadUp);
            game.Tap(Pad.A);

            Assert.IsType<GuiMainMenu>(game.Screen);
            Assert.True(game.Engine.IsExiting);
        }
    }
}
