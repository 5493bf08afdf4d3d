/*
 * Builds the main menu as a background bitmap with a column of buttons, where each button is a
 * plain image plus a highlighted copy at the same spot. The constructor fills two parallel arrays
 * with the highlighted images and their handlers, and `index` counts the slots used: four in trial
 * mode and five otherwise. Gamepad up and down hide the current highlight, move
 * `_currentSelection` with wrap-around, and show the new one. Releasing A runs the handler in the
 * same slot, which either swaps the canvas content to another screen or exits. The constructor
 * also sets up scores when needed, unloads the last scene, and binds input only after both arrays
 * are filled.
 */
#region Using Statements

using GarageGames.Torque.T2D;
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Sim;
using GarageGames.Torque.XNA;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.GamerServices;

#endregion 

namespace StarterGame2D
{
    //-----------------------------------------------------------------------------
    public class GuiMainMenu : GUIBitmap, IGUIScreen
    {
        //-----------------------------------------------------------------------------
        #region Class Variables

        GUIBitmap _playBut;
        GUIBitmap _scoreBut;
        GUIBitmap _optionBut;
        GUIBitmap _buyBut;
        GUIBitmap _exitBut;

        /// <summary>
        /// Signature shared by every menu handler, so `Select` can call any slot without knowing
        /// which button it is.
        /// </summary>
        public delegate void _action();

        /// <summary>
        /// Counts the buttons added so far. After the constructor it is both the number of filled
        /// slots and the modulus used for wrap-around.
        /// </summary>
        int index = 0;
        /// <summary>
        /// Must start at 0 because only the play highlight begins visible. The rule is that exactly
        /// one highlight is shown, the one at this slot.
        /// </summary>
        int _currentSelection = 0; //Start and the top
        /// <summary>
        /// Slot i here and in `_actionList` describe the same button. Both hold five entries, but
        /// slot 4 stays null outside trial mode and is never reached, since navigation wraps at
        /// `index`.
        /// </summary>
        GUIBitmap[] _list = new GUIBitmap[5];
        _action[] _actionList = new _action[5];

        //---------------------------------------------------------------------
        System.Collections.ArrayList _buttons = new System.Collections.ArrayList();
        //---------------------------------------------------------------------

        #endregion

        //---------------------------------------------------------------------

