/*
 * Builds a ten-row high score table as one full-screen GUI control, all inside its constructor,
 * then waits for a confirm key to go back to the main menu. The constructor unloads the last
 * scene, sets a backdrop and an overlay, and shows the player's own rank from
 * Game.Instance.PlayerScore. It then calls Game.Instance.doTheScores and reads Game.HighScores and
 * Game.Instance.hs_pos to lay out name, score, difficulty and rank columns. The row whose index
 * equals hs_pos is drawn in the blue accent styles and the rest in white. Every bound key or
 * button runs On_Accept, which makes a new GuiMainMenu the canvas content.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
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
    /// High score table screen.
    /// </summary>
    public class GuiHighScoresScreen2 : GUIBitmap, IGUIScreen
    {
        public GuiHighScoresScreen2()
            : base()
        {
            this.Name = "GuiHighScoresScreen2";

            // unload the last scene in case we're getting here by way of a reset
            Game.Instance.SceneLoader.UnloadLastScene();

            // Ten rank titles indexed 0 to 9; the player's rank and each row's rank are both
            // indices into this array computed from a score and capped at 9.
            string[] rankNames = new string[]
            {
                "Recruit",
                "Apprentice",
                "Pilot",
                "Cheif Pilot",
                "Petty Officer",
                "Ensign",
                "Lieutenant",
                "Commander",
                "Captain",
                "Admiral"
            };

            // style for all text
            GUITextStyle styleMainMedium = new GUITextStyle
            {
                FontType = "data\\images\\fonts\\jim_30",
                SizeToText = true,
                Alignment = TextAlignment.JustifyLeft,
                PreserveAspectRatio = true
            };
            styleMainMedium.TextColor[CustomColor.ColorBase] = Color.White;
            styleMainMedium.Font.Instance.Spacing = -8;

            // The right-justified variants turn SizeToText off, so the score column gets a fixed
            // width (175 by 35 below) and the numbers line up on their right edge.
            GUITextStyle styleMainMediumRight = new GUITextStyle
            {
                FontType = "data\\images\\fonts\\jim_30",
                SizeToText = false,
                Alignment = TextAlignment.JustifyRight,
                PreserveAspectRatio = true
            };
            styleMainMediumRight.TextColor[CustomColor.ColorBase] = Color.White;
            styleMainMediumRight.Font.Instance.Spacing = -8;

            // The accent styles match the main ones except for CornflowerBlue text; they mark the
            // highlighted row.
            GUITextStyle styleAccentMedium = new GUITextStyle
            {
                FontType = "data\\images\\fonts\\jim_30",
                SizeToText = true,
                Alignment = TextAlignment.JustifyLeft,
                PreserveAspectRatio = true
            };
            styleAccentMedium.TextColor[CustomColor.ColorBase] = Color.CornflowerBlue;
            styleAccentMedium.Font.Instance.Spacing = -8;

            GUITextStyle styleAccentMediumRight = new GUITextStyle
            {
                FontType = "data\\images\\fonts\\jim_30",
                SizeToText = false,
                Alignment = TextAlignment.JustifyRight,
                PreserveAspectRatio = true
            };
            styleAccentMediumRight.TextColor[CustomColor.ColorBase] = Color.CornflowerBlue;
            styleAccentMediumRight.Font.Instance.Spacing = -8;

            // The larger jim_38 font is used for the rank line and the help prompt.
            GUITextStyle loadStyle = new GUITextStyle
            {
                FontType = "data\\images\\fonts\\jim_38",
                SizeToText = true,
                Alignment = TextAlignment.JustifyLeft,
                PreserveAspectRatio = true
            };
            loadStyle.TextColor[CustomColor.ColorBase] = Color.White;
            loadStyle.Font.Instance.Spacing = -10;

            // fill up the background
            GUIBitmapStyle bitmapStyle = new GUIBitmapStyle();
            bitmapStyle.SizeToBitmap = true;
            // With SizeToBitmap set, the screen takes the size of the backdrop image.
            Style = bitmapStyle;
            Bitmap = "data\\images\\gui\\guiBackdrop";

            // The overlay reuses the backdrop style and covers 1280 by 720 from the origin; like
            // every control created here, it is attached to this screen through Folder.
            GUIBitmap _overlay = new GUIBitmap()
            {
                Style = bitmapStyle,
                Bitmap = "data\\images\\gui\\scoresOverlay",
                Size = new Vector2(1280, 720),
                Position = Vector2.Zero,
                Visible = true,
                Folder = this
            };
            // Each 50,000 points is one rank step. For example, 120,000 / 500,000 * 10 = 2.4,
            // which truncates to 2, Pilot; 500,000 or more gives 10 or more and is clamped to 9,
            // Admiral.
            int rank = (int)(Game.Instance.PlayerScore / 500000f * 10f);
            if (rank > 9) rank = 9;
            GUIText _rankText = new GUIText()
            {
                Style = loadStyle,
                Position = new Vector2(170, 100),
                Visible = true,
                Folder = this,
                Text = "You have earned the rank of " + rankNames[rank]
            };

            // Rows start at (170, 185), and each column sits at a fixed offset from the row
            // origin: score at +270, difficulty at +500 and rank at +650.
            Vector2 _textPos = new Vector2(170, 185);
            Vector2 _scoreOffset = new Vector2(270, 0);
            Vector2 _difficultyOffset = new Vector2(500, 0);
            Vector2 _rankOffset = new Vector2(650, 0);

            // Runs before the loop, so Game.HighScores and hs_pos are read after this call has had
            // its effect.
            Game.Instance.doTheScores();
            // The loop always reads ten entries, so Game.HighScores must hold at least ten.
            for (int i = 0; i < 10; ++i)
            {

                GUIText _names = new GUIText()
                {
                    Style = (i == Game.Instance.hs_pos) ? styleAccentMedium : styleMainMedium,
                    Position = _textPos,
                    HorizSizing = HorizSizing.Right,
                    Visible = true,
                    Folder = this,
                    Text = Game.HighScores[i].PlayerName
                };

                // HorizSizing.Left and a fixed size make the right-justified score end at the same
                // x on every row.
                GUIText _scores = new GUIText()
                {
                    Style = (i == Game.Instance.hs_pos) ? styleAccentMediumRight : styleMainMediumRight,
                    Position = _textPos + _scoreOffset,
                    HorizSizing = HorizSizing.Left,
                    Size = new Vector2(175f, 35),
                    Visible = true,
                    Folder = this,
                    Text = Game.HighScores[i].Score.ToString()
                };

                GUIText _difficulty = new GUIText()
                {
                    Style = (i == Game.Instance.hs_pos) ? styleAccentMedium : styleMainMedium,
                    Position = _textPos + _difficultyOffset,
                    HorizSizing = HorizSizing.Right,
                    Visible = true,
                    Folder = this
                };
                // Levels 0, 1 and 2 map to text; any other value leaves this label empty.
                switch (Game.HighScores[i].Level)
                {
                    case 0:
                        _difficulty.Text = "Junior";
                        break;
                    case 1:
                        _difficulty.Text = "Normal";
                        break;
                    case 2:
                        _difficulty.Text = "Daddy";
                        break;
                }

                GUIText _rank = new GUIText()
                {
                    Style = (i == Game.Instance.hs_pos) ? styleAccentMedium : styleMainMedium,
                    Position = _textPos + _rankOffset,
                    HorizSizing = HorizSizing.Right,
                    Visible = true,
                    Folder = this,
                    Text = rankNames[Math.Min(9, (int)(Game.HighScores[i].Score / 500000f * 10f))]
                };

                // Rows are 40 pixels apart, so the tenth row sits at y = 185 + 9 * 40 = 545.
                _textPos.Y += 40;
            }

            GUIText _helpText = new GUIText()
            {
                Style = loadStyle,
                Position = new Vector2(800, 600),
                Visible = true,
                Folder = this,
                Text = "Press @  for menu"
            };


            // Bindings go on this control's own InputMap; unlike the results screen, this screen
            // pushes and pops no maps itself.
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
            // Gamepad A and Start on player one's controller, and keyboard A, Enter and Escape,
            // all run On_Accept.
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_Accept);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Start, null, On_Accept);

            int keyboardDeviceId = InputManager.Instance.FindDevice("keyboard");
            InputMap.BindCommand(keyboardDeviceId, (int)Keys.A, null, On_Accept);
            InputMap.BindCommand(keyboardDeviceId, (int)Keys.Enter, null, On_Accept);
            InputMap.BindCommand(keyboardDeviceId, (int)Keys.Escape, null, On_Accept);
        }

        private void On_Accept()
        {
            // Plays the click, then replaces this screen with a freshly built main menu as the
            // canvas content.
            Game.Instance.SoundGroup.PlaySound("menuClick");
            GuiMainMenu TitleScreen = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(TitleScreen);
        }
        #endregion
    }
}
