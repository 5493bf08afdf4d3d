/*
 * Loading screen for the desert planet level. It shows a background image with a prompt, then
 * waits for the player to confirm. Start or X on player 1's gamepad, or A, Enter or Escape on the
 * keyboard, calls On_Accept. On_Accept changes the text and sets doneOnce. OnRender then counts
 * down ten rendered frames before it replaces the canvas content with a new GuiPlay and loads the
 * level scene. The delay lets the "Loading:" text be drawn before the load starts.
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
    class GuiLoadDesertPlanet : GUIBitmap, IGUIScreen
    {
        GUITextStyle styleMain = new GUITextStyle();

        public GuiLoadDesertPlanet()
            : base()
        {
            // This name is the same as the one the terran loading screen uses.
            Name = "GuiLoadScreen";

            GUIBitmapStyle style = new GUIBitmapStyle();
            // The control takes its size from the background image.
            style.SizeToBitmap = true;
            Style = style;

            Bitmap = "data\\images\\gui\\DesertPlanetLoad";

            styleMain = new GUITextStyle();
            styleMain.FontType = "data\\images\\fonts\\jim_38";
            styleMain.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain.SizeToText = true;
            styleMain.Alignment = TextAlignment.JustifyLeft;
            styleMain.PreserveAspectRatio = true;
            // A negative spacing draws the prompt's characters closer together.
            styleMain.Font.Instance.Spacing = -10;


            _loadText = new GUIText();
            _loadText.Style = styleMain;
            // The prompt is positioned relative to this control, since its Folder is set to this
            // bitmap below.
            _loadText.Position = new Vector2(800, 560);
            _loadText.Visible = true;
            _loadText.Folder = this;
            _loadText.Text = "Press @  when ready.";

            // The previous scene is unloaded here, when the screen is built. The next scene is
            // only loaded later, in OnRender.
            Game.Instance.SceneLoader.UnloadLastScene();
            SetupInputMap();

        }

        public void OnMainScreenWake(GUIControl mainGUI)
        {

        }


        void SetupInputMap()
        {
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Start, null, On_Accept);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.X, null, On_Accept);

            // The keyboard is looked up by name to get its device index for the key bindings.
            int device = InputManager.Instance.FindDevice("keyboard");
            InputMap.BindCommand(device, (int)Keys.A, null, On_Accept);
            InputMap.BindCommand(device, (int)Keys.Enter, null, On_Accept);
            InputMap.BindCommand(device, (int)Keys.Escape, null, On_Accept);
        }

        GUIText _loadText;
        bool doneOnce = false;
        /// <summary>
        /// Number of rendered frames to wait after confirmation before loading the level.
        /// </summary>
        int countDown = 10;

        void On_Accept()
        {
            // A second press before the countdown ends only sets the flag again and replays the
            // click. countDown is not reset, so the load still happens on the same frame.
            doneOnce = true;
            _loadText.Text = "Loading:";
            Game.Instance.SoundGroup.PlaySound("menuClick");
        }

        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            if (doneOnce)
            {
                // The first render after a press takes countDown from 10 to 9. The tenth render
                // brings it to 0.
                countDown--;
                if (countDown == 0)
                {
                    // Clearing the flag stops further decrements, so the level load below runs
                    // only once.
                    doneOnce = false;
                    // Move to actual game.  This lets the screen display briefly
                    GuiPlay playGui = new GuiPlay();
                    // The play GUI becomes the canvas content before the scene is loaded.
                    GUICanvas.Instance.SetContentControl(playGui);
                    Game.Instance.SceneLoader.Load("data\\levels\\DesertPlanet.txscene");
                }
            }

            // The base bitmap and its child text are drawn after the countdown check, on every
            // frame.
            base.OnRender(offset, updateRect);
         }
    }
}
