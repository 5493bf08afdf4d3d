/*
 * Difficulty selection menu: three option images stacked vertically, each with a highlighted copy
 * at the same place; the chosen option is shown by making its highlight visible. The highlight
 * controls and their handlers are stored at matching slots of _list and _actionList, and index
 * counts how many slots were filled. Up and down input move the selection with wraparound,
 * selecting runs the handler in the current slot, and back returns to the main menu. Every option
 * handler sets the difficulty, sets Lives to 2 and switches the canvas to a new load screen.
 */
#region Using Directives

using System.Collections;

using GarageGames.Torque.GUI;
using Microsoft.Xna.Framework.Graphics;
using GarageGames.Torque.Core;
using GarageGames.Torque.Materials;
using GarageGames.Torque.RenderManager;
using GarageGames.Torque.XNA;
using GarageGames.Torque.Platform;
using GarageGames.Torque.Sim;
using GarageGames.Torque.MathUtil;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;

#endregion

namespace StarterGame2D
{
    public class GuiLevelMenu : GUIBitmap, IGUIScreen
    {
        #region Constructor

        public GuiLevelMenu()
        {
            this.Name = "GuiLevelMenu";

            GUITextStyle lvlStyle = new GUITextStyle();
            
            GUIBitmapStyle bgStyle = new GUIBitmapStyle();
            Style = bgStyle;
            Bitmap = "data\\images\\gui\\guiBDTitle";


            // Options start at Y 236 and each next one is 82 lower, so easy, normal and hard sit
            // at Y 236, 318 and 400.
            Vector2 btnPos = new Vector2(740f, 236f);
            Vector2 btnSize = new Vector2(300, 80);
            int option_offset = 82;

            GUIBitmapStyle bStyle = new GUIBitmapStyle();
            bStyle.SizeToBitmap = true;
            bStyle.PreserveAspectRatio = true;

            //start easy
            GUIBitmap btn = new GUIBitmap();
            btn.Style = bStyle;
            btn.Bitmap = "data\\images\\gui\\easyLvl";
            btn.Size = btnSize;
            btn.Position = btnPos;
            btn.Visible = true;
            btn.Folder = this;

            // Highlighted copy of the easy option, placed over the same spot and hidden until the
            // selection moves onto it.
            _easyBut = new GUIBitmap();
            _easyBut.Style = bStyle;
            _easyBut.Bitmap = "data\\images\\gui\\easyLvl_hi";
            _easyBut.Position = btnPos;
            _easyBut.Size = btnSize;
            _easyBut.Visible = false;
            _easyBut.Folder = this;
            
            // Slot 0 of both arrays belongs to easy. The handler at a slot must match the
            // highlight at that slot, because Select runs whatever handler sits at the current
            // slot.
            _list[index] = _easyBut;
            _actionList[index] = new _action(On_Option1_Select);

            btnPos.Y += option_offset;
            index++;
            
            //start normal
            btn = new GUIBitmap();
            btn.Style = bStyle;
            btn.Bitmap = "data\\images\\gui\\normalLvl";
            btn.Size = btnSize;
            btn.Position = btnPos;
            btn.Visible = true;
            btn.Folder = this;

            _normalBut = new GUIBitmap();
            _normalBut.Style = bStyle;
            _normalBut.Bitmap = "data\\images\\gui\\normalLvl_hi";
            _normalBut.Size = btnSize;
            _normalBut.Position = btnPos;
            // Normal starts visible because _currentSelection starts at 1, so the highlight shown
            // on open matches the option Select would run.
            _normalBut.Visible = true;
            _normalBut.Folder = this;
            
            _list[index] = _normalBut;
            _actionList[index] = new _action(On_Option2_Select);

            btnPos.Y += option_offset;
            index++;

            //start hard
            btn = new GUIBitmap();
            btn.Style = bStyle;
            btn.Bitmap = "data\\images\\gui\\hardLvl";
            btn.Size = btnSize;
            btn.Position = btnPos;
            btn.Visible = true;
            btn.Folder = this;

            _hardBut = new GUIBitmap();
            _hardBut.Style = bStyle;
            _hardBut.Bitmap = "data\\images\\gui\\hardLvl_hi";
            _hardBut.Size = btnSize;
            _hardBut.Position = btnPos;
            _hardBut.Visible = false;
            _hardBut.Folder = this;

            _list[index] = _hardBut;
            _actionList[index] = new _action(On_Option3_Select);

            // After this, index is 3, which bounds the wraparound in MoveUp and MoveDown so the
            // two remaining array slots are never reached.
            index++;
            

            lvlStyle = new GUITextStyle();
            lvlStyle.FontType = "data\\images\\fonts\\jim_38";
            lvlStyle.TextColor[CustomColor.ColorBase] = Color.White;
            lvlStyle.SizeToText = true;
            lvlStyle.Alignment = TextAlignment.JustifyLeft;
            lvlStyle.PreserveAspectRatio = true;
            lvlStyle.Font.Instance.Spacing = -10;

            _loadText = new GUIText();
            _loadText.Style = lvlStyle;
            _loadText.Position = new Vector2(800, 560);
            _loadText.Visible = true;
            _loadText.Folder = this;
            _loadText.Text = "Press @  when ready.";

            SetupInputMap();
        }

        #endregion

        #region Private Methods

        public void OnMainScreenWake(GUIControl mainGUI)
        {
            // don't need to do anything
        }

        private GUIBitmap _easyBut;
        private GUIBitmap _normalBut;
        private GUIBitmap _hardBut;
        private GUIText _loadText;

