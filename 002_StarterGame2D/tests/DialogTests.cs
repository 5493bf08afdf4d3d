/*
 * Checks the flight's score dialog, the boss score dialog in trial mode and the first flight's
 * timed guide dialogs. The score dialog pays the level's stars at rates that grow with difficulty
 * and adds them to the score.
 */
using System.Linq;
using GarageGames.Torque.GUI;
using Xunit;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    public class DialogTests
    {
        [Theory]
        [InlineData(0, 100, 1000, 3000)]
        [InlineData(1, 150, 1500, 4500)]
        [InlineData(2, 200, 2000, 6000)]
        public void ScoreDialogsPayTheLevelsStarsByDifficulty(int difficulty, int bronze, int silver, int gold)
        {
            GameDriver game = GameDriver.QuietSpace(difficulty);
            // Only the last three entries are paid, as 1 bronze, 2 silver and 3 gold. At
            // difficulty 1 that is 1 × 150 + 2 × 750 + 3 × 1500, which gives the 150, 1500 and
            // 4500 above.
            Game.Instance.stars = new[] { 9, 9, 9, 1, 2, 3 };
            Game.Instance.PlayerScore = 500;

            GUICanvas.Instance.PushDialogControl(new GuiSpaceScoreScreen(), 0);
            // 0.02 s runs two frames, enough for the dialog to pay out and draw.
            game.Seconds(0.02);
            Assert.EndsWith($"\"Level Score: 500\" \"{gold}\" \"{silver}\" \"{bronze}\" \"Total Score: {500 + bronze + silver + gold}\" GUI_Gold GUI_Silver GUI_Bronze", game.Shown.Last());
            Assert.Equal(500 + bronze + silver + gold, Game.Instance.PlayerScore);
        }

        [Fact]
        public void InTrialModeTheBossScoreDialogLeadsToTheBuyScreenNotTheNextFlight()
        {
            // A GameDriver made with no arguments runs in trial mode.
            GameDriver game = GameDriver.QuietSpace();
            GUICanvas.Instance.PushDialogControl(new GuiScoreScreen(), 0);

            game.Tap(Pad.Start);
            Assert.IsType<GuiBuyScreen>(game.Screen);
            Assert.Equal(1, Game.Instance.PlanetDone);
        }

        [Fact]
        public void TheFirstFlightShowsTheFiveGuidesFromItsSecondSecondForFiveSecondsEachThenTheHelpGoes()
        {
            GameDriver game = GameDriver.QuietSpace();
            // The first guide appears between 1.9 s and 2.1 s into the flight.
            game.Seconds(1.9);
            Assert.Empty(GUICanvas.Instance.DialogControls);
            game.Seconds(0.2);
            Assert.IsType<GuiHelpDialog>(GUICanvas.Instance.DialogControls.Single());
            Assert.Contains("| GuiHelpDialog: guide_0", game.Shown.Last());
            for (int i = 1; i < 5; i++)
            {
                game.Seconds(5.25);                                      // 5 s by its clock of whole milliseconds a frame
                Assert.Contains("| GuiHelpDialog: guide_" + i, game.Shown.Last());
            }
            // After the fifth guide's five seconds the help dialog closes.
            game.Seconds(5.25);
            Assert.Empty(GUICanvas.Instance.DialogControls);
        }
    }
}
