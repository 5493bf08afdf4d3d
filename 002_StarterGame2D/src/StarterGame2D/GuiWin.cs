/*
 * Victory screen. It shows a background and title image, turns the player's score into one of ten
 * rank names, and prints that rank with a return prompt. While it is built, the screen unloads the
 * last scene, calls doTheScores and binds the accept inputs. Start or X on player 1's gamepad, or
 * A, Enter or Escape on the keyboard, plays a click and replaces the canvas content with a new
 * main menu. Everything is set up in the constructor; the only other action is On_Accept.
 */
using System;
using System.Linq;
using GarageGames;
using GarageGames.Torque;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.Util;
using GarageGames.Torque;
using GarageGames.Torque.Platform;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.GUI;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Storage;
using Microsoft.Xna.Framework.GamerServices;

namespace StarterGame2D
{
    class GuiWin : GUIBitmap, IGUIScreen
    {
        public GuiWin()
            : base()
        {

            Name = "GuiWin";
            // Ten rank names, indexed 0 to 9 by rankIndex below.
            string[] ranks = new string[]{"Recruit", "Apprentice", "Pilot", "Cheif Pilot", "Petty Officer", "Ensign", "Lieutenant", "Commander", "Captain", "Admiral"};

            GUIBitmapStyle style = new GUIBitmapStyle();
            style.SizeToBitmap = true;
            Style = style;

            Bitmap = "data\\images\\gui\\WinScreen";

            GUIBitmapStyle btStyle = new GUIBitmapStyle();
            btStyle.SizeToBitmap = true;
            btStyle.PreserveAspectRatio = true;

            GUIBitmap bt = new GUIBitmap();
            bt.Style = btStyle;
            bt.Bitmap = "data\\images\\gui\\victoryTitle.png";
            bt.Size = new Vector2(500, 80);



            // The title position is relative to this screen, because its Folder is set to this
            // control.
            bt.Position = new Vector2(130, 85);
            bt.Visible = true;
            bt.Folder = this;


            GUITextStyle styleMain = new GUITextStyle();
            styleMain.FontType = "data\\images\\fonts\\jim_38";
            styleMain.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain.SizeToText = true;
            styleMain.Alignment = TextAlignment.JustifyLeft;
            styleMain.PreserveAspectRatio = true;
            styleMain.Font.Instance.Spacing = -10;


            // Each 50000 points of score moves up one rank. The float cast avoids integer
            // division. For example, a score of 123456 gives 0.2469 × 10 = 2.469, truncated to 2,
            // which is "Pilot".
            int rankIndex = (int)(((float)Game.Instance.PlayerScore / 500000.0f) * 10.0f);
            // Caps the index at 9. A score of 500000 or more would give 10 or more, so it shows
            // "Admiral".
            rankIndex = Math.Min(9, rankIndex);


            GUIText _scoreText = new GUIText();
            _scoreText.Style = styleMain;
            _scoreText.Position = new Vector2(170, 185);
            _scoreText.Visible = true;
            _scoreText.Folder = this;
            // The rank text is built from PlayerScore before doTheScores is called below.
            _scoreText.Text = "You have earned the rank of " + ranks[rankIndex];


            // A second style object with the same settings, used for the return prompt.
            GUITextStyle styleMain2 = new GUITextStyle();
            styleMain2.FontType = "data\\images\\fonts\\jim_38";
            styleMain2.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain2.SizeToText = true;
            styleMain2.Alignment = TextAlignment.JustifyLeft;
            styleMain2.PreserveAspectRatio = true;
            styleMain2.Font.Instance.Spacing = -10;

            GUIText _loadText = new GUIText();
            _loadText.Style = styleMain2;
            _loadText.Position = new Vector2(800, 600);
            _loadText.Visible = true;
            _loadText.Folder = this;
            _loadText.Text = "Press @  to return";

            // The level scene is unloaded once the win screen has been built.
            Game.Instance.SceneLoader.UnloadLastScene();
            Game.Instance.doTheScores();
            SetupInputMap();

        }

        public void OnMainScreenWake(GUIControl mainGUI)
        {

        }



        void SetupInputMap()
        {
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Start, null, On_Accept);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.X, null, On_Accept);

            int device = InputManager.Instance.FindDevice("keyboard");
            InputMap.BindCommand(device, (int)Keys.A, null, On_Accept);
            InputMap.BindCommand(device, (int)Keys.Enter, null, On_Accept);
            InputMap.BindCommand(device, (int)Keys.Escape, null, On_Accept);
        }

        /// <summary>
        /// Accepting from the win screen goes straight to a fresh main menu, which becomes the
        /// canvas content.
        /// </summary>
        void On_Accept()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            GuiMainMenu winGui = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(winGui);
        }
    }
}
