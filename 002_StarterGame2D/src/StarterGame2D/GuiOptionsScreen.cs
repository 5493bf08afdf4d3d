/*
 * Options menu with three rows: sound-effect volume, music volume and credits. Each row has a
 * plain label bitmap with a highlighted "_hi" bitmap at the same spot. _list holds the three
 * highlight bitmaps, and only the one at _currentSelection is kept visible. Up and down move the
 * selection with wrap-around. Left and right change the volume of the selected row by fixed steps.
 * Each step writes the shared Game volume, pushes it to the matching audio category and resizes a
 * green bar over a red backing. The A button selects (the volume rows go back to the main menu,
 * the credits row opens the credits screen) and B always returns to the main menu.
 */
namespace StarterGame2D
{
    using System.Collections;
    using GarageGames.Torque.Core;
    using Microsoft.Xna.Framework;
    using GarageGames.Torque.GUI;
    using Microsoft.Xna.Framework.Audio;
    using Microsoft.Xna.Framework.Graphics;
    using GarageGames.Torque.MathUtil;
    using GarageGames.Torque.Sim;

    public class GuiOptionsScreen : GUIBitmap, IGUIScreen
    {
        /// <summary>
        /// The volume rows each stack four bitmaps at one position: a red backing, a green bar
        /// sized by the volume, an overlay, and the label with its highlight.
        /// </summary>
        private GUIBitmap SFXBack;
        private GUIBitmap SFXBar;
        private GUIBitmap MusicBack;
        private GUIBitmap MusicBar;
        private GUIBitmap _sfxBut;
        private GUIBitmap _musicBut;
        private GUIBitmap _creditBut;
        private GUIText _loadText;

        /// <summary>
        /// Full bar width. The green bars use the same 400 as their scale, so a volume of 1 fills
        /// the backing exactly.
        /// </summary>
        private Vector2 barSize = new Vector2(400, 40);
        /// <summary>
        /// Index into _list: 0 is sound effects, 1 is music, 2 is credits. Every action method
        /// branches on it.
        /// </summary>
        private int _currentSelection = 0;
        /// <summary>
        /// Only the highlight bitmaps go here, so toggling Visible on an entry moves the highlight
        /// without touching the plain labels.
        /// </summary>
        private GUIBitmap[] _list = new GUIBitmap[3];
        private ArrayList _buttons = new ArrayList();