        /// <summary>
        /// Default Constructor
        /// </summary>
        public GuiMainMenu()
        {
            Name = "GuiMainMenu";   // Make it pretty in the editor

            GUIBitmapStyle style = new GUIBitmapStyle();
            Style = style;

            Bitmap = "data\\images\\gui\\MainMenuScreen";    // Just a fancy background

            // Buttons stack downward from this point. Each step of 82 against a height of 80
            // leaves a 2-pixel gap, giving Y values of 236, 318, 400, 482 and 564 when all five
            // buttons exist.
            Vector2 buttonPos = new Vector2(740, 236);
            Vector2 buttonSize = new Vector2(300, 80);
            int rowData = 82;
            GUIBitmapStyle norm = new GUIBitmapStyle();
            norm.SizeToBitmap = true;
            norm.PreserveAspectRatio = true;

            // The plain image stays visible at all times, and the highlighted copy is toggled on
            // the same position to show the selection.
            GUIBitmap demo = new GUIBitmap();
            demo.Style = norm;
            demo.Bitmap = "data\\images\\gui\\play";
            demo.Size = buttonSize;
            demo.Position = buttonPos;
            demo.Visible = true;
            demo.Folder = this; //Add to the mission group
            
            _playBut = new GUIBitmap();
            _playBut.Style = norm;
            _playBut.Bitmap = "data\\images\\gui\\play_hi";
            _playBut.Position = buttonPos;
            _playBut.Size = buttonSize;
            // This is the only highlight visible at start, matching `_currentSelection` = 0.
            _playBut.Visible = true;
            _playBut.Folder = this; //Add to the mission group
            _list[index] = _playBut;
            _actionList[index] = new _action(On_Option1_Select);
            // Moves the next button down one row. Every button except the last does this before
            // `index++`.
            buttonPos.Y = buttonPos.Y + rowData;
            index++;

            //Add the second button
            GUIBitmap demoTwo = new GUIBitmap();
            demoTwo.Style = norm;
            demoTwo.Bitmap = "data\\images\\gui\\scores";
            demoTwo.Size = buttonSize;
            demoTwo.Position = buttonPos;
            demoTwo.Visible = true;
            demoTwo.Folder = this; //Add to the mission group
            
            _scoreBut = new GUIBitmap();
            _scoreBut.Style = norm;
            _scoreBut.Bitmap = "data\\images\\gui\\scores_hi";
            _scoreBut.Size = buttonSize;
            _scoreBut.Position = buttonPos;
            // Stays hidden until navigation selects slot 1.
            _scoreBut.Visible = false;
            _scoreBut.Folder = this; //Add to the mission group
            _list[index] = _scoreBut;
            _actionList[index] = new _action(On_Option2_Select);
            buttonPos.Y = buttonPos.Y + rowData;
            index++;

            //Add the third button
            GUIBitmap demoThree = new GUIBitmap();
            demoThree.Style = norm;
            demoThree.Bitmap = "data\\images\\gui\\options";
            demoThree.Size = buttonSize;
            demoThree.Position = buttonPos;
            demoThree.Visible = true;
            demoThree.Folder = this; //Add to the mission group
            
            _optionBut = new GUIBitmap();
            _optionBut.Style = norm;
            _optionBut.Bitmap = "data\\images\\gui\\options_hi";
            _optionBut.Size = buttonSize;
            _optionBut.Position = buttonPos;
            _optionBut.Visible = false;
            _optionBut.Folder = this; //Add to the mission group
            _list[index] = _optionBut;
            _actionList[index] = new _action(On_Option3_Select);
            buttonPos.Y = buttonPos.Y + rowData;
            index++;

            //Add the forth button
            if (Guide.IsTrialMode)
            {
                // The buy button exists only in trial mode. Without it, quit moves up to Y 482 and
                // slot 3, and `index` ends at 4 instead of 5.
                GUIBitmap demoFour = new GUIBitmap();
                demoFour.Style = norm;
                demoFour.Bitmap = "data\\images\\gui\\buy";
                demoFour.Size = buttonSize;
                demoFour.Position = buttonPos;
                demoFour.Visible = true;
                demoFour.Folder = this; //Add to the mission group
                
                _buyBut = new GUIBitmap();
                _buyBut.Style = norm;
                _buyBut.Bitmap = "data\\images\\gui\\buy_hi";
                _buyBut.Size = buttonSize;
                _buyBut.Position = buttonPos;
                _buyBut.Visible = false;
                _buyBut.Folder = this; //Add to the mission group
                _list[index] = _buyBut;
                _actionList[index] = new _action(On_Option4_Select);
                buttonPos.Y = buttonPos.Y + rowData;
                index++;
            }

            //Add the fifth button
            GUIBitmap demoFive = new GUIBitmap();
            demoFive.Style = norm;
            demoFive.Bitmap = "data\\images\\gui\\quit";
            demoFive.Size = buttonSize;
            demoFive.Position = buttonPos;
            demoFive.Visible = true;
            demoFive.Folder = this; //Add to the mission group
            
            _exitBut = new GUIBitmap();
            _exitBut.Style = norm;
            _exitBut.Bitmap = "data\\images\\gui\\quit_hi";
            _exitBut.Size = buttonSize;
            _exitBut.Position = buttonPos;
            _exitBut.Visible = false;
            _exitBut.Folder = this; //Add to the mission group
            _list[index] = _exitBut;
            _actionList[index] = new _action(On_Option5_Select);
            // `index` now equals the number of buttons: 5 in trial mode, 4 otherwise. The last
            // button does not advance Y because nothing follows it.
            index++;
            
			// Set up Scores
			if(Game.Instance.PlayerScore == 0)  //ie. if the Game singleton is brand new.  Probably not needed, but easier than checking in the Game constructor.
			{
				Game.Instance.doTheScores();
			}

            // Clear Ammo and lives 
            Game.Instance.SceneLoader.UnloadLastScene();

            // Must run after both arrays are filled, because the bound move and select callbacks
            // index into them.
            SetupInputMap();
         }


        /// <summary>
        /// Has an empty body, so waking this screen does no work.
        /// </summary>
        public void OnMainScreenWake(GarageGames.Torque.GUI.GUIControl mainGUI)
        {
        }
        
