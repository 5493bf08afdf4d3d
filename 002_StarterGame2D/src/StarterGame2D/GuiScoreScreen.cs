/*
 * Builds the end-of-level results screen in its constructor. It works out star bonus points from
 * Game.Instance.stars and Game.Instance.Difficulty, shows Victory or Failure from
 * Game.Instance.Lives, and lists the level score, each bonus and the total; only then does it add
 * the bonus to Game.Instance.PlayerScore. SetupInputMap swaps player one's input map for this
 * screen's own, so only this screen's A and Start bindings respond while it shows. On_Accept pops
 * that map, counts one more finished planet and picks the next screen: another load screen, the
 * buy screen in trial mode, the win screen after the fourth planet, or the high score table when
 * lives ran out.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Platform;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using Microsoft.Xna.Framework.GamerServices;

namespace StarterGame2D
{
    /// <summary>
    /// Level results screen.
    /// </summary>
    public class GuiScoreScreen : GUIBitmap, IGUIScreen
    {
        public GuiScoreScreen()
            : base()
        {
            this.Name = "GuiLoadScreen";

            // Holds the sum of the three bonuses; it is added to the displayed total and also
            // folded into PlayerScore at the end.
            int tempMath;

            // bonus points for collected stars, based upon difficulty
            int Gold = 0, Silver = 0, Bronze = 0;
            // Per-star values rise with difficulty: 0 gives 1000/500/100, 1 gives 1500/750/150 and
            // 2 gives 2000/1000/200 for stars[5], stars[4] and stars[3]. For difficulty 1 with 2,
            // 3 and 4 of those stars, that is 3000 + 2250 + 600 = 5850. Any other difficulty
            // leaves all three at zero.
            switch (Game.Instance.Difficulty)
            {
                case 0:
                    Gold = Game.Instance.stars[5] * 1000;
                    Silver = Game.Instance.stars[4] * 500;
                    Bronze = Game.Instance.stars[3] * 100;
                    break;
                case 1:
                    Gold = Game.Instance.stars[5] * 1500;
                    Silver = Game.Instance.stars[4] * 750;
                    Bronze = Game.Instance.stars[3] * 150;
                    break;
                case 2:
                    Gold = Game.Instance.stars[5] * 2000;
                    Silver = Game.Instance.stars[4] * 1000;
                    Bronze = Game.Instance.stars[3] * 200;
                    break;
            }

            // fill up the background
            GUIBitmapStyle bitmapStyle = new GUIBitmapStyle();
            bitmapStyle.SizeToBitmap = true;
            Style = bitmapStyle;
            Bitmap = "data\\images\\gui\\LevelScreen";

            // Assigns the field, replacing the style created at its declaration.
            styleMain = new GUITextStyle
            {
                FontType = "data\\images\\fonts\\jim_30",
                SizeToText = true,
                Alignment = TextAlignment.JustifyLeft,
                PreserveAspectRatio = true
            };
            styleMain.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain.Font.Instance.Spacing = -8;

            GUITextStyle loadStyle = new GUITextStyle
            {
                FontType = "data\\images\\fonts\\jim_38",
                SizeToText = true,
                Alignment = TextAlignment.JustifyLeft,
                PreserveAspectRatio = true
            };
            loadStyle.TextColor[CustomColor.ColorBase] = Color.White;
            loadStyle.Font.Instance.Spacing = -8;
            _victoryText = new GUIText()
            {
                Style = loadStyle,
                Position = new Vector2(450, 216),
                HorizSizing = HorizSizing.Right,
                Visible = true,
                Folder = this
            };
            // Zero lives still counts as victory; only a negative count is failure, the same test
            // On_Accept uses to choose the next screen.
            if (Game.Instance.Lives >= 0)
            {
                _victoryText.Text = "Victory!";
            }
            else
            {
                _victoryText.Text = "Failure.";
            }

            _scoreText = new GUIText()
            {
                Style = styleMain,
                Position = new Vector2(450, 266),
                HorizSizing = HorizSizing.Right,
                Visible = true,
                Folder = this
            };
            // Shows PlayerScore before the bonus is added, because that addition happens only at
            // the end of the constructor.
            _scoreText.Text = "Level Score: " + Game.Instance.PlayerScore;

            _GoldText = new GUIText()
            {
                Style = styleMain,
                Position = new Vector2(490, 306),
                HorizSizing = HorizSizing.Right,
                Visible = true,
                Folder = this
            };
            // The bonus amounts appear as bare numbers to the right of the coin icons placed at x
            // = 450 on the same rows.
            _GoldText.Text = Gold.ToString();

            _SilverText = new GUIText()
            {
                Style = styleMain,
                Position = new Vector2(490, 346),
                HorizSizing = HorizSizing.Right,
                Visible = true,
                Folder = this
            };
            _SilverText.Text = Silver.ToString();

            _BronzeText = new GUIText()
            {
                Style = styleMain,
                Position = new Vector2(490, 386),
                HorizSizing = HorizSizing.Right,
                Visible = true,
                Folder = this
            };
            _BronzeText.Text = Bronze.ToString();

            tempMath = Gold + Silver + Bronze;

            _TotalText = new GUIText()
            {
                Style = styleMain,
                Position = new Vector2(450, 426),
                HorizSizing = HorizSizing.Right,
                Visible = true,
                Folder = this
            };
            // Computed here rather than read back, because PlayerScore does not yet include the
            // bonus; a level score of 20000 with the 5850 example shows 25850.
            _TotalText.Text = "Total Score: " + (Game.Instance.PlayerScore + tempMath);
        
            #region Setup coin graphics

            // The coin icons are 32 by 32, one per bonus row at y = 306, 346 and 386.
            _gold = new GUIBitmap()
            {
                Style = bitmapStyle,
                Size = new Vector2(32),
                Bitmap = "data\\images\\gui\\GUI_Gold",
                Folder = this,
                Visible = true,
                Position = new Vector2(450, 306)
            };

            _silver = new GUIBitmap()
            {
                Style = bitmapStyle,
                Size = new Vector2(32),
                Bitmap = "data\\images\\gui\\GUI_Silver",
                Folder = this,
                Visible = true,
                Position = new Vector2(450, 346)
            };

            _bronze = new GUIBitmap()
            {
                Style = bitmapStyle,
                Size = new Vector2(32),
                Bitmap = "data\\images\\gui\\GUI_Bronze",
                Folder = this,
                Visible = true,
                Position = new Vector2(450, 386)
            };
            #endregion


            // Must stay after the texts are filled; moving it earlier would make Level Score
            // include the bonus and make the total count it twice.
            Game.Instance.PlayerScore += tempMath;
            SetupInputMap();
        }
        #region Screen Interface Implementation

        public void OnMainScreenWake(GUIControl mainGUI)
        {
        }
        #endregion

        #region Input Handling

        void SetupInputMap()
        {
            // Removes player one's own input map before pushing this screen's, so the gameplay
            // bindings stop responding while the results show.
            InputManager.Instance.PopInputMap(PlayerManager.Instance.GetPlayer(Game.Instance.Player1ControllerIndex).InputMap);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_Accept);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Start, null, On_Accept);
            // On_Accept pops this same map before leaving the screen.
            InputManager.Instance.PushInputMap(InputMap);
        }

        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            // Adds nothing to the base drawing.
            base.OnRender(offset, updateRect);
        } // OnRender

        private void On_Accept()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            // Counted on every accept, win or lose, before the branch below reads it.
            Game.Instance.PlanetDone += 1;
            InputManager.Instance.PopInputMap(InputMap);
            if (Game.Instance.Lives >= 0)
            {
                // After finishing planets one to three the game goes on to another level; once
                // PlanetDone reaches 4, it shows the win screen.
                if (Game.Instance.PlanetDone < 4)
                {
                    // In trial mode the buy screen takes the place of the next load screen.
                    if (!Microsoft.Xna.Framework.GamerServices.Guide.IsTrialMode)
                    {
                        GuiLoadScreen newScoreScreen = new GuiLoadScreen();
                        GUICanvas.Instance.SetContentControl(newScoreScreen);
                    }
                    else
                    {
                        GuiBuyScreen newScoreScreen = new GuiBuyScreen();
                        GUICanvas.Instance.SetContentControl(newScoreScreen);
                    }
                }
                else
                {
                    GuiWin TitleScreen = new GuiWin();
                    GUICanvas.Instance.SetContentControl(TitleScreen);
                }
            }
            else
            {
                // Negative lives end the run on the high score table.
                GuiHighScoresScreen2 TitleScreen = new GuiHighScoresScreen2();
                GUICanvas.Instance.SetContentControl(TitleScreen);
            }
        }
        #endregion
        /// <summary>
        /// These controls are assigned only in the constructor.
        /// </summary>
        private GUIText _victoryText;
        private GUIText _scoreText;
        private GUIText _GoldText;
        private GUIText _SilverText;
        private GUIText _BronzeText;
        private GUIText _TotalText;
        private GUIBitmap _gold;
        private GUIBitmap _silver;
        private GUIBitmap _bronze;
        GUITextStyle styleMain = new GUITextStyle();
        GUIBitmapStyle bitmapStyle = new GUIBitmapStyle();
    }
    public delegate void OnSplashFinished();
}