        public GuiOptionsScreen()
        {
            Name = "GuiOptionsScreen";

            GUIBitmapStyle pointsStyle = new GUIBitmapStyle();
            pointsStyle.SizeToBitmap = true;

            this.Style = pointsStyle;
            this.Bitmap = "data\\images\\gui\\guiBackdrop";

            GUIBitmapStyle titleStyle = new GUIBitmapStyle();
            titleStyle.SizeToBitmap = true;
            titleStyle.PreserveAspectRatio = true;

            GUIBitmap title = new GUIBitmap();
            title.Style = titleStyle;
            title.Bitmap = "data\\images\\gui\\options_head";
            title.Size = new Vector2(500, 80);
            title.Position = new Vector2(130, 85);
            title.Visible = true;
            title.Folder = this;

            GUIBitmapStyle bs = new GUIBitmapStyle();
            // Bitmaps using this style do not size themselves to their image, so setting Size
            // stretches them. This is what lets the green bars change width.
            bs.SizeToBitmap = false;

            GUITextStyle styleWin = new GUITextStyle();
            styleWin.FontType = "data\\images\\fonts\\jim_38";
            styleWin.TextColor[CustomColor.ColorBase] = Color.White;
            styleWin.SizeToText = true;
            styleWin.Alignment = TextAlignment.JustifyLeft;
            styleWin.PreserveAspectRatio = true;
            styleWin.Font.Instance.Spacing = -10;

            GUIBitmap _sfxback = new GUIBitmap();
            _sfxback.Style = pointsStyle;
            _sfxback.Size = barSize;
            _sfxback.Bitmap = "data\\images\\gui\\sfx_volume";
            _sfxback.Folder = this;
            _sfxback.Visible = true;
            _sfxback.Position = new Vector2(155, 170);

            _sfxBut = new GUIBitmap();
            _sfxBut.Style = pointsStyle;
            _sfxBut.Size = barSize;
            _sfxBut.Bitmap = "data\\images\\gui\\sfx_volume_hi";
            _sfxBut.Folder = this;
            _sfxBut.Visible = true;
            _sfxBut.Position = new Vector2(155, 170);
            // Starts visible while the other two highlights start hidden, matching the initial
            // selection of 0.
            _list[0] = _sfxBut;

            SFXBack = new GUIBitmap();
            SFXBack.Style = bs;
            SFXBack.Size = barSize;
            SFXBack.Bitmap = "data\\images\\gui\\redBar";
            SFXBack.Folder = this;
            SFXBack.Visible = true;
            SFXBack.Position = new Vector2(170, 235);

            SFXBar = new GUIBitmap();
            SFXBar.Style = bs;
            // Width follows the saved volume. For example, SFXVol 0.5 gives a bar 200 wide, half
            // the backing.
            SFXBar.Size = new Vector2(Game.Instance.SFXVol * 400, 40);
            SFXBar.Bitmap = "data\\images\\gui\\greenBar";
            SFXBar.Folder = this;
            SFXBar.Visible = true;
            SFXBar.Position = new Vector2(170, 235);

            // Same position and size as the backing and bar, so all three share one rectangle.
            GUIBitmap _sfxOverlay = new GUIBitmap();
            _sfxOverlay.Style = bs;
            _sfxOverlay.Size = barSize;
            _sfxOverlay.Bitmap = "data\\images\\gui\\barOverlay";
            _sfxOverlay.Folder = this;
            _sfxOverlay.Visible = true;
            _sfxOverlay.Position = new Vector2(170, 235);

            GUIBitmap _musicback = new GUIBitmap();
            _musicback.Style = pointsStyle;
            _musicback.Size = barSize;
            _musicback.Bitmap = "data\\images\\gui\\music_volume";
            _musicback.Folder = this;
            _musicback.Visible = true;
            _musicback.Position = new Vector2(155, 280);

            _musicBut = new GUIBitmap();
            _musicBut.Style = pointsStyle;
            _musicBut.Size = barSize;
            _musicBut.Bitmap = "data\\images\\gui\\music_volume_hi";
            _musicBut.Folder = this;
            _musicBut.Visible = false;
            _musicBut.Position = new Vector2(155, 280);
            _list[1] = _musicBut;

            MusicBack = new GUIBitmap();
            MusicBack.Style = bs;
            MusicBack.Size = barSize;
            MusicBack.Bitmap = "data\\images\\gui\\redBar";
            MusicBack.Folder = this;
            MusicBack.Visible = true;
            MusicBack.Position = new Vector2(170, 345);

            MusicBar = new GUIBitmap();
            MusicBar.Style = bs;
            // Sized the same way as the effects bar, but from MusicVol.
            MusicBar.Size = new Vector2(Game.Instance.MusicVol * 400, 40);
            MusicBar.Bitmap = "data\\images\\gui\\greenBar";
            MusicBar.Folder = this;
            MusicBar.Visible = true;
            MusicBar.Position = new Vector2(170, 345);

            GUIBitmap _musicOverlay = new GUIBitmap();
            _musicOverlay.Style = bs;
            _musicOverlay.Size = barSize;
            _musicOverlay.Bitmap = "data\\images\\gui\\barOverlay";
            _musicOverlay.Folder = this;
            _musicOverlay.Visible = true;
            _musicOverlay.Position = new Vector2(170, 345);

            GUIBitmap _credits = new GUIBitmap();
            _credits.Style = pointsStyle;
            _credits.Size = barSize;
            _credits.Bitmap = "data\\images\\gui\\credits";
            _credits.Folder = this;
            _credits.Visible = true;
            _credits.Position = new Vector2(155, 390);

            _creditBut = new GUIBitmap();
            _creditBut.Style = pointsStyle;
            _creditBut.Size = barSize;
            _creditBut.Bitmap = "data\\images\\gui\\credits_hi";
            _creditBut.Folder = this;
            _creditBut.Visible = false;
            _creditBut.Position = new Vector2(155, 390);
            _list[2] = _creditBut;

            _loadText = new GUIText();
            _loadText.Style = styleWin;
            _loadText.Position = new Vector2(800, 600);
            _loadText.Visible = true;
            _loadText.Folder = this;
            // Matches the prompt that MoveDown and MoveUp set for rows 0 and 1.
            _loadText.Text = "Press @  to return";

            SetupInputMap();
        }

        public void OnMainScreenWake(GUIControl mainGUI)
        {
        }

