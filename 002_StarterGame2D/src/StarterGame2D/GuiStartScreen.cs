/*
 * Shows the title image with a white "Press Start" label over it and waits for Start or A on any
 * of four gamepads. The first press records that pad as player one's, plays the menu click and
 * swaps the canvas content for a new main menu, which leaves this screen behind. The constructor
 * does the binding, so the screen answers input as soon as it exists.
 */
using GarageGames.Torque.GUI;
using GarageGames.Torque.Sim;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    /// <summary>
    /// The title screen shown after the splashes. Start or A on any controller makes that
    /// controller player one's and opens the main menu.
    /// </summary>
    public class GuiStartScreen : GUIBitmap, IGUIScreen
    {
        GUIText _pressText;
        GUITextStyle styleMain = new GUITextStyle();

        public GuiStartScreen()
            : base()
        {
            Name = "GuiStartScreen";

            GUIBitmapStyle style = new GUIBitmapStyle();
            style.SizeToBitmap = true;
            Style = style;
            Bitmap = "data\\images\\gui\\StartScreen";

            styleMain.FontType = "data\\images\\fonts\\jim_38";
            styleMain.TextColor[CustomColor.ColorBase] = Color.White;
            styleMain.SizeToText = true;
            styleMain.Alignment = TextAlignment.JustifyLeft;
            styleMain.PreserveAspectRatio = true;

            _pressText = new GUIText();
            _pressText.Style = styleMain;
            _pressText.Position = new Vector2(500, 560);
            _pressText.Visible = true;
            // Parenting the label to this screen makes it appear and go away with the title image.
            _pressText.Folder = this;
            _pressText.Text = "Press Start";

            SetupInputMap();
        }

        public void OnMainScreenWake(GUIControl mainGUI)
        {
        }

        private void SetupInputMap()
        {
            // Pads 0 to 3 are all bound, so whichever one the player picks up becomes player
            // one's.
            for (int i = 0; i < 4; i++)
            {
                // Each pass takes its own copy because a for loop's variable is shared by every
                // pass. Delegates that captured i itself would all see 4 by the time they ran.
                int controller = i;
                int device = InputManager.Instance.FindDevice("gamepad" + controller);
                InputMap.BindCommand(device, (int)XGamePadDevice.GamePadObjects.Start, null, delegate { On_Start(controller); });
                InputMap.BindCommand(device, (int)XGamePadDevice.GamePadObjects.A, null, delegate { On_Start(controller); });
            }
        }

        /// <summary>
        /// controller is the number of the pad that was pressed, 0 to 3.
        /// </summary>
        private void On_Start(int controller)
        {
            Game.Instance.Player1ControllerIndex = controller;
            Game.Instance.SoundGroup.PlaySound("menuClick");
            GuiMainMenu gui = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(gui);
        }
    }
}
