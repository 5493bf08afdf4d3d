using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;

namespace StarterGame2D
{
    /// <summary>
    /// This is the main Credits screen.
    /// </summary>
    public class GuiCreditsScreen : GUIBitmap, IGUIScreen
    {
        #region Construction

        /// <summary>
        /// Credits image with a single prompt label; any bound accept input returns to the main
        /// menu.
        /// </summary>
        public GuiCreditsScreen()
        {
            #region Style Setup
            this.Name = "GuiCreditsScreen";
            GUIBitmapStyle style = new GUIBitmapStyle();
            style.SizeToBitmap = true;
            this.Style = style;
            this.Bitmap = "data\\images\\gui\\CreditsScreen";
            #endregion

            #region Credits counter
            GUITextStyle textStyle = new GUITextStyle();
            textStyle.FontType = "data\\images\\fonts\\jim_38";
            textStyle.TextColor[CustomColor.ColorBase] = Color.White;
            textStyle.SizeToText = true;
            textStyle.Alignment = TextAlignment.JustifyLeft;
            textStyle.PreserveAspectRatio = true;

            // Negative spacing pulls the glyphs closer together.
            textStyle.Font.Instance.Spacing = -10;

            GUIText Credits = new GUIText();
            Credits.Style = textStyle;
            Credits.Position = new Vector2(800, 600);
            Credits.Visible = true;
            // Setting Folder adds the label to this screen so it is drawn with it.
            Credits.Folder = this;
            Credits.Text = "Press @  for menu";
            #endregion

            #region Input Map
            SetupInputMap();
            #endregion
        }

        public void OnMainScreenWake(GUIControl mainGUI)
        {

        }

        /// <summary>
        /// Five inputs share On_Accept: A and Start on the player 1 controller, and the keyboard's
        /// A, Enter and Escape.
        /// </summary>
        private void SetupInputMap()
        {
            //Signal the on accept to the player 1 controller A and start buttons
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_Accept);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Start, null, On_Accept);

            //Signal the on accept to the keyboard we used for a, enter, and esc
            int keyboardDeviceIndex = InputManager.Instance.FindDevice("keyboard");
            InputMap.BindCommand(keyboardDeviceIndex, (int)Microsoft.Xna.Framework.Input.Keys.A, null, On_Accept);
            InputMap.BindCommand(keyboardDeviceIndex, (int)Microsoft.Xna.Framework.Input.Keys.Enter, null, On_Accept);
            InputMap.BindCommand(keyboardDeviceIndex, (int)Microsoft.Xna.Framework.Input.Keys.Escape, null, On_Accept);
        }

        private void On_Accept()
        {
            // A fresh main menu is built on each accept, and replacing the canvas content leaves
            // this screen.
            GuiMainMenu TempMenu = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(TempMenu);
        }
        #endregion

    }
}
