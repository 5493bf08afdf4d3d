/*
 * Shows a full-screen loading bitmap with a prompt, and starts the jungle level once the player
 * confirms. The constructor unloads the previous scene and binds the gamepad A button and the
 * keyboard A, Enter and Escape keys to On_Accept. On_Accept only sets a flag and changes the
 * prompt. OnRender then counts that flag down over ten render calls before it swaps the canvas to
 * GuiPlay and loads the level scene. Because of this delay, the "Loading:" prompt is drawn for
 * several frames before the scene load begins.
 */
using GarageGames.Torque.T2D;

namespace StarterGame2D
{

    using GarageGames.Torque.GUI;
    using Microsoft.Xna.Framework;
    using Microsoft.Xna.Framework.Graphics;
    using Microsoft.Xna.Framework.Input;
    using GarageGames.Torque.MathUtil;
    using GarageGames.Torque.Sim;

    class GuiLoadJunglePlanet : GUIBitmap, IGUIScreen
    {
        private GUIText _loadText;
        /// <summary>
        /// Set by On_Accept and read by OnRender. While it is true, each render call takes one off
        /// countDown.
        /// </summary>
        bool doneOnce = false;
        GUITextStyle styleMain = new GUITextStyle();

        /// <summary>
        /// Counts render calls after accept, not time. Starting at 10, the tenth render after
        /// accept takes it to 0 and triggers the load.
        /// </summary>
        private int countDown = 10;

        public GuiLoadJunglePlanet()
        {
            Name = "GuiLoadScreen";

            GUIBitmapStyle bs = new GUIBitmapStyle();
            bs.SizeToBitmap = true;

            this.Style = bs;
            this.Bitmap = "data\\images\\gui\\JunglePlanetLoad";

            styleMain = new GUITextStyle();
            styleMain.FontType = "data\\images\\fonts\\jim_38";
            styleMain.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain.SizeToText = true;
            styleMain.Alignment = TextAlignment.JustifyLeft;
            styleMain.PreserveAspectRatio = true;
            styleMain.Font.Instance.Spacing = -10;


            _loadText = new GUIText();
            _loadText.Style = styleMain;
            _loadText.Position = new Vector2(800, 560);
            _loadText.Visible = true;
            _loadText.Folder = this;
            _loadText.Text = "Press @  when ready.";


            // Clears whatever scene was loaded before, so the level loaded later in OnRender does
            // not stack on top of it.
            Game.Instance.SceneLoader.UnloadLastScene();

            SetupInputMap();

            
        }

        public void OnMainScreenWake(GUIControl mainGUI)
        {
        }

        void SetupInputMap()
        {
            // On_Accept goes in the second handler slot, the same slot the options screen uses for
            // its Select and GoBack actions.
            this.InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_Accept);

            int keyboard = GarageGames.Torque.Sim.InputManager.Instance.FindDevice("keyboard");
            this.InputMap.BindCommand(keyboard, (int)Keys.A, null, On_Accept);
            this.InputMap.BindCommand(keyboard, (int)Keys.Enter, null, On_Accept);
            this.InputMap.BindCommand(keyboard, (int)Keys.Escape, null, On_Accept);

        }

        private void On_Accept()
        {
            // Pressing again before the load only repeats the prompt change and the sound.
            // countDown is not reset, so the load still happens on schedule.
            doneOnce = true;

            _loadText.Text = "Loading:";
            Game.Instance.SoundGroup.PlaySound("menuClick");
        }

        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            if (doneOnce == true)
            {
                countDown--;
                // Checks for exactly zero, so the swap runs once, when the count passes from 1 to
                // 0.
                if (countDown == 0)
                {
                    // Clearing the flag stops any further decrements on later render calls.
                    doneOnce = false;
                    GuiPlay newGUI = new GuiPlay();
                    // The canvas switches to the play GUI before the scene loads, so GuiPlay is
                    // already the content control when the level objects arrive.
                    GUICanvas.Instance.SetContentControl(newGUI);
                    Game.Instance.SceneLoader.Load("data\\levels\\JunglePlanet.txscene");
                }
            }


            // The bitmap and its child text are drawn on every call, whether or not the countdown
            // is running.
            base.OnRender(offset, updateRect);

        }
    }
}
