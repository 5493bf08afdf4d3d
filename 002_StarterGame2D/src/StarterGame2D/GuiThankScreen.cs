/*
 * Shows a thank-you bitmap and returns to the main menu on any accept input, playing the menu
 * click sound. Gamepad A and Back on player 1's controller, and the keyboard's A, Enter and Escape
 * keys, all map to the same handler.
 */
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;


using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Storage;
using Microsoft.Xna.Framework.Content;
using GarageGames.Torque.XNA;

namespace StarterGame2D
{
 	class GuiThankScreen : GUIBitmap, IGUIScreen
    {
         public GuiThankScreen()
            : base()
        {
            Name = "GuiThankScreen";

            GUIBitmapStyle style = new GUIBitmapStyle();
            style.SizeToBitmap = true;
            Style = style;
            Bitmap = "data\\images\\gui\\ThankScreen";

            SetupInputMap();
        }

        #region IGUIScreen Members

        public void OnMainScreenWake(GUIControl mainGUI)
        {
        }

        #endregion


        private void SetupInputMap()
        {
            InputMap.BindCommand( Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_Accept );
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Back, null, On_Accept);
            // The keyboard's device id is looked up by name so that keys can be bound next to the
            // gamepad buttons.
            int keyboard = InputManager.Instance.FindDevice("keyboard");
            InputMap.BindCommand(keyboard, (int)Keys.A, null, On_Accept);
            InputMap.BindCommand(keyboard, (int)Keys.Enter, null, On_Accept);
            InputMap.BindCommand(keyboard, (int)Keys.Escape, null, On_Accept);
        }

        private void On_Accept()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            GuiMainMenu newWorld = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(newWorld);
        }
    }
}
