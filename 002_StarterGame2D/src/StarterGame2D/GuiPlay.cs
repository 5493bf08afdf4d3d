/*
 * Gameplay HUD, set up as a full-screen scene view. The constructor picks the star cost of an
 * extra life from Game.Instance.Difficulty, then builds a health bar from three stacked bitmaps,
 * the score and energy text, and five life icons. On every render it reads the game state, shows
 * one icon per life, sets the green bar's width from HealthLevel and updates the score text. When
 * StarCount reaches StarPower, it adds a life, removes StarPower stars, and spawns a clone of the
 * "UpOne" object at the hero's position.
 */
using System;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.XNA;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Sim;
using GarageGames.Torque.MathUtil;

namespace StarterGame2D
{
    public class GuiPlay : GUISceneview, IGUIScreen
    {

        private GUIText _playerScore1;
        private GUIText _healthLevel;
        private GUIBitmap[] _players;
        private GUIBitmap healthBack;
        private GUIBitmap healthBar;

        /// <summary>
        /// The number of stars an extra life costs: 60, 80 or 100 for difficulty 0, 1 or 2.
        /// </summary>
        private int StarPower;
        int idx;

        GarageGames.Torque.GUI.GUITextStyle styleMain = new GarageGames.Torque.GUI.GUITextStyle();
        GarageGames.Torque.GUI.GUIBitmapStyle bitmapStyle = new GarageGames.Torque.GUI.GUIBitmapStyle();

        /// <summary>
        /// At full width, 200 is twice a HealthLevel of 100. Vector2 is a struct, so every control
        /// gets a copy of this size, and changing barSize.X later only affects the control it is
        /// assigned to again.
        /// </summary>
        Vector2 barSize = new Vector2(200f, 40f);
        public GuiPlay()
        {

            // specify player power
            switch (Game.Instance.Difficulty)
            {
                case (0):
                    StarPower = 60;
                    break;
                case (1):
                    StarPower = 80;
                    break;
                case (2):
                    StarPower = 100;
                    break;
            }
            GUIStyle pStyle = new GUIStyle();

            Name = "GuiPlay";
            Style = pStyle;
            Size = new Vector2(1280, 720);
            this.Folder = GUICanvas.Instance;
            styleMain = new GUITextStyle();
            styleMain.FontType = @"data\images\fonts\jim_38";
            styleMain.TextColor[CustomColor.ColorBase] = new Color((byte)255, (byte)255, (byte)255, (byte)255);
            styleMain.SizeToText = true;
            styleMain.Alignment = TextAlignment.JustifyLeft;

            styleMain.Font.Instance.Spacing = -10;
            styleMain.PreserveAspectRatio = true;

            // The red back, the green bar and the overlay share one position and size, so they
            // stack. Only the green bar's width changes later.
            healthBack = new GUIBitmap();
            healthBack.Style = bitmapStyle;
            healthBack.Size = barSize;
            healthBack.Bitmap = "data\\images\\gui\\redBar";
            healthBack.Folder = this;
            healthBack.Visible = true;
            healthBack.Position = new Vector2(130f, 114f);

            healthBar = new GUIBitmap();
            healthBar.Style = bitmapStyle;
            healthBar.Size = barSize;
            healthBar.Bitmap = "data\\images\\gui\\greenBar";
            healthBar.Folder = this;
            healthBar.Visible = true;
            healthBar.Position = new Vector2(130f, 114f);

            GUIBitmap barOverlay = new GUIBitmap();
            barOverlay.Style = bitmapStyle;
            barOverlay.Size = barSize;
            barOverlay.Bitmap = "data\\images\\gui\\barOverlay";
            barOverlay.Folder = this;
            barOverlay.Visible = true;
            barOverlay.Position = new Vector2(130f, 114f);



            _playerScore1 = new GUIText();
            _playerScore1.Style = styleMain;
            _playerScore1.Position = new Vector2(132f, 74f);
            _playerScore1.Visible = true;
            _playerScore1.Folder = this;
            _playerScore1.Text = "Player Score:";


            _healthLevel = new GUIText();
            _healthLevel.Style = styleMain;
            _healthLevel.Position = new Vector2(132f, 115f);
            _healthLevel.Visible = true;
            _healthLevel.Folder = this;
            _healthLevel.Text = "Energy";

            // Five icons in a row, 32 pixels apart from x=132. Icon 4 sits at x=260.
            _players = new GUIBitmap[5];
            for (int i = 0; i < 5; i++)
            {
                _players[i] = new GUIBitmap();
                _players[i].Style = bitmapStyle;
                _players[i].Size = new Vector2(32f);
                _players[i].Bitmap = @"data\images\gui\hero_icon";
                _players[i].Folder = this;
                _players[i].Visible = true;
                _players[i].Position = new Vector2(132f + i * 32, 160);

            }


        }
        /// <summary>
        /// Starts outside the 0–5 range of lives this code allows, so the first render sets the
        /// icons whenever Lives is below 8.
        /// </summary>
        int _oldLives = 8;
        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {

            //Set number of player icons
            if (Game.Instance.Lives != _oldLives)
            {
                // Icons with an index below Lives are shown and the rest are hidden. For example,
                // Lives 3 shows icons 0–2 and hides 3 and 4.
                for (idx = 0; idx < 5; idx++)
                {
                    if (idx < Game.Instance.Lives)
                        _players[idx].Visible = true;
                    else
                        _players[idx].Visible = false;
                }

                _oldLives = Game.Instance.Lives;
            }
            _playerScore1.Text = Game.Instance.ScoreString;
            if (Game.Instance.HealthLevel > 0)
            {
                healthBar.Visible = true;
                // The width is twice HealthLevel. For example, HealthLevel 45 gives a 90-pixel
                // green bar over the 200-pixel red back.
                barSize.X = (2 * Game.Instance.HealthLevel);
                healthBar.Size = barSize;
            }
            else
            {
                // At zero or negative health, the green bar is hidden rather than given a width of
                // zero or less.
                healthBar.Visible = false;
            }

            // For example, at difficulty 1 with 95 stars, Lives goes up by one (never above 5) and
            // StarCount drops to 15. Stars are spent even when Lives is already 5.
            if (Game.Instance.StarCount >= StarPower)
            {
                Game.Instance.Lives = Math.Min(5, Game.Instance.Lives + 1);
                Game.Instance.StarCount -= StarPower;
                T2DSceneObject UpOne = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("UpOne");
                if (UpOne != null)
                {

                    // The "hero" lookup is used without a null check, so an "UpOne" template needs
                    // a "hero" object in the scene.
                    T2DSceneObject who = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero");
                    T2DSceneObject oneUp = UpOne.Clone() as T2DSceneObject;

                    oneUp.Position = who.Position;
                    // The clone only becomes active once it is registered, after it has been
                    // placed at the hero.
                    TorqueObjectDatabase.Instance.Register(oneUp);
                    Game.Instance.SoundGroup.PlaySound("oneup");
                }
            }


            base.OnRender(offset, updateRect);
        }
    }
}
