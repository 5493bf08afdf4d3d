/*
 * Checks the main menu's cursor and its quit row through GameDriver. The highlight is read from
 * the last rendered line as the one word ending in "_hi". Quit opens the buy screen in trial mode
 * and ends the program directly outside it.
 */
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
            // Single throws unless exactly one word carries the "_hi" mark, so a menu that draws
            // no highlight, or two, fails here.
            return game.Shown.Last().Split(' ').Single(word => word.EndsWith("_hi"));
        }

        [Fact]
        public void DPadMovesTheHighlightAndWrapsAtBothEnds()
        {
            GameDriver game = new GameDriver().ToMainMenu();

            // The rows run play, scores, options, quit, so Up from play wraps to quit and Down
            // from quit wraps back to play.
            game.Tap(Pad.Up);
            Assert.Equal("quit_hi", Highlighted(game));
            game.Tap(Pad.Down);
            Assert.Equal("play_hi", Highlighted(game));
            game.Tap(Pad.Down);
            Assert.Equal("scores_hi", Highlighted(game));
        }

        [Fact]
        public void LeftStickMovesTheMenuHighlightTheWayItIsBound()
        {
            GameDriver game = new GameDriver().ToMainMenu();

            // The menu binds the left stick down to moving up.
            game.Tap(Pad.LeftThumbDownButton);
            Assert.Equal("quit_hi", Highlighted(game));
            game.Tap(Pad.LeftThumbUpButton);
            Assert.Equal("play_hi", Highlighted(game));
        }

        [Fact]
        public void QuitInTrialModeOpensTheBuyScreenWhoseBEndsTheProgram()
        {
            GameDriver game = new GameDriver().ToMainMenu();
            game.Tap(Pad.Up);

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

            game.Tap(Pad.Up);
            game.Tap(Pad.A);

            // Outside trial mode the menu stays on screen while the engine is told to exit.
            Assert.IsType<GuiMainMenu>(game.Screen);
            Assert.True(game.Engine.IsExiting);
        }
    }
}