        /// <summary>
        /// Count of filled option slots; it starts at 0 and is incremented after each option is
        /// stored.
        /// </summary>
        private int index;
        
        /// <summary>
        /// Room for five options; only slots below index are read by the movement and select code.
        /// </summary>
        GUIBitmap[] _list = new GUIBitmap[5];
        _action[] _actionList = new _action[5];
        /// <summary>
        /// Starts on slot 1, the normal option.
        /// </summary>
        int _currentSelection = 1;
        ArrayList _buttons = new ArrayList();

        private void SetupInputMap()
        {
            // The gamepad device is looked up by a name built from player 1's controller index,
            // while the keyboard is found by its fixed name.
            int deviceIndex = InputManager.Instance.FindDevice("gamepad" + Game.Instance.Player1ControllerIndex);
            // Gamepad up and down pass their handler in the first delegate position, while the
            // keyboard keys and gamepad A, B and Back pass theirs in the second.
            InputMap.BindCommand(deviceIndex, (int)XGamePadDevice.GamePadObjects.Up, MoveUp, null);
            InputMap.BindCommand(deviceIndex, (int)XGamePadDevice.GamePadObjects.Down, MoveDown, null);
            InputMap.BindCommand(deviceIndex, (int)XGamePadDevice.GamePadObjects.LeftThumbUpButton, MoveUp, null);
            InputMap.BindCommand(deviceIndex, (int)XGamePadDevice.GamePadObjects.LeftThumbDownButton, MoveDown, null);
            InputMap.BindCommand(deviceIndex, (int)XGamePadDevice.GamePadObjects.A, null, Select);
            InputMap.BindCommand(deviceIndex, (int)XGamePadDevice.GamePadObjects.B, null, goBack);
            InputMap.BindCommand(deviceIndex, (int)XGamePadDevice.GamePadObjects.Back, null, goBack);

            int keyboard = InputManager.Instance.FindDevice("keyboard");
            InputMap.BindCommand(keyboard, (int)Microsoft.Xna.Framework.Input.Keys.Down, null, MoveDown);
            InputMap.BindCommand(keyboard, (int)Microsoft.Xna.Framework.Input.Keys.Up, null, MoveUp);
            InputMap.BindCommand(keyboard, (int)Microsoft.Xna.Framework.Input.Keys.Enter, null, Select);
            InputMap.BindCommand(keyboard, (int)Microsoft.Xna.Framework.Input.Keys.Escape, null, goBack);

        }

        /// <summary>
        /// Hides the current highlight, advances with wraparound and shows the new one, so exactly
        /// one highlight is visible after each move.
        /// </summary>
        void MoveDown()
        {   
            Game.Instance.SoundGroup.PlaySound("menuClick");
            (_list[_currentSelection] as GUIControl).Visible = false;

            // With index 3, moving down from slot 2 gives 3 % 3 = 0, which wraps to easy.
            _currentSelection = (++_currentSelection % index);

            (_list[_currentSelection] as GUIControl).Visible = true;
        }

        void MoveUp()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            (_list[_currentSelection] as GUIControl).Visible = false;

            // Going up from slot 0 wraps to index - 1, slot 2 (hard); otherwise the slot decreases
            // by one.
            _currentSelection = ((_currentSelection > 0) ? _currentSelection - 1 : (index - 1));

            (_list[_currentSelection] as GUIControl).Visible = true;
        }

        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            base.OnRender(offset, updateRect);
            // You can do your own screen rendering here by using Game.Instance.SpriteBatch.
            // The background will already have been cleared before this is called.
        }

        /// <summary>
        /// Signature shared by every option handler stored in _actionList.
        /// </summary>
        public delegate void _action();
        private void Select()
        {
            // Invoke whatever function the player selected.
            _actionList[_currentSelection].Invoke();
        }

    
        private void On_Option1_Select()
        {
            // Set Up Level Values
            Game.Instance.Difficulty = 0;
            // All three difficulties start with the same number of lives; only Difficulty differs
            // between the handlers.
            Game.Instance.Lives = 2;

            // Play Sound
            Game.Instance.SoundGroup.PlaySound("menuClick");

            // Goto Next Screen
            GuiLoadScreen loadScreen = new GuiLoadScreen();
            GUICanvas.Instance.SetContentControl(loadScreen);
        }

        private void On_Option2_Select()
        {
            // Set Up Level Values
            Game.Instance.Difficulty = 1;
            Game.Instance.Lives = 2;

            // Play Sound
            Game.Instance.SoundGroup.PlaySound("menuClick");

            // Goto Next Screen
            GuiLoadScreen loadScreen = new GuiLoadScreen();
            GUICanvas.Instance.SetContentControl(loadScreen);
        }

        private void On_Option3_Select()
        {
            // Set Up Level Values
            Game.Instance.Difficulty = 2;
            Game.Instance.Lives = 2;

            // Play Sound
            Game.Instance.SoundGroup.PlaySound("menuClick");

            // Goto Next Screen
            GuiLoadScreen loadScreen = new GuiLoadScreen();
            GUICanvas.Instance.SetContentControl(loadScreen);
        }

        /// <summary>
        /// Bound to gamepad B and Back and to keyboard Escape; unlike the option handlers, it
        /// changes no game values.
        /// </summary>
        private void goBack()
        {
            // Play Sound
            Game.Instance.SoundGroup.PlaySound("menuClick");
            
            // Goto Next Screen
            GuiMainMenu mainMenu = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(mainMenu);
        }


        #endregion
    }
}