        //Setup
        private void SetupInputMap()
        {
            // Looks up the pad by a device name built from the player's controller index, for
            // example "gamepad0" for index 0.
            int device = InputManager.Instance.FindDevice("gamepad" + Game.Instance.Player1ControllerIndex);
            
            //Move Up
            InputMap.BindCommand(device, (int)XGamePadDevice.GamePadObjects.LeftThumbDownButton, new InputMap.MakeDelegate(MoveUp), null); 
            InputMap.BindCommand(device, (int)XGamePadDevice.GamePadObjects.LeftThumbUpButton, new InputMap.MakeDelegate(MoveDown), null);

            //Move Up
            InputMap.BindCommand(device, (int)Buttons.DPadUp, new InputMap.MakeDelegate(MoveUp), null); 
            // The D-pad gives a second route to the same two navigation callbacks as the stick
            // bindings above.
            InputMap.BindCommand(device, (int)Buttons.DPadDown, new InputMap.MakeDelegate(MoveDown), null);

            //Select button
            InputMap.BindCommand(device, (int)XGamePadDevice.GamePadObjects.A, null, new InputMap.BreakDelegate(Select));

            //Bloody back button
            InputMap.BindCommand(device, (int)Buttons.Start, null, null); //For PC xbox controllers

            
        }

        /// <summary>
        /// Hides the old highlight before changing the slot, then shows the new one, so exactly one
        /// highlight stays visible.
        /// </summary>
        private void MoveDown()  
        { 
            Game.Instance.SoundGroup.PlaySound("menuClick");
            //change gui here
            _list[_currentSelection].Visible = false;
            // Increments first, then wraps. With 4 buttons and the selection at 3, it becomes 4 %
            // 4 = 0, back to play.
            _currentSelection = ++_currentSelection % index;
            _list[_currentSelection].Visible = true;
        }

        private void MoveUp()  
        { 
            Game.Instance.SoundGroup.PlaySound("menuClick");
            //change gui here
            _list[_currentSelection].Visible = false;
            // Wraps upward. From slot 0 it jumps to `index`-1, so quit (slot 3 or 4) is selected.
            _currentSelection = _currentSelection > 0 ? --_currentSelection : index-1;
            _list[_currentSelection].Visible = true;
        }

        /// <summary>
        /// Only defers to the base bitmap rendering and adds nothing of its own.
        /// </summary>
        public override void OnRender(Vector2 offset, GarageGames.Torque.MathUtil.RectangleF updateRect)
        {
            base.OnRender(offset, updateRect);
        }         

        /// <summary>
        /// Bound as a break delegate, so it fires when A is released rather than when it is
        /// pressed.
        /// </summary>
        private void Select()  
        { 
            //change gui here
            _actionList[_currentSelection].Invoke();
        }

        //---------------------------------------------------------------------
        // GUI element helper functions
        //---------------------------------------------------------------------
        

        private void On_Option1_Select()
        {
            //Rest the player score
            Game.Instance.PlayerScore = 0;
            // The score is zeroed before `newGame` so the new run starts from nothing.
            Game.Instance.newGame();  //Lets start a shiney new game!

            Game.Instance.SoundGroup.PlaySound("menuClick");
            //Send to new 3d level menu
            GuiLevelMenu gui = new GuiLevelMenu();
            // Replaces this menu as the canvas content. Returning to the menu requires building a
            // new `GuiMainMenu`, which rebuilds the buttons and rebinds input.
            GUICanvas.Instance.SetContentControl(gui);
        }

        private void On_Option2_Select()
        {
           Game.Instance.SoundGroup.PlaySound("menuClick");
           GuiHighScoresScreen gui = new GuiHighScoresScreen();
           GUICanvas.Instance.SetContentControl(gui);
        }

        /// <summary>
        /// Opens the options screen the same way as the other handlers.
        /// </summary>
        private void On_Option3_Select()
        {
           GuiOptionsScreen gui = new GuiOptionsScreen();
           GUICanvas.Instance.SetContentControl(gui);
        }

        /// <summary>
        /// Reached only in trial mode, since slot 3 holds this handler only when the buy button was
        /// created.
        /// </summary>
        private void On_Option4_Select()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            GuiBuyScreen gui = new GuiBuyScreen();
            GUICanvas.Instance.SetContentControl(gui);
        }

        private void On_Option5_Select()
        {   
            // In trial mode the quit button leads to the buy screen, and `return` keeps the
            // program from exiting.
            if (Guide.IsTrialMode)
            {   
                //Special case for the exit button on the trial
                Game.Instance.SoundGroup.PlaySound("menuClick");
                GuiBuyScreen gui = new GuiBuyScreen();
                GUICanvas.Instance.SetContentControl(gui);
                return;
            }

            Game.Instance.SoundGroup.PlaySound("menuClick");
            // Exit is reached only outside trial mode, after the click sound is started.
            TorqueEngineComponent.Instance.Exit();
        }

    }
} // Namespace
