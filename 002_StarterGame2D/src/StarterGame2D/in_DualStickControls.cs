using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.XNA;
using GarageGames.Torque.GUI;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Util;
using GarageGames.Torque.Platform;

namespace StarterGame2D
{
    /// <summary>
    /// Simple component for controlling a 2d game.
    /// </summary>
    [TorqueXmlSchemaType]
    public class in_DualStickControls : TorqueComponent, ITickObject
    {
        #region Public Properties
        /// <summary>
        /// The scene object for the player.
        /// </summary>
        public T2DSceneObject SceneObject
        {
            get
            {
                return Owner as T2DSceneObject;
            }
        }

        /// <summary>
        /// The scene object for the players Gun.
        /// </summary>
        public T2DSceneObject PlayerGun
        {
            get
            {
                return _playerGun;
            }

            set
            {
                _playerGun = value;
            }
        }

        #endregion


        #region Public Schema Properties
        /// <summary>
        /// The key that controls the ship forward thrust.
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "W")]
        public Keys Forward
        {
            get
            {
                return _kbControlForward;
            }

            set
            {
                _kbControlForward = value;
            }
        }

        /// <summary>
        /// The key that controls the ship to rotate left.
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "A")]
        public Keys Left
        {
            get
            {
                return _kbControlLeft;
            }

            set
            {
                _kbControlLeft = value;
            }
        }

        /// <summary>
        /// The key that controls reverse thrust.
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "S")]
        public Keys Back
        {
            get
            {
                return _kbControlBack;
            }

            set
            {
                _kbControlBack = value;
            }
        }

        /// <summary>
        /// The key that controls the ship to rotate right.
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "D")]
        public Keys Right
        {
            get
            {
                return _kbControlRight;
            }

            set
            {
                _kbControlRight = value;
            }
        }

        /// <summary>
        /// How much acceleration does this ship have?
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "20")]
        public float Acceleration
        {
            get
            {
                return _acceleration;
            }

            set
            {
                _acceleration = value;
            }
        }

        /// <summary>
        /// Does the camera stick with the aircraft
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "false")]
        public bool AttachCamera
        {
            get
            {
                return _attachCamera;
            }

            set
            {
                _attachCamera = value;
            }
        }

        /// <summary>
        /// controller vibration stuff
        /// </summary>
        public float Rumble 
        { 
            get
            {
                return _padRumble;
            }
            set
            {
                _padRumble = value;
            }
        }

        #endregion

        #region ITickObject

        /// <summary>
        /// Called every tick to process input and update the player's position.
        /// </summary>
        /// <param name="move">The move to process.</param>
        /// <param name="dt">The time delta that we care about.</param>
        public virtual void ProcessTick(Move move, float dt)
        {

            //VIBRATION HANDLING
            if (_padRumble > 0)
            {
                // The left motor runs at the full rumble strength and the right motor at half of
                // it.
                InputManager.Instance.SetVibration(Game.Instance.Player1ControllerIndex, _padRumble, _padRumble/2);
                // Fades by 0.04 each tick and stops at 0. A rumble of 1 lasts 25 ticks, and once
                // it reaches 0 the pad is stopped and not set again until Rumble is raised.
                _padRumble = MathHelper.Max(_padRumble - 0.04f, 0);
                if (_padRumble == 0)
                    InputManager.Instance.SetVibration(Game.Instance.Player1ControllerIndex, 0, 0);
            }

            // Movement and firing only happen while the ship is visible; at other times the gun is
            // forced off.
            if (_sceneObject.Visible)
            {
                if(_attachCamera)
                {
                    _mainCamera.SetPosition(_sceneObject.Position, true);
                }

                //Do the facing
                if (move.Sticks[0].X > 0.05 ||
                    move.Sticks[0].Y > 0.05 ||
                    move.Sticks[0].X < -0.05 ||
                    move.Sticks[0].Y < -0.05)
                {
                    _sceneObject.Rotation = T2DVectorUtil.AngleFromInput(new Vector2(move.Sticks[0].X, move.Sticks[0].Y));
                    // Y is negated because stick up is positive while screen Y grows downward. The
                    // stick at full (1,0) with Acceleration 20 gives a velocity of (20,0).
                    _sceneObject.Physics.Velocity = new Vector2(move.Sticks[0].X, -move.Sticks[0].Y) * _acceleration;
                    // Clamps the ship back inside the world after the velocity is set.
                    GameJunkCompnent.KeepInWorldLimits(ref _sceneObject); //redundant - but keeps ship on screen
                }
                else
                    _sceneObject.Physics.Velocity = new Vector2(0f, 0f); //Stop when didn't press anything


                //Point the gun
                if (move.Sticks[1].X > 0.05f ||
                    move.Sticks[1].Y > 0.05f ||
                    move.Sticks[1].X < -0.05f ||
                    move.Sticks[1].Y < -0.05f)
                {
                    // The aimer does not follow the ship's rotation, so the right stick alone sets
                    // which way it faces.
                    _aimer.Rotation = T2DVectorUtil.AngleFromInput(new Vector2(move.Sticks[1].X, move.Sticks[1].Y));
                    // Firing is tied to the right stick being pushed past the dead zone; no button
                    // fires.
                    _weapon.Enabled = true;
                }
                else
                    _weapon.Enabled = false;
                

            }
            else
            {
                //Always turn off guns as they are a mounted object - so this keeps aim point while moving.
                _weapon.Enabled = false;
            }
                       
        }

        /// <summary>
        /// Overridden interpolate tick from ITickObject. Does nothing.
        /// </summary>
        public virtual void InterpolateTick(float k)
        {
        }
        #endregion

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            // Assumes obj is an in_DualStickControls; a different type makes asc null and the next
            // line throws.
            in_DualStickControls asc = obj as in_DualStickControls;
            asc.PlayerGun = PlayerGun;
            asc.Forward = Forward;
            asc.Left = Left;
            asc.Back = Back;
            asc.Right = Right;
            asc.Acceleration = Acceleration;
            asc.AttachCamera = AttachCamera;
            asc.Rumble = Rumble;
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            // Fails registration unless the owner is a T2DSceneObject, since ProcessTick relies on
            // _sceneObject.
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
            {
                return false;
            }

            _sceneObject = owner as T2DSceneObject;
            // Requires an object registered under the name "Camera"; if there is none, the next
            // line throws.
            _mainCamera = TorqueObjectDatabase.Instance.FindObject<T2DSceneCamera>("Camera");
            
            _mainCamera.FarDistance = 10000; //Extra long rages as we are moving the camera

           // Create the gun
            _aimer = (T2DSceneObject)_playerGun.Clone();
            TorqueObjectDatabase.Instance.Register(_aimer);
            _aimer.Mount(_sceneObject, "gunmount", true); //attach
            // The gun is free of the ship's rotation but still rides on its position through the
            // mount.
            _aimer.TrackMountRotation = false;
            // The gun hides and shows together with the ship.
            _aimer.InheritMountVisibility = true;
            
            if (_aimer != null)
            {
                // _weapon is only looked up here; the owner's gun template needs a
                // player_TimerShoots component, or ProcessTick will fail.
                _weapon = _aimer.Components.FindComponent<player_TimerShoots>();
            }            

            //INPUT - map a player to this object.
            _player = Game.Instance.Player1ControllerIndex;
            PlayerManager.Instance.GetPlayer(_player).ControlObject = SceneObject;

            InputMap playerInputMap = new InputMap();
            int deviceId = InputManager.Instance.FindDevice("gamepad"+_player);
            int keyboardId = InputManager.Instance.FindDevice("keyboard");

            // The keyboard's movement keys steer like the left stick. Without a pad, the new map
            // still replaces any earlier bindings for this player.
            if (keyboardId >= 0)
            {
                playerInputMap.BindMove(keyboardId, (int)_kbControlForward, MoveMapTypes.StickDigitalUp, 0);
                playerInputMap.BindMove(keyboardId, (int)_kbControlBack, MoveMapTypes.StickDigitalDown, 0);
                playerInputMap.BindMove(keyboardId, (int)_kbControlRight, MoveMapTypes.StickDigitalRight, 0);
                playerInputMap.BindMove(keyboardId, (int)_kbControlLeft, MoveMapTypes.StickDigitalLeft, 0);
            }
            if (deviceId >= 0)
            {
                //Forward / Backward - use think stick for some reason.
                playerInputMap.BindMove(deviceId, (int)Buttons.LeftThumbstickUp, MoveMapTypes.StickDigitalUp, 0);
                playerInputMap.BindMove(deviceId, (int)Buttons.LeftThumbstickDown, MoveMapTypes.StickDigitalDown, 0);
                playerInputMap.BindMove(deviceId, (int)Buttons.LeftThumbstickRight, MoveMapTypes.StickDigitalRight, 0);
                playerInputMap.BindMove(deviceId, (int)Buttons.LeftThumbstickLeft, MoveMapTypes.StickDigitalLeft, 0);

                //Aiming stuff - use the right thumb stick
                playerInputMap.BindMove(deviceId, (int)Buttons.RightThumbstickUp, MoveMapTypes.StickDigitalUp, 1);
                playerInputMap.BindMove(deviceId, (int)Buttons.RightThumbstickDown, MoveMapTypes.StickDigitalDown, 1);
                playerInputMap.BindMove(deviceId, (int)Buttons.RightThumbstickRight, MoveMapTypes.StickDigitalRight, 1);
                playerInputMap.BindMove(deviceId, (int)Buttons.RightThumbstickLeft, MoveMapTypes.StickDigitalLeft, 1);
                
                playerInputMap.BindCommand(deviceId, (int)Buttons.Start, _pauseMenu, null); //Pause button
                
                // These buttons are bound with no handlers, so shoulder, fire and bomb do nothing
                // here; shooting is driven by the right stick.
                playerInputMap.BindCommand(deviceId, (int)Buttons.RightShoulder, null, null);
                playerInputMap.BindCommand(deviceId, (int)XGamePadDevice.GamePadObjects.A, null, null);

                playerInputMap.BindCommand(deviceId, (int)Buttons.B, null, null);//bomb button

            }

            
            PlayerManager.Instance.GetPlayer(_player).InputMap = playerInputMap;

            // Registers per-tick updates; without it ProcessTick never runs.
            ProcessList.Instance.AddTickCallback(Owner, this);

            return true;
        }

        protected override void _OnUnregister()
        {
            base._OnUnregister();
            // Stops the pad so rumble doesn't keep going after the ship is removed.
            InputManager.Instance.SetVibration(Game.Instance.Player1ControllerIndex, 0, 0);
        }

        protected override void _RegisterInterfaces(TorqueObject owner)
        {
            base._RegisterInterfaces(owner);
        }

        //--------------------------------------------------------------

        private void _doneHere()
        {
            GuiMainMenu gui = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(gui);
        }

        private void _doTest()
        {
        }

        private void _noTest()
        {
        }

        //Pause menu functions
        private void _pauseMenu() 
        {
            GuiPauseScreen gui = new GuiPauseScreen();
            // Pushed as a dialog over the game so the level stays underneath, rather than being
            // replaced as a content control.
            GUICanvas.Instance.PushDialogControl(gui, 0);        
        }

        #region Public Fields
        #endregion

        #region Protected Fields
        #endregion

        #region Private Fields

        //Scene Objects
        T2DSceneObject _sceneObject;

        //Input
        int _player;

        //Keyboard info.
        private Keys _kbControlForward;
        private Keys _kbControlLeft;
        private Keys _kbControlBack;
        private Keys _kbControlRight;

        //Aircraft stats.
        private float _acceleration;

        //Camera
        T2DSceneCamera _mainCamera;

        //aiming
        T2DSceneObject _aimer;
        T2DSceneObject _playerGun;
        player_TimerShoots _weapon;

        //Camera stay viewable
        private bool _attachCamera;

        //Controller rumbling
        private float _padRumble;

        #endregion
    }
}
