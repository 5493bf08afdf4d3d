/*
 * Builds a static high-score table: a full-screen backdrop and overlay art, then ten rows, each
 * showing a player name, score, difficulty word and rank title read from Game.HighScores. Rows are
 * laid out top to bottom from one running position, with each column at a fixed horizontal offset
 * from it. The text is filled in once in the constructor, so the screen shows the scores as they
 * were when it was created. Any bound accept input plays a click and replaces the canvas content
 * with a new main menu.
 */
#region Using Directives

using System;

using GarageGames.Torque.GUI;
using Microsoft.Xna.Framework.Graphics;
using GarageGames.Torque.Core;
using GarageGames.Torque.Materials;
using GarageGames.Torque.RenderManager;
using GarageGames.Torque.XNA;
using GarageGames.Torque.Platform;
using GarageGames.Torque.Sim;
using GarageGames.Torque.MathUtil;
using Microsoft.Xna.Framework;

#endregion

namespace StarterGame2D
{
    public class GuiHighScoresScreen : GUIBitmap, IGUIScreen
    {
        #region Constructor

        public GuiHighScoresScreen()
        {
            this.Name = "GuiHighScoresScreen";

            GUITextStyle reportStyle = new GUITextStyle();
            GUITextStyle reportColumnStyle = new GUITextStyle();

            GUIBitmapStyle bgStyle = new GUIBitmapStyle();
            bgStyle.SizeToBitmap = true;
            Style = bgStyle;
            Bitmap = "data\\images\\gui\\guiBackdrop";

            GUIBitmap art = new GUIBitmap();
            art.Style = bgStyle;
            art.Bitmap = "data\\images\\gui\\scoresOverlay";
            art.Size = new Vector2(1280, 720);
            art.Position = Vector2.Zero;
            art.Visible = true;
            art.Folder = this;

            GUIBitmapStyle hSt = new GUIBitmapStyle();
            hSt.SizeToBitmap = true;
            hSt.PreserveAspectRatio = true;

            art = new GUIBitmap();
            art.Style = hSt;
            art.Bitmap = "data\\images\\gui\\heroes";
            art.Size = new Vector2(500f, 80);
            art.Position = new Vector2(130, 85);
            art.Visible = true;
            art.Folder = this;

            // The two text styles created earlier are replaced here. The name, difficulty and rank
            // columns share the left-aligned style, while scores use the right-aligned one with
            // SizeToText off, so their fixed 175-wide box lines numbers up on the right edge.
            reportStyle = new GUITextStyle();
            reportStyle.FontType = "data\\images\\fonts\\jim_30";
            reportStyle.TextColor[CustomColor.ColorBase] = Color.White;
            reportStyle.SizeToText = true;
            reportStyle.Alignment = TextAlignment.JustifyLeft;
            reportStyle.PreserveAspectRatio = true;
            reportStyle.Font.Instance.Spacing = -8;
            
            reportColumnStyle = new GUITextStyle();
            reportColumnStyle.FontType = "data\\images\\fonts\\jim_30";
            reportColumnStyle.TextColor[CustomColor.ColorBase] = Color.White;
            reportColumnStyle.SizeToText = false;
            reportColumnStyle.Alignment = TextAlignment.JustifyRight;
            reportColumnStyle.PreserveAspectRatio = true;
            reportColumnStyle.Font.Instance.Spacing = -8;

            GUITextStyle btnStyle = new GUITextStyle();
            btnStyle.FontType = "data\\images\\fonts\\jim_38";
            btnStyle.TextColor[CustomColor.ColorBase] = Color.White;
            btnStyle.SizeToText = true;
            btnStyle.Alignment = TextAlignment.JustifyLeft;
            btnStyle.PreserveAspectRatio = true;
            btnStyle.Font.Instance.Spacing = -10;

            // Row origin and vertical step: row i starts at Y 185 + 40*i, so the tenth row sits at
            // Y 545. The column offsets below are added to this origin, which puts scores at X
            // 440, difficulty at X 670 and rank at X 820.
            Vector2 _reportPos = new Vector2(170, 185);
            int _reportGap = 40;

            Vector2 hiScorePos = new Vector2(270, 0);
            Vector2 difficultyPos = new Vector2(500, 0);
            Vector2 rankPos = new Vector2(650, 0);

            // Reads HighScores entries 0 through 9, so the table must hold at least ten entries.
            for (int i = 0; i < 10; i++)
            {
                _playerNameList[i] = new GUIText();
                _playerNameList[i].Style = reportStyle;
                _playerNameList[i].Position = _reportPos;
                _playerNameList[i].HorizSizing = HorizSizing.Width;
                _playerNameList[i].Visible = true;
                _playerNameList[i].Folder = this;
                _playerNameList[i].Text = Game.HighScores[i].PlayerName;

                _scoreList[i] = new GUIText();
                _scoreList[i].Style = reportColumnStyle;
                _scoreList[i].Position = _reportPos + hiScorePos;
                _scoreList[i].HorizSizing = HorizSizing.Left;
                _scoreList[i].Size = new Vector2(175f, 35f);
                _scoreList[i].Visible = true;
                _scoreList[i].Folder = this;
                _scoreList[i].Text = Game.HighScores[i].Score.ToString();

                // have to convert these into words
                _diffList[i] = new GUIText();
                _diffList[i].Style = reportStyle;
                _diffList[i].Position = _reportPos + difficultyPos;
                _diffList[i].HorizSizing = HorizSizing.Width;
                _diffList[i].Visible = true;
                _diffList[i].Folder = this;
                // Levels 0, 1 and 2 map to the three difficulty names; any other value leaves this
                // column's text unset.
                switch (Game.HighScores[i].Level)
                {
                    case 0:
                        _diffList[i].Text = "Junior";
                        break;

                    case 1:
                        _diffList[i].Text = "Normal";
                        break;

                    case 2:
                        _diffList[i].Text = "Daddy";
                        break;
                }

                _rankList[i] = new GUIText();
                _rankList[i].Style = reportStyle;
                _rankList[i].Position = _reportPos + rankPos;
                _rankList[i].HorizSizing = HorizSizing.Width;
                _rankList[i].Visible = true;
                _rankList[i].Folder = this;

                // divide the high score down so it can fit into a ranking
                int rankIndex = (int)(Math.Min(9, 10 * (Game.HighScores[i].Score / 500000.0f)));
                _rankList[i].Text = _rankDescription[rankIndex];

                _reportPos.Y += _reportGap;
            }

            // back 'button'
            _backBut = new GUIText();
            _backBut.Style = btnStyle;
            _backBut.Position = new Vector2(800, 600);
            _backBut.Visible = true;
            _backBut.Folder = this;
            _backBut.Text = "Press @  to return";

            SetupInputMap();
        }