        void SetupInputMap()
        {
            // The gamepad is looked up by name from the player 1 controller index, and all
            // bindings below use that device.
            int gamepad = InputManager.Instance.FindDevice("gamepad" + Game.Instance.Player1ControllerIndex);
            // Movement and volume handlers go in the first handler slot, while A and B use the
            // second. The thumbstick directions and the d-pad call the same four handlers.
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.LeftThumbUpButton, MoveUp, null);
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.LeftThumbDownButton, MoveDown, null);
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.LeftThumbLeftButton, volDown, null);
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.LeftThumbRightButton, volUp, null);
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.Up, MoveUp, null);
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.Down, MoveDown, null);
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.Left, volDown, null);
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.Right, volUp, null);
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.A, null, Select);
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.B, null, GoBack);
            // Start is bound with no handlers, so it does nothing on this screen.
            this.InputMap.BindCommand(gamepad, (int)XGamePadDevice.GamePadObjects.Start, null, null);
        }

        private void MoveDown()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            // The old highlight is hidden before the index changes, so exactly one highlight stays
            // visible.
            _list[_currentSelection].Visible = false;
            // Wraps downward. From row 2, (2 + 1) % 3 gives 0, the top row.
            _currentSelection = (_currentSelection + 1) % 3;
            _list[_currentSelection].Visible = true;
            // Resets to the default prompt first, then overrides it only when the credits row is
            // selected.
            _loadText.Text = "Press @  to return";
            if (_currentSelection == 2)
            {
                _loadText.Text = "Press @  for credits";
            }
        }

        private void MoveUp()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            _list[_currentSelection].Visible = false;
            // Wraps upward. From row 0 it jumps to row 2; otherwise it steps back one row.
            _currentSelection = _currentSelection > 0 ? _currentSelection - 1 : 2;
            _list[_currentSelection].Visible = true;
            _loadText.Text = "Press @  to return";
            if (_currentSelection == 2)
            {
                _loadText.Text = "Press @  for credits";
            }
        }

        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            base.OnRender(offset, updateRect);
        }

        private void Select()
        {
            // Rows 0 and 1 have no action of their own, so pressing A there leaves the screen just
            // as B does.
            switch (_currentSelection)
            {
                case 0:
                case 1:
                    GoBack();
                    break;
                case 2:
                    On_Option3_Select();
                    break;
            }
        }

        private void GoBack()
        {
            // Builds a fresh main menu and makes it the canvas content, replacing this screen.
            GuiMainMenu newGUI = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(newGUI);
        }

        private void On_Option3_Select()
        {
            // Selection made on Option 3
            GuiCreditsScreen newGUI = new GuiCreditsScreen();
            GUICanvas.Instance.SetContentControl(newGUI);
        }

        private void volUp()
        {
            // Does anything only when a volume row is selected. On the credits row both checks
            // fail and the call has no effect.
            if (_currentSelection == 0)
            {
                Game.Instance.SoundGroup.PlaySound("menuClick");
                // Each step adds 0.0909 and clamps at 1. From 0, eleven steps reach 0.9999, and a
                // twelfth is clamped to exactly 1.
                Game.Instance.SFXVol = System.Math.Min(1, Game.Instance.SFXVol + 0.0909f);
                AudioCategory sfx = Game.Instance.Engine.SFXDevice.GetCategory("SFX");
                // Pushes the new level to the "SFX" audio category so it applies to the sounds in
                // it, not only to the stored setting.
                sfx.SetVolume(Game.Instance.SFXVol);
                SFXBar.Size = new Vector2(Game.Instance.SFXVol * 400, 40);
                // Shows the bar again in case volDown hid it at zero.
                SFXBar.Visible = true;
            }
            if (_currentSelection == 1)
            {
                // Same step and clamp as the effects branch, applied to MusicVol and the "Music"
                // category.
                Game.Instance.MusicVol = System.Math.Min(1, Game.Instance.MusicVol + 0.0909f);
                AudioCategory mus = Game.Instance.Engine.SFXDevice.GetCategory("Music");
                mus.SetVolume(Game.Instance.MusicVol);
                MusicBar.Size = new Vector2(Game.Instance.MusicVol * 400, 40);
                MusicBar.Visible = true;
            }
        }

        private void volDown()
        {
            if (_currentSelection == 0)
            {
                Game.Instance.SoundGroup.PlaySound("menuClick");
                // Clamps at 0. For example, 0.05 minus 0.0909 gives 0 rather than a negative
                // volume.
                Game.Instance.SFXVol = System.Math.Max(Game.Instance.SFXVol - 0.0909f, 0);
                AudioCategory sfx = Game.Instance.Engine.SFXDevice.GetCategory("SFX");
                sfx.SetVolume(Game.Instance.SFXVol);
                SFXBar.Size = new Vector2(Game.Instance.SFXVol * 400, 40);
                // At zero volume the bar is hidden instead of being left at zero width. volUp
                // makes it visible again.
                if (Game.Instance.SFXVol <= 0)
                    SFXBar.Visible = false;
            }
            if (_currentSelection == 1)
            {
                // Mirrors the effects branch for music, with the same step and the same lower
                // clamp at 0.
                Game.Instance.MusicVol = System.Math.Max(Game.Instance.MusicVol - 0.0909f, 0);
                AudioCategory mus = Game.Instance.Engine.SFXDevice.GetCategory("Music");
                mus.SetVolume(Game.Instance.MusicVol);
                MusicBar.Size = new Vector2(Game.Instance.MusicVol * 400, 40);
                if (Game.Instance.MusicVol <= 0)
                    MusicBar.Visible = false;
            }
        }

    }
}
