/*
 * Drives the menus and screens with pad and keyboard taps through GameDriver, then reads the last
 * rendered line: its plain words name images, some with a width, and its quoted words are the
 * drawn text. The helpers either parse that line (highlight, volume bars, score rows) or walk the
 * main menu to a screen; Finish feeds a score into the table the way a finished game would. The
 * first group of tests checks where each screen leads. The second checks the rules those screens
 * rely on: the score table, rank titles, volume steps and cursor wrapping.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Xna.Framework.GamerServices;
using Xunit;
using Keys = Microsoft.Xna.Framework.Input.Keys;
using Pad = GarageGames.Torque.Sim.XGamePadDevice.GamePadObjects;

namespace StarterGame2D.Tests
{
    /// <summary>The screens the main menu leads to, reached with the pad and keys as a player reaches them.</summary>
    public class ScreenTests
    {
        static string Line(GameDriver game)
        {
            return game.Shown.Last();
        }

        static string Highlighted(GameDriver game)
        {
            // All "_hi" words are joined here, so a line with none gives an empty string instead
            // of failing.
            return string.Join(" ", Line(game).Split(' ').Where(word => word.EndsWith("_hi")));
        }

        /// <summary>The options screen's SFX and Music fills: the word drawn over each red back, "-" when hidden.</summary>
        static string[] Bars(GameDriver game)
        {
            // Each volume row draws a 400-wide red back, so splitting on it leaves one segment per
            // row after the first. A segment that starts with greenBar gives that word, such as
            // "greenBar:218", and any other segment gives "-".
            return Line(game).Split(new[] { "redBar:400 " }, System.StringSplitOptions.None).Skip(1)
                .Select(rest => rest.StartsWith("greenBar") ? rest.Split(' ')[0] : "-").ToArray();
        }

        /// <summary>The high-score table's rows as shown: name, score, difficulty word, rank title.</summary>
        static List<string[]> Rows(GameDriver game)
        {
            // After splitting on quote marks, the odd-numbered pieces are the quoted texts.
            string[] texts = Line(game).Split('"').Where((text, i) => i % 2 == 1).ToArray();
            // There are 41 texts: ten rows of four, then one more that no row reads.
            Assert.Equal(41, texts.Length);
            // Row r takes texts 4r to 4r + 3 as its name, score, difficulty word and rank title.
            return Enumerable.Range(0, 10).Select(row => texts.Skip(row * 4).Take(4).ToArray()).ToList();
        }

        static GameDriver ToOptions(GameDriver game)
        {
            // From play, two Downs reach options; in ToScores, one Down reaches scores.
            game.Tap(Pad.Down);
            game.Tap(Pad.Down);
            game.Tap(Pad.A);
            Assert.IsType<GuiOptionsScreen>(game.Screen);
            return game;
        }

        static GameDriver ToScores(GameDriver game)
        {
            game.Tap(Pad.Down);
            game.Tap(Pad.A);
            Assert.IsType<GuiHighScoresScreen>(game.Screen);
            return game;
        }

        /// <summary>A finished game's score handed to the table, as the screens after a game do.</summary>
        static void Finish(int score, int difficulty)
        {
            // newGame comes first, so the score and difficulty set after it are the ones
            // doTheScores enters.
            Game.Instance.newGame();
            Game.Instance.PlayerScore = score;
            Game.Instance.Difficulty = difficulty;
            Game.Instance.doTheScores();
        }

        // ---- each screen's job ----

        [Fact]
        public void MainMenuRowsOpenScoresOptionsBuyAndPlayStartsANewGameAtTheLevelMenu()
        {
            GameDriver game = new GameDriver().ToMainMenu();

            ToScores(game);
            game.Tap(Pad.A);
            Assert.IsType<GuiMainMenu>(game.Screen);
            ToOptions(game);
            game.Tap(Pad.B);
            game.Tap(Pad.Up);
            game.Tap(Pad.Up);
            game.Tap(Pad.A);
            Assert.IsType<GuiBuyScreen>(game.Screen);
            game.Tap(Pad.A);
            Assert.Equal("play_hi", Highlighted(game));

            Game.Instance.PlayerScore = 5000;
            Game.Instance.PlanetDone = 3;
            Game.Instance.Difficulty = 2;
            // Choosing play resets the game's state: the score string, PlanetDone and Difficulty
            // (back to 1), whatever values they had.
            game.Tap(Pad.A);

            Assert.IsType<GuiLevelMenu>(game.Screen);
            Assert.Equal("Score: 0", Game.Instance.ScoreString);
            Assert.Equal(0, Game.Instance.PlanetDone);
            Assert.Equal(1, Game.Instance.Difficulty);
        }

        [Fact]
        public void LevelMenuStartsOnNormalAndItsChoiceSetsDifficultyAndLivesThenOpensTheLoadScreen()
        {
            GameDriver game = new GameDriver().ToMainMenu();
            game.Tap(Pad.A);
            Assert.Equal("normalLvl_hi", Highlighted(game));
            // Lives is set out of range so the test can show that the level choice gives a fresh
            // count of 2.
            Game.Instance.Lives = -1;

            // The rows run easy, normal, hard, so Down from normal picks hard, difficulty 2.
            game.Tap(Pad.Down);
            game.Tap(Pad.A);

            Assert.IsType<GuiLoadScreen>(game.Screen);
            Assert.Equal(2, Game.Instance.Difficulty);
            Assert.Equal(2, Game.Instance.Lives);
        }

        [Fact]
        public void LevelMenuTakesTheKeyboardArrowsAndEnter()
        {
            GameDriver game = new GameDriver().ToMainMenu();
            game.Tap(Pad.A);

            game.Tap(Keys.Up);
            Assert.Equal("easyLvl_hi", Highlighted(game));
            game.Tap(Keys.Enter);

            Assert.IsType<GuiLoadScreen>(game.Screen);
            Assert.Equal(0, Game.Instance.Difficulty);
        }

        [Fact]
        public void BBackAndEscapeLeaveTheLevelMenuForTheMainMenu()
        {
            GameDriver game = new GameDriver().ToMainMenu();
            foreach (System.Action back in new System.Action[] { () => game.Tap(Pad.B), () => game.Tap(Pad.Back), () => game.Tap(Keys.Escape) })
            {
                game.Tap(Pad.A);
                Assert.IsType<GuiLevelMenu>(game.Screen);
                back();
                Assert.IsType<GuiMainMenu>(game.Screen);
            }
        }

        [Fact]
        public void LoadScreenShowsLoadingThenTenFramesLaterLoadsTheSpaceMapAndShowsThePlayScreen()
        {
            GameDriver game = new GameDriver().ToMainMenu();
            game.Tap(Pad.A);
            Game.Instance.PlanetDone = 2;
            game.Tap(Pad.A);
            // PlanetDone 2 shows as the SpaceLoad_2 image; the first A on this screen starts
            // loading, and the text changes.
            Assert.Equal("GuiLoadScreen: SpaceLoad_2 \"Press @  when ready.\"", Line(game));

            game.Tap(Pad.A);
            Assert.Equal("GuiLoadScreen: SpaceLoad_2 \"Loading:\"", Line(game));
            // Counting the tap's frame as the first, these are frames 2 to 9; nothing loads until
            // the tenth step below.
            for (int frame = 2; frame < 10; frame++)
                game.Engine.Step();
            Assert.IsType<GuiLoadScreen>(game.Screen);
            Assert.Empty(Game.Instance.SceneLoader.LoadedScenes);
            game.Engine.Step();

            Assert.IsType<GuiPlay>(game.Screen);
            Assert.Equal("data\\levels\\Space_Map.txscene", Game.Instance.SceneLoader.LoadedScenes.Single().Path);
            // Two hero icons stand for the two lives the normal choice gave; no greenBar is drawn
            // at this point.
            Assert.Equal("GuiPlay: redBar:200 barOverlay:200 \"Score: 0\" \"Energy\" hero_icon:32 hero_icon:32", Line(game));
            Game.Instance.PlayerScore = 1234;
            Game.Instance.HealthLevel = 40;
            Game.Instance.Lives = 1;
            game.Engine.Step();
            // The green fill is twice the health level, so 40 gives 80 in the 200-wide bar, and
            // one life shows one icon.
            Assert.Equal("GuiPlay: redBar:200 greenBar:80 barOverlay:200 \"Score: 1234\" \"Energy\" hero_icon:32", Line(game));
        }

        [Fact]
        public void OptionsLeftAndRightChangeTheChosenVolumeAndRedrawItsBar()
        {
            GameDriver game = ToOptions(new GameDriver().ToMainMenu());
            // The bar widths fit the volume times 400, rounded, in steps of one eleventh: 6/11
            // gives 218, 7/11 gives 255 and 5/11 gives 182.
            Assert.Equal(new[] { "greenBar:218", "greenBar:218" }, Bars(game));

            game.Tap(Pad.Right);
            Assert.Equal(new[] { "greenBar:255", "greenBar:218" }, Bars(game));
            // On this screen the left stick moves the cursor down, from the SFX row to the music
            // row.
            game.Tap(Pad.LeftThumbDownButton);
            Assert.Equal("music_volume_hi", Highlighted(game));
            game.Tap(Pad.LeftThumbLeftButton);

            Assert.Equal(new[] { "greenBar:255", "greenBar:182" }, Bars(game));
            Assert.Equal(0.6363f, Game.Instance.SFXVol, 4);
            Assert.Equal(0.4545f, Game.Instance.MusicVol, 4);
        }

        [Fact]
        public void OptionsCreditsRowOpensTheCreditsWhoseAcceptReturnsToTheMenuAsBackAndSelectOnAVolumeRowDo()
        {
            GameDriver game = ToOptions(new GameDriver().ToMainMenu());
            game.Tap(Pad.B);
            Assert.IsType<GuiMainMenu>(game.Screen);
            ToOptions(game);
            // A on the SFX row, where ToOptions leaves the cursor, returns to the menu just as B
            // does.
            game.Tap(Pad.A);
            Assert.IsType<GuiMainMenu>(game.Screen);
            ToOptions(game);

            game.Tap(Pad.Down);
            game.Tap(Pad.Down);
            Assert.EndsWith("credits credits_hi \"Press @  for credits\"", Line(game));
            game.Tap(Pad.A);
            Assert.Equal("GuiCreditsScreen: CreditsScreen \"Press @  for menu\"", Line(game));
            game.Tap(Keys.Enter);

            Assert.IsType<GuiMainMenu>(game.Screen);
        }

        [Fact]
        public void ScoresShowsTheTenDefaultRowsInTrialModeAndAcceptReturns()
        {
            GameDriver game = ToScores(new GameDriver().ToMainMenu());

            List<string[]> rows = Rows(game);
            // 295000 is five fifty-thousands, which gives Ensign.
            Assert.Equal(new[] { "SelviLorGame", "295000", "Junior", "Ensign" }, rows[0]);
            Assert.Equal(new[] { "295000", "250000", "200000", "150000", "100000", "75000", "65000", "50000", "35000", "25000" },
                rows.Select(row => row[1]));
            game.Tap(Keys.Escape);
            Assert.IsType<GuiMainMenu>(game.Screen);
        }

        [Fact]
        public void BuyScreenXAsksForSignInAndStaysThenAPurchaseGivesWayToTheThankYouScreen()
        {
            GameDriver game = new GameDriver().ToMainMenu();
            game.Tap(Pad.Up);
            game.Tap(Pad.Up);
            game.Tap(Pad.A);

            game.Tap(Pad.X);
            Assert.IsType<GuiBuyScreen>(game.Screen);
            Assert.False(game.Engine.IsExiting);

            // Leaving simulated trial mode makes the next step replace the buy screen with the
            // thank-you screen.
            Guide.SimulateTrialMode = false;
            game.Engine.Step();
            Assert.Equal("GuiThankScreen: ThankScreen", Line(game));
            game.Tap(Pad.A);
            Assert.Equal("GuiMainMenu: MainMenuScreen play play_hi scores options quit", Line(game));
        }

        // ---- the rules they rest on ----

        [Fact]
        public void OutsideTrialANewScoreGoesInAtTheFirstLowerRowATieDoesNotPlaceAndTheTableKeepsTenRows()
        {
            new GameDriver(trial: false).ToMainMenu();

            Finish(120000, 2);
            // hs_pos is the zero-based row taken: 120000 goes in after 150000 at row 4, and the
            // player score becomes -1 once entered.
            Assert.Equal(4, Game.Instance.hs_pos);
            Assert.Equal(-1, Game.Instance.PlayerScore);
            Finish(100000, 0);
            // The old 100000 now sits at row 5, and an equal score goes below it, at row 6.
            Assert.Equal(6, Game.Instance.hs_pos);
            Finish(50000, 1);
            // After two inserts, 50000 ties the last row, so it is not placed and hs_pos is 11,
            // past the ten rows.
            Assert.Equal(11, Game.Instance.hs_pos);

            // The two inserts push 35000 and 25000 off the end of the table.
            Assert.Equal(new[] { 295000, 250000, 200000, 150000, 120000, 100000, 100000, 75000, 65000, 50000 },
                Game.HighScores.Select(row => row.Score));
            Assert.Equal(new[] { "AKA No Name", "SelviLorGame", "AKA No Name" }, Game.HighScores.Skip(4).Take(3).Select(row => row.PlayerName));
            Assert.Equal(2, Game.HighScores[4].Level);
        }

        [Fact]
        public void OutsideTrialTheTableIsSavedToHighscoresXmlAndTheNextStartShowsIt()
        {
            GameDriver first = new GameDriver(trial: false).ToMainMenu();
            Finish(120000, 2);
            // The table is written under the driver's storage folder, and a second driver given
            // the same folder reads it back.
            Assert.True(File.Exists(Path.Combine(first.Storage, "InvaderScores", "highscores.xml")));

            GameDriver next = ToScores(new GameDriver(trial: false, storage: first.Storage).ToMainMenu());

            List<string[]> rows = Rows(next);
            // 120000 is two fifty-thousands, which gives Pilot, and difficulty 2 shows as Daddy;
            // only 25000 fell off, so 35000 is last.
            Assert.Equal(new[] { "AKA No Name", "120000", "Daddy", "Pilot" }, rows[4]);
            Assert.Equal("35000", rows[9][1]);
        }

        [Fact]
        public void InTrialModeNoScoreEntersTheTableAndNothingIsStored()
        {
            GameDriver game = new GameDriver().ToMainMenu();

            Finish(400000, 1);

            Assert.Equal(new[] { "SelviLorGame", "295000", "Junior", "Ensign" }, Rows(ToScores(game))[0]);
            // In trial mode the storage folder is not even created.
            Assert.False(Directory.Exists(game.Storage));
        }

        [Fact]
        public void RankTitleIsTheScoreInFiftyThousandsUpToAdmiralAndTheDifficultyIsAWord()
        {
            GameDriver game = new GameDriver().ToMainMenu();
            // The scores sit in pairs around the fifty-thousand boundaries: 450000 (9) and above
            // give Admiral, 449999 and 400000 (8) Captain, 150000 (3) Cheif Pilot, 100000 (2)
            // Pilot, 99999 and 50000 (1) Apprentice, and 49999 and 0 Recruit.
            int[] scores = { 3000000, 450000, 449999, 400000, 150000, 100000, 99999, 50000, 49999, 0 };
            // Replacing Game.HighScores before opening the screen makes it draw these rows; Level
            // cycles through 0, 1 and 2 to show each difficulty word.
            Game.HighScores = scores.Select((score, i) => new Game.HighScoreData { PlayerName = "p" + i, Score = score, Level = i % 3 }).ToList();

            List<string[]> rows = Rows(ToScores(game));

            Assert.Equal(new[] { "Admiral", "Admiral", "Captain", "Captain", "Cheif Pilot", "Pilot", "Apprentice", "Apprentice", "Recruit", "Recruit" },
                rows.Select(row => row[3]));
            Assert.Equal(new[] { "Junior", "Normal", "Daddy" }, rows.Take(3).Select(row => row[2]));
        }

        [Fact]
        public void VolumeStopsAtFullAndAtSilenceWhereItsBarIsHidden()
        {
            GameDriver game = ToOptions(new GameDriver().ToMainMenu());

            // Seven steps up from 6/11 would pass 1, but the volume stops at 1 and the bar at 400.
            for (int i = 0; i < 7; i++)
                game.Tap(Pad.Right);
            Assert.Equal(1f, Game.Instance.SFXVol);
            Assert.Equal("greenBar:400", Bars(game)[0]);

            // Thirteen steps down from 1 stop at 0 the same way, where the bar is not drawn; one
            // step up then gives 1/11, which is 36 wide.
            for (int i = 0; i < 13; i++)
                game.Tap(Pad.Left);
            Assert.Equal(0f, Game.Instance.SFXVol);
            Assert.Equal("-", Bars(game)[0]);
            game.Tap(Pad.Right);
            Assert.Equal("greenBar:36", Bars(game)[0]);
        }

        [Fact]
        public void LevelMenuAndOptionsCursorsWrapAtBothEnds()
        {
            GameDriver game = ToOptions(new GameDriver().ToMainMenu());
            // The options rows run sfx_volume, music_volume, credits, so Up from the first row
            // wraps to credits.
            game.Tap(Pad.Up);
            Assert.Equal("credits_hi", Highlighted(game));
            game.Tap(Pad.Down);
            Assert.Equal("sfx_volume_hi", Highlighted(game));

            game.Tap(Pad.B);
            game.Tap(Pad.A);
            // From normal, two Downs pass hard and wrap round to easy.
            game.Tap(Pad.Down);
            game.Tap(Pad.Down);
            Assert.Equal("easyLvl_hi", Highlighted(game));
            game.Tap(Pad.Up);
            Assert.Equal("hardLvl_hi", Highlighted(game));
        }
    }
}
