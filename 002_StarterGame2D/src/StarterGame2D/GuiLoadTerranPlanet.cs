/*
 * Loading screen for the terran planet level, built the same way as the desert one but with its
 * own background and scene file. The constructor unloads the previous scene, creates the prompt
 * text and binds the accept inputs on player 1's gamepad and the keyboard. A press runs On_Accept,
 * which switches the text to "Loading:", plays a click and starts a ten-frame countdown. OnRender
 * runs that countdown and, on the frame it reaches zero, shows a new GuiPlay and loads
 * TerranPlanet.txscene.
 */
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
    class GuiLoadTerranPlanet : GUIBitmap, IGUIScreen
    {

        #region Private Members

        /// <summary>
        /// The style assigned here is replaced by the one created in the constructor.
        /// </summary>
        GUITextStyle styleMain = new GUITextStyle();

        #endregion


        public GuiLoadTerranPlanet()
            : base()
        {
            Name = "GuiLoadScreen";

            GUIBitmapStyle style = new GUIBitmapStyle();
            // The control's size follows the background image.
            style.SizeToBitmap = true;
            Style = style;

            Bitmap = "data\\images\\gui\\TerrenPlanetLoad";

            styleMain = new GUITextStyle();
            styleMain.FontType = "data\\images\\fonts\\jim_38";
            styleMain.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain.SizeToText = true;
            styleMain.Alignment = TextAlignment.JustifyLeft;
            styleMain.PreserveAspectRatio = true;
            // Tightens character spacing for the prompt font.
            styleMain.Font.Instance.Spacing = -10;


            _loadText = new GUIText();
            _loadText.Style = styleMain;
            _loadText.Position = new Vector2(800, 560);
            _loadText.Visible = true;
            // Making the text a child of this bitmap means it is drawn with the screen and placed
            // relative to it.
            _loadText.Folder = this;
            _loadText.Text = "Press @  when ready.";

            // Clears the last loaded scene while this screen is up. The terran scene is loaded
            // later, from OnRender.
            Game.Instance.SceneLoader.UnloadLastScene();
            SetupInputMap();

        }

        public void OnMainScreenWake(GUIControl mainGUI)
        {

        }


        void SetupInputMap()
        {
            // Start and X on player 1's controller both confirm, as do A, Enter and Escape on the
            // keyboard below.
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Start, null, On_Accept);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.X, null, On_Accept);

            int device = InputManager.Instance.FindDevice("keyboard");
            InputMap.BindCommand(device, (int)Keys.A, null, On_Accept);
            InputMap.BindCommand(device, (int)Keys.Enter, null, On_Accept);
            InputMap.BindCommand(device, (int)Keys.Escape, null, On_Accept);
        }

        GUIText _loadText;
        bool doneOnce = false;
        /// <summary>
        /// Frames to keep drawing after confirmation so that "Loading:" is visible before the scene
        /// load.
        /// </summary>
        int countDown = 10;

        void On_Accept()
        {
            // Setting the flag only starts the countdown. Repeated presses do not restart it.
            doneOnce = true;
            _loadText.Text = "Loading:";
            Game.Instance.SoundGroup.PlaySound("menuClick");
        }

        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            if (doneOnce)
            {
                // Counts down only while confirmation is pending. From 10, the load fires on the
                // tenth such render.
                countDown--;
                if (countDown == 0)
                {
                    // Reset first so the decrement stops and the transition below cannot repeat.
                    doneOnce = false;
                    // Move to actual game.  This lets the screen display briefly
                    GuiPlay playGui = new GuiPlay();
                    // The canvas is switched to the play GUI and then the terran scene is loaded
                    // into it.
                    GUICanvas.Instance.SetContentControl(playGui);
                    Game.Instance.SceneLoader.Load("data\\levels\\TerranPlanet.txscene");
                }
            }

            // The screen and its text are drawn every frame, including the frame that starts the
            // load.
            base.OnRender(offset, updateRect);
        }
    }
}
