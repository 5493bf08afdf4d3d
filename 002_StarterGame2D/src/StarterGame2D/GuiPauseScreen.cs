/*
 * Shows a full-screen pause dialog that stops game time while it is open and restores it when
 * closed. The constructor sets GameTimeScale to 0, loads the background bitmap and builds three
 * text lines that share one font style. It then binds player one's A and B buttons and pushes that
 * input map. Either button plays a click, pops the input map and the dialog, restores the time
 * scale to 1 and marks the screen for deletion. B then swaps in the high scores screen.
 */
using GarageGames.Torque.GUI;
using GarageGames.Torque.Sim;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace StarterGame2D {
    public class GuiPauseScreen : GUIBitmap, IGUIScreen {
        private GUIText _titleText;
        private GUIText _buttonAText;
        private GUIText _buttonBText;

        GUITextStyle styleMain = new GUITextStyle();
        GUIBitmapStyle bitmapStyle = new GUIBitmapStyle();
        public GuiPauseScreen() {
            Name = "GuiPauseScreen";

            // Pausing happens at construction, so creating this screen stops game time. Only the A
            // and B handlers set it back to 1.
            Game.Instance.Engine.GameTimeScale = 0;

            // add the fill screen background bitmap
            GUIBitmapStyle Bitmap_Style = new GUIBitmapStyle();
            Bitmap_Style.SizeToBitmap = true;
            Style = Bitmap_Style;
            //Have a background image to express the command.
            Bitmap = "data\\images\\gui\\PauseScreen";

            //Set our font style
            styleMain = new GUITextStyle();
            // The three text controls below are given this same style object, so a later change to
            // it affects all of them.
            styleMain.FontType = @"data\images\fonts\jim_38";
            styleMain.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain.SizeToText = true;
            styleMain.Alignment = TextAlignment.JustifyLeft;
            styleMain.PreserveAspectRatio = true;
            styleMain.Font.Instance.Spacing = -10;


            // Add a text bar for the title
            _titleText = new GUIText();
            _titleText.Style = styleMain;
            // The lines share x 450 and step down the screen: the title is at y 260 and the
            // prompts are at 320 and 366.
            _titleText.Position = new Vector2(450, 260);
            _titleText.HorizSizing = HorizSizing.Width;
            _titleText.Visible = true;
            _titleText.Folder = this;
            _titleText.Text = "Game Paused";

            //Add a prompt for what to do on the menu.
            _buttonAText = new GUIText();
            _buttonAText.Style = styleMain;
            _buttonAText.Position = new Vector2(450, 320);
            _buttonAText.HorizSizing = HorizSizing.Width;
            _buttonAText.Visible = true;
            _buttonAText.Folder = this;
            _buttonAText.Text = "Press @  to continue,";

            _buttonBText = new GUIText();
            _buttonBText.Style = styleMain;
            _buttonBText.Position = new Vector2(450, 366);
            _buttonBText.HorizSizing = HorizSizing.Width;
            _buttonBText.Visible = true;
            _buttonBText.Folder = this;
            _buttonBText.Text = "Press ~  to Exit.";
            // setup the button response states
            SetupInputMap();
        }

        #region IGUIScreen Members

        public void OnMainScreenWake(GUIControl mainGUI) {

        }

        #endregion

        /// <summary>
        /// The bindings use player one's controller only. The map is pushed onto the input manager
        /// after every binding is made, and each handler pops it again.
        /// </summary>
        private void SetupInputMap() {
            //Continue the game on the accept button.
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_A);
            //Exit to the high scores on the second button.
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.B, null, On_B);
            //Up and down are not used as of now.
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Up, null, null);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Down, null, null);
            //Give access to the key control.s
            InputManager.Instance.PushInputMap(InputMap);
        }

        public override void OnRender(Vector2 offset, GarageGames.Torque.MathUtil.RectangleF updateRect) {
            base.OnRender(offset, updateRect);
        }

        private void On_A() {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            // This undoes the constructor step by step. It pops the input map, removes the dialog
            // by the same name set in the constructor, restores the time scale and marks this
            // control for deletion.
            InputManager.Instance.PopInputMap(this.InputMap);
            GUICanvas.Instance.PopDialogControl("GuiPauseScreen");
            Game.Instance.Engine.GameTimeScale = 1;
            MarkForDelete = true;

        }
        private void On_B() {
            // This is the same teardown as On_A, so the time scale is back at 1 before the high
            // scores screen takes over.
            Game.Instance.SoundGroup.PlaySound("menuClick");
            InputManager.Instance.PopInputMap(this.InputMap);
            GUICanvas.Instance.PopDialogControl("GuiPauseScreen");
            Game.Instance.Engine.GameTimeScale = 1;
            MarkForDelete = true;

            // move to high scores screen
            GuiHighScoresScreen2 highScores = new GuiHighScoresScreen2();
            // Replaces the canvas content with the high scores screen instead of returning to the
            // paused game.
            GUICanvas.Instance.SetContentControl(highScores);


        }

    }
}