        #endregion

        #region Private Methods

        public void OnMainScreenWake(GUIControl mainGUI)
        {
            // don't need to do anything
        }

        /// <summary>
        /// One control per row for each column, sized to match the ten rows the constructor builds.
        /// </summary>
        private GUIText[] _playerNameList = new GUIText[10];
        private GUIText[] _scoreList = new GUIText[10];
        private GUIText[] _diffList = new GUIText[10];
        private GUIText[] _rankList = new GUIText[10];
        private GUIText _backBut;
        
        /// <summary>
        /// Ten titles, lowest first, indexed by the rank computed from a score.
        /// </summary>
        string[] _rankDescription = new string[]{
           "Recruit", "Apprentice", "Pilot", "Cheif Pilot", 
           "Petty Officer", "Ensign", "Lieutenant", "Commander", 
           "Captain", "Admiral"
        };



        private void SetupInputMap()
        {
            // Gamepad A and Back and keyboard A, Enter and Escape all run the same handler, so
            // every one of them leaves this screen.
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_Accept);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Back, null, On_Accept);

            int deviceIndex = InputManager.Instance.FindDevice("keyboard");
            InputMap.BindCommand(deviceIndex, (int)Microsoft.Xna.Framework.Input.Keys.A, null, On_Accept);
            InputMap.BindCommand(deviceIndex, (int)Microsoft.Xna.Framework.Input.Keys.Enter, null, On_Accept);
            InputMap.BindCommand(deviceIndex, (int)Microsoft.Xna.Framework.Input.Keys.Escape, null, On_Accept);

        }

        private void On_Accept()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            // A new main menu is built each time rather than reused, and setting it as the canvas
            // content replaces this screen.
            GuiMainMenu mainMenu = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(mainMenu);
        }
        #endregion
    }
}
