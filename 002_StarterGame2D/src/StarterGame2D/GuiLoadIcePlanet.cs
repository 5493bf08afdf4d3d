/*
 * Shows the ice planet loading image with a prompt, and waits for an accept button on the player 1
 * gamepad or the keyboard. The constructor sets up the picture and text, unloads the previous
 * scene and binds the input. A press sets a flag and changes the prompt to "Loading:". From then
 * on, each render counts down, and on the tenth render the ice planet scene is loaded and a new
 * GuiPlay becomes the canvas content.
 */
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.XNA;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Sim;
using GarageGames.Torque.MathUtil;



using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Design;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Net;
using Microsoft.Xna.Framework.Storage;

namespace StarterGame2D
{
    class GuiLoadIcePlanet : GUIBitmap, IGUIScreen
    {

        #region IGUIScreen Members

        public void OnMainScreenWake(GUIControl mainGUI)
        {


        }

        #endregion

        private GUIText _loadText;
        private GUITextStyle styleMain = new GUITextStyle();

        /// <summary>
        /// The number of renders to wait after the press. It is only counted down while doneOnce is
        /// true, and it is never reset, because the screen is replaced when it reaches zero.
        /// </summary>
        private int countDown = 10;
        /// <summary>
        /// Set by On_Accept and cleared in OnRender once the countdown ends, so the scene load and
        /// the screen swap happen only once.
        /// </summary>
        private bool doneOnce = false;
        public GuiLoadIcePlanet()
        {
            Name = "GuiLoadScreen";

            GUIBitmapStyle aLoad = new GUIBitmapStyle();
            aLoad.SizeToBitmap = true;

            this.Style = aLoad;
            this.Bitmap = "data\\images\\gui\\IcePlanetLoad";

            
            styleMain = new GUITextStyle();
            styleMain.FontType = @"data\images\fonts\jim_38";
            styleMain.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain.SizeToText = true;
            styleMain.Alignment = TextAlignment.JustifyLeft;
            styleMain.PreserveAspectRatio = true;
            styleMain.Font.Instance.Spacing = -10;
           
            _loadText = new GUIText();
            _loadText.Style = styleMain;
            // A fixed screen position. Because the style sizes the control to its text, the
            // control changes size when the text changes to "Loading:".
            _loadText.Position = new Vector2(800f, 560f);
            _loadText.Visible = true;
            _loadText.Folder = this;
            _loadText.Text = "Press @  when ready.";


            // unload the end scene.



            Game.Instance.SceneLoader.UnloadLastScene();
            SetupInputMap();
        }
        private void SetupInputMap()
        {
            // The gamepad A and Start buttons and the keyboard A, Enter and Escape keys are all
            // bound to the same handler, so even Escape accepts.
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_Accept);
            InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.Start, null, On_Accept);
            // The keyboard's device index is looked up by name, because BindCommand takes a device
            // index rather than a device name.
            int kInput = InputManager.Instance.FindDevice("keyboard");
            InputMap.BindCommand(kInput, (int)Keys.A, null, On_Accept);
            InputMap.BindCommand(kInput, (int)Keys.Enter, null, On_Accept);
            InputMap.BindCommand(kInput, (int)Keys.Escape, null, On_Accept);

        }
        //Controller/Keyboard button pressed
        void On_Accept()
        {

            // A second press before the countdown ends sets the flag again and replays the click,
            // but it does not restart the count.
            doneOnce = true;
            _loadText.Text = "Loading:";
            Game.Instance.SoundGroup.PlaySound("menuClick");
           
            
        }
        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            if (doneOnce)
            {
                // The countdown starts on the first render after the press, so several frames show
                // "Loading:" before the scene load runs.
                countDown--;
                if (countDown == 0)
                {
                    doneOnce = false;
                    // The scene is loaded before GuiPlay is built, so GuiPlay is created after the
                    // new scene is in place.
                    Game.Instance.SceneLoader.Load(@"data\levels\IcePlanet.txscene");
                    GuiPlay gp = new GuiPlay();
                    GUICanvas.Instance.SetContentControl(gp);
                }
            }
            base.OnRender(offset, updateRect);
        }

    }
}
