/*
 * Builds the end-of-level score screen. It turns the star counts at indices 3, 4 and 5 of
 * Game.Instance.stars into gold, silver and bronze bonuses scaled by difficulty, and lays out text
 * rows and medal icons over a background bitmap. It adds the bonus to the player's score while it
 * is being constructed. It replaces player 1's input map with its own, and A or Start leaves for a
 * planet load screen chosen by Game.Instance.PlanetDone.
 */
using GarageGames.Torque.GUI;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace StarterGame2D
{
    public class GuiSpaceScoreScreen : GUIBitmap, IGUIScreen
    {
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

        /// <summary>
        /// Constructor. Sets up the GUI style and child controls, as well as the input map for the screen.
        /// </summary>
        public GuiSpaceScoreScreen()
        {
            // Set the controls name to "GuiLoadScreen"
            Name = "GuiLoadScreen";
            int totalBonus = 0;
            int GoldScore = 0;
            int SilverScore = 0;
            int BronzeScore = 0;

            // Difficulty 0 gives 1000, 500 and 100 points per gold, silver and bronze star; 1 adds
            // half again and 2 doubles them. Example: difficulty 1 with 2 gold stars gives 2 ×
            // 1500 = 3000. Any other difficulty leaves all three bonuses at 0.
            switch (Game.Instance.Difficulty)
            {
                case 0:
                    GoldScore = Game.Instance.stars[5] * 1000;
                    SilverScore = Game.Instance.stars[4] * 500;
                    BronzeScore = Game.Instance.stars[3] * 100;
                    break;
                case 1:
                    GoldScore = Game.Instance.stars[5] * (1000 + 500);
                    SilverScore = Game.Instance.stars[4] * (500 + 250);
                    BronzeScore = Game.Instance.stars[3] * (100 + 50);
                    break;
                case 2:
                    GoldScore = Game.Instance.stars[5] * (1000 + 1000);
                    SilverScore = Game.Instance.stars[4] * (500 + 500);
                    BronzeScore = Game.Instance.stars[3] * (100 + 100);
                    break;
            }

            // Set up the style for the control.
            GUIBitmapStyle style = new GUIBitmapStyle();

            // Make GUIBitmap.Size equal the SizeToBitmap setting
            style.SizeToBitmap = true;

            // use Style setter
            Style = style;

            // Set the bitmap
            Bitmap = "data\\images\\gui\\LevelScreen";

            // Set up the font style and control for general (non-title) text
            styleMain = new GUITextStyle();
            styleMain.FontType = "data\\images\\fonts\\jim_30";
            styleMain.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain.SizeToText = true;
            styleMain.Alignment = TextAlignment.JustifyLeft;
            styleMain.PreserveAspectRatio = true;

            // Negative spacing draws characters closer together than the font's default.
            styleMain.Font.Instance.Spacing = -8;

            // Set up the font style and control for title text
            GUITextStyle styleTitle = new GUITextStyle();
            styleTitle.FontType = "data\\images\\fonts\\jim_38";
            styleTitle.TextColor[CustomColor.ColorBase] = Color.White;
            styleTitle.SizeToText = true;
            styleTitle.Alignment = TextAlignment.JustifyLeft;
            styleTitle.PreserveAspectRatio = true;

            styleTitle.Font.Instance.Spacing = -8;

            _victoryText = new GUIText();
            _victoryText.Style = styleTitle;
            _victoryText.Position = new Vector2(450, 216);
            _victoryText.HorizSizing = HorizSizing.Width;
            _victoryText.Visible = true;
            _victoryText.Folder = this;
            // A life count of 0 still shows victory; only a negative count shows failure.
            if (Game.Instance.Lives >= 0)
            {
                _victoryText.Text = "Victory!";
            }
            else
            {
                _victoryText.Text = "Failure.";
            }


            // A label showing the player's score.
            _scoreText = new GUIText();
            _scoreText.Style = styleMain;
            _scoreText.Position = new Vector2(450, 266);
            _scoreText.HorizSizing = HorizSizing.Width;
            _scoreText.Visible = true;
            _scoreText.Folder = this;
            _scoreText.Text = "Level Score: " + Game.Instance.PlayerScore;

            _GoldText = new GUIText();
            _GoldText.Style = styleMain;
            // Medal rows sit 40 pixels apart at y 306, 346 and 386, with each number at x 490, to
            // the right of its 32-pixel icon at x 450.
            _GoldText.Position = new Vector2(490, 306);
            _GoldText.HorizSizing = HorizSizing.Width;
            _GoldText.Visible = true;
            _GoldText.Folder = this;
            _GoldText.Text = GoldScore.ToString();

            _SilverText = new GUIText();
            _SilverText.Style = styleMain;
            _SilverText.Position = new Vector2(490, 346);
            _SilverText.HorizSizing = HorizSizing.Width;
            _SilverText.Visible = true;
            _SilverText.Folder = this;
            _SilverText.Text = SilverScore.ToString();

            _BronzeText = new GUIText();
            _BronzeText.Style = styleMain;
            _BronzeText.Position = new Vector2(490, 386);
            _BronzeText.HorizSizing = HorizSizing.Width;
            _BronzeText.Visible = true;
            _BronzeText.Folder = this;
            _BronzeText.Text = BronzeScore.ToString();

            // The bonus total is the sum of the three medal rows.
            totalBonus = GoldScore + SilverScore + BronzeScore;

            _TotalText = new GUIText();
            _TotalText.Style = styleMain;
            _TotalText.Position = new Vector2(450, 426);
            _TotalText.HorizSizing = HorizSizing.Width;
            _TotalText.Visible = true;
            _TotalText.Folder = this;
            // The shown total is the score before the bonus plus the bonus, which equals
            // PlayerScore after the update below.
            _TotalText.Text = "Total Score: " + (Game.Instance.PlayerScore + totalBonus).ToString();

            _gold = new GUIBitmap();
            _gold.Style = style;
            _gold.Size = new Vector2(32);
            _gold.Bitmap = "data\\images\\gui\\GUI_Gold";
            _gold.Folder = this;
            _gold.Visible = true;
            _gold.Position = new Vector2(450, 306);

            _silver = new GUIBitmap();
            _silver.Style = style;
            _silver.Size = new Vector2(32);
            _silver.Bitmap = "data\\images\\gui\\GUI_Silver";
            _silver.Folder = this;
            _silver.Visible = true;
            _silver.Position = new Vector2(450, 346);

            _bronze = new GUIBitmap();
            _bronze.Style = style;
            _bronze.Size = new Vector2(32);
            _bronze.Bitmap = "data\\images\\gui\\GUI_Bronze";
            _bronze.Folder = this;
            _bronze.Visible = true;
            _bronze.Position = new Vector2(450, 386);

            // The bonus is added in the constructor, so each new instance adds it again; this
            // happens after the labels are built, so the Level Score line still shows the score
            // without the bonus.
            Game.Instance.PlayerScore += totalBonus;

            // Handle the input mapping and such for this screen.
            SetupInputMap();
        }

        /// <summary>
        /// The mainscreen must update the controls. This is the method in which no pushes or pops may occur
        ///   (see the GUICanvas class for more discussion of this).
        /// UnUsed.
        /// </summary>
        /// <param name="mainGUI">mainGUI is the main GUI screen</param>
        public void OnMainScreenWake(GUIControl mainGUI)
        {
        }

        private void SetupInputMap()
        {
            // Player 1's own input map is popped so its gameplay bindings stop acting while this
            // screen is up.
            InputManager.Instance.PopInputMap(PlayerManager.Instance.GetPlayer(Game.Instance.Player1ControllerIndex).InputMap);

            // Bind the accept action for the gamepad and the keyboard.
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_Accept);
            // Start is bound to the same handler as A, so either button accepts.
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Start, null, On_Accept);

            InputManager.Instance.PushInputMap(InputMap);
        }

        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            base.OnRender(offset, updateRect);
        }

        /// <summary>
        /// Plays the click and pops this screen's input map, then replaces the canvas content with
        /// a planet load screen: PlanetDone values 0 to 3 select ice, jungle, desert and terran,
        /// and any other value loads nothing.
        /// </summary>
        private void On_Accept()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            InputManager.Instance.PopInputMap(InputMap);

            switch (Game.Instance.PlanetDone)
            {
                default:
                    break;
                case 0:
                    GuiLoadIcePlanet start = new GuiLoadIcePlanet();
                    GUICanvas.Instance.SetContentControl(start);
                    break;
                case 1:
                    GuiLoadJunglePlanet start1 = new GuiLoadJunglePlanet();
                    GUICanvas.Instance.SetContentControl(start1);
                    break;
                case 2:
                    GuiLoadDesertPlanet start2 = new GuiLoadDesertPlanet();
                    GUICanvas.Instance.SetContentControl(start2);
                    break;
                case 3:
                    GuiLoadTerranPlanet start3 = new GuiLoadTerranPlanet();
                    GUICanvas.Instance.SetContentControl(start3);
                    break;
            }
        }
    }
}
