// Stand-in for the Torque X engine's input (GarageGames.Torque.Sim): devices, input maps and the
// map stack, and the terminal that drives the keyboard and gamepad 0 when the game runs headless.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Threading;
using GarageGames.Torque.GUI;
using Microsoft.Xna.Framework.Input;

namespace GarageGames.Torque.Sim
{
    public enum MoveMapTypes
    {
        StickDigitalUp,
        StickDigitalDown,
        StickDigitalRight,
        StickDigitalLeft,
    }

    public class InputMap
    {
        public delegate void MakeDelegate();
        public delegate void BreakDelegate();

        class Binding
        {
            public MakeDelegate Make;
            public BreakDelegate Break;
            public bool IsMove;
            public MoveMapTypes MoveType;
            public int Stick;
        }

        readonly Dictionary<long, Binding> _bindings = new Dictionary<long, Binding>();

        /// <summary>The player whose map this is, if any: BindMove bindings fill that player's move.</summary>
        internal Player Player { get; set; }

        static long Key(int device, int objectId)
        {
            return ((long)device << 32) | (uint)objectId;
        }

        /// <summary>onMake runs on press, onBreak on release; a later binding of the same object replaces an earlier one.</summary>
        public void BindCommand(int device, int objectId, MakeDelegate onMake, BreakDelegate onBreak)
        {
            _bindings[Key(device, objectId)] = new Binding { Make = onMake, Break = onBreak };
        }

        public void BindMove(int device, int objectId, MoveMapTypes type, int stickIndex)
        {
            _bindings[Key(device, objectId)] = new Binding { IsMove = true, MoveType = type, Stick = stickIndex };
        }

        /// <summary>Runs the binding for that object, if any; value is how far the control is pushed (0 on release).</summary>
        internal void Process(int device, int objectId, bool make, float value)
        {
            Binding binding;
            if (!_bindings.TryGetValue(Key(device, objectId), out binding))
                return;
            if (binding.IsMove)
            {
                if (Player == null)
                    return;
                if (binding.MoveType == MoveMapTypes.StickDigitalRight || binding.MoveType == MoveMapTypes.StickDigitalLeft)
                    Player.Move.Sticks[binding.Stick].X = binding.MoveType == MoveMapTypes.StickDigitalRight ? value : -value;
                else
                    Player.Move.Sticks[binding.Stick].Y = binding.MoveType == MoveMapTypes.StickDigitalUp ? value : -value;
            }
            else if (make && binding.Make != null)
                binding.Make();
            else if (!make && binding.Break != null)
                binding.Break();
        }
    }

    public class InputManager
    {
        readonly List<InputDevice> _devices = new List<InputDevice>();
        readonly List<InputMap> _stack = new List<InputMap>();

        public static InputManager Instance { get; internal set; }

        /// <summary>Devices 0-3 are "gamepad0".."gamepad3" (a device id equals the controller index), 4 is "keyboard".</summary>
        public InputManager()
        {
            for (int i = 0; i < 4; i++)
                _devices.Add(new XGamePadDevice(this, i));
            _devices.Add(new KeyboardDevice(this, 4));
        }

        public int FindDevice(string name)
        {
            return _devices.FindIndex(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        public XGamePadDevice GamePad(int index)
        {
            return (XGamePadDevice)_devices[index];
        }

        public KeyboardDevice Keyboard
        {
            get { return (KeyboardDevice)_devices[4]; }
        }

        public void SetVibration(int player, float left, float right)
        {
            GamePad(player).LeftMotor = left;
            GamePad(player).RightMotor = right;
        }

        public void PushInputMap(InputMap map)
        {
            _stack.Remove(map);
            _stack.Add(map);
        }

        public void PopInputMap(InputMap map)
        {
            _stack.Remove(map);
        }

        /// <summary>
        /// The last pushed map shadows all below it; with none pushed, the canvas content control's map is live.
        /// A player's map goes quiet once the object the player controls is unregistered, as when its scene is unloaded.
        /// </summary>
        public InputMap ActiveMap
        {
            get
            {
                InputMap top = _stack.FindLast(m => m.Player == null || m.Player.ControlObject == null || m.Player.ControlObject.IsRegistered);
                if (top != null)
                    return top;
                GUIControl content = GUICanvas.Instance == null ? null : GUICanvas.Instance.ContentControl;
                return content == null ? null : content.InputMap;
            }
        }

        internal void Dispatch(int device, int[] objectIds, bool make, float value)
        {
            InputMap map = ActiveMap;
            if (map == null)
                return;
            foreach (int id in objectIds)
                map.Process(device, id, make, value);
        }
    }

    public abstract class InputDevice
    {
        readonly HashSet<int> _down = new HashSet<int>();

        protected InputDevice(InputManager manager, int id, string name)
        {
            Manager = manager;
            Id = id;
            Name = name;
        }

        protected InputManager Manager { get; }
        public int Id { get; }
        public string Name { get; }

        protected bool IsDown(int control)
        {
            return _down.Contains(control);
        }

        /// <summary>A press is reported once until released; each report carries every object id the control has.</summary>
        protected void Report(int control, int[] objectIds, bool make)
        {
            if (make ? !_down.Add(control) : !_down.Remove(control))
                return;
            Manager.Dispatch(Id, objectIds, make, make ? 1f : 0f);
        }
    }

    public class KeyboardDevice : InputDevice
    {
        internal KeyboardDevice(InputManager manager, int id) : base(manager, id, "keyboard")
        {
        }

        public void Press(Keys key)
        {
            Report((int)key, new[] { (int)key }, true);
        }

        public void Release(Keys key)
        {
            Report((int)key, new[] { (int)key }, false);
        }

        public bool IsKeyDown(Keys key)
        {
            return IsDown((int)key);
        }
    }

    public class XGamePadDevice : InputDevice
    {
        /// <summary>
        /// The pad's controls in this engine's own numbering (A = 1024, Start = 32); the rest follow A
        /// and clash with no XNA Buttons value.
        /// </summary>
        public enum GamePadObjects
        {
            Start = 32,
            A = 1024, B, X, Y, Back, LeftShoulder, RightShoulder, LeftTrigger, RightTrigger,
            Up, Down, Left, Right,
            LeftThumbUpButton, LeftThumbDownButton, LeftThumbLeftButton, LeftThumbRightButton,
            RightThumbUpButton, RightThumbDownButton, RightThumbLeftButton, RightThumbRightButton,
        }

        /// <summary>
        /// The XNA Buttons value of each control. Back has none: XNA's Back (32) is this engine's
        /// Start, and the game never binds Buttons.Back.
        /// </summary>
        static readonly Dictionary<GamePadObjects, Buttons> XnaButtons = new Dictionary<GamePadObjects, Buttons>
        {
            { GamePadObjects.Start, Buttons.Start }, { GamePadObjects.A, Buttons.A }, { GamePadObjects.B, Buttons.B },
            { GamePadObjects.X, Buttons.X }, { GamePadObjects.Y, Buttons.Y },
            { GamePadObjects.LeftShoulder, Buttons.LeftShoulder }, { GamePadObjects.RightShoulder, Buttons.RightShoulder },
            { GamePadObjects.LeftTrigger, Buttons.LeftTrigger }, { GamePadObjects.RightTrigger, Buttons.RightTrigger },
            { GamePadObjects.Up, Buttons.DPadUp }, { GamePadObjects.Down, Buttons.DPadDown },
            { GamePadObjects.Left, Buttons.DPadLeft }, { GamePadObjects.Right, Buttons.DPadRight },
            { GamePadObjects.LeftThumbUpButton, Buttons.LeftThumbstickUp }, { GamePadObjects.LeftThumbDownButton, Buttons.LeftThumbstickDown },
            { GamePadObjects.LeftThumbLeftButton, Buttons.LeftThumbstickLeft }, { GamePadObjects.LeftThumbRightButton, Buttons.LeftThumbstickRight },
            { GamePadObjects.RightThumbUpButton, Buttons.RightThumbstickUp }, { GamePadObjects.RightThumbDownButton, Buttons.RightThumbstickDown },
            { GamePadObjects.RightThumbLeftButton, Buttons.RightThumbstickLeft }, { GamePadObjects.RightThumbRightButton, Buttons.RightThumbstickRight },
        };

        internal XGamePadDevice(InputManager manager, int id) : base(manager, id, "gamepad" + id)
        {
        }

        public float LeftMotor { get; internal set; }
        public float RightMotor { get; internal set; }

        /// <summary>
        /// Every id the game may bind for the control: this engine's number and the XNA Buttons value.
        /// </summary>
        public static int[] ObjectIds(GamePadObjects control)
        {
            Buttons button;
            return XnaButtons.TryGetValue(control, out button) ? new[] { (int)control, (int)button } : new[] { (int)control };
        }

        public void Press(GamePadObjects control)
        {
            Report((int)control, ObjectIds(control), true);
        }

        public void Release(GamePadObjects control)
        {
            Report((int)control, ObjectIds(control), false);
        }

        public bool IsButtonDown(GamePadObjects control)
        {
            return IsDown((int)control);
        }
    }

    /// <summary>
    /// Keys typed in the terminal: the pad keys in PadKeys press that control of gamepad 0, every
    /// other key presses itself on the keyboard. A terminal reports no release, so each press is
    /// released HoldFrames frames after the last repeat of its key.
    /// </summary>
    public class TerminalInput
    {
        public const int HoldFrames = 6;

        public static readonly Dictionary<ConsoleKey, XGamePadDevice.GamePadObjects> PadKeys = new Dictionary<ConsoleKey, XGamePadDevice.GamePadObjects>
        {
            { ConsoleKey.UpArrow, XGamePadDevice.GamePadObjects.Up }, { ConsoleKey.DownArrow, XGamePadDevice.GamePadObjects.Down },
            { ConsoleKey.LeftArrow, XGamePadDevice.GamePadObjects.Left }, { ConsoleKey.RightArrow, XGamePadDevice.GamePadObjects.Right },
            { ConsoleKey.I, XGamePadDevice.GamePadObjects.LeftThumbUpButton }, { ConsoleKey.K, XGamePadDevice.GamePadObjects.LeftThumbDownButton },
            { ConsoleKey.J, XGamePadDevice.GamePadObjects.LeftThumbLeftButton }, { ConsoleKey.L, XGamePadDevice.GamePadObjects.LeftThumbRightButton },
            { ConsoleKey.T, XGamePadDevice.GamePadObjects.RightThumbUpButton }, { ConsoleKey.G, XGamePadDevice.GamePadObjects.RightThumbDownButton },
            { ConsoleKey.F, XGamePadDevice.GamePadObjects.RightThumbLeftButton }, { ConsoleKey.H, XGamePadDevice.GamePadObjects.RightThumbRightButton },
            { ConsoleKey.Spacebar, XGamePadDevice.GamePadObjects.A }, { ConsoleKey.B, XGamePadDevice.GamePadObjects.B },
            { ConsoleKey.X, XGamePadDevice.GamePadObjects.X }, { ConsoleKey.Y, XGamePadDevice.GamePadObjects.Y },
            { ConsoleKey.P, XGamePadDevice.GamePadObjects.Start }, { ConsoleKey.Backspace, XGamePadDevice.GamePadObjects.Back },
            { ConsoleKey.Q, XGamePadDevice.GamePadObjects.LeftShoulder }, { ConsoleKey.E, XGamePadDevice.GamePadObjects.RightShoulder },
            { ConsoleKey.Z, XGamePadDevice.GamePadObjects.LeftTrigger }, { ConsoleKey.C, XGamePadDevice.GamePadObjects.RightTrigger },
        };

        readonly InputManager _input;
        readonly Dictionary<ConsoleKey, int> _held = new Dictionary<ConsoleKey, int>();
        readonly ConcurrentQueue<ConsoleKey> _piped = new ConcurrentQueue<ConsoleKey>();
        readonly bool _interactive;

        public TerminalInput(InputManager input)
        {
            _input = input;
            _interactive = !Console.IsInputRedirected;
            if (!_interactive)
                new Thread(ReadPiped) { IsBackground = true }.Start();
        }

        /// <summary>With stdin not a terminal, its characters are read as keys until it ends.</summary>
        void ReadPiped()
        {
            try
            {
                int c;
                while ((c = Console.In.Read()) >= 0)
                {
                    ConsoleKey key = KeyOf((char)c);
                    if (key != 0)
                        _piped.Enqueue(key);
                }
            }
            catch (Exception)
            {
            }
        }

        static ConsoleKey KeyOf(char c)
        {
            char u = char.ToUpperInvariant(c);
            if ((u >= 'A' && u <= 'Z') || (u >= '0' && u <= '9'))
                return (ConsoleKey)u;
            switch (c)
            {
                case ' ': return ConsoleKey.Spacebar;
                case '\r':
                case '\n': return ConsoleKey.Enter;
                case '\x1b': return ConsoleKey.Escape;
                case '\b':
                case '\x7f': return ConsoleKey.Backspace;
                case '\t': return ConsoleKey.Tab;
            }
            return 0;
        }

        /// <summary>Called once a frame: releases keys held long enough, then presses the keys typed since.</summary>
        public void Poll()
        {
            foreach (ConsoleKey key in new List<ConsoleKey>(_held.Keys))
                if (--_held[key] <= 0)
                {
                    _held.Remove(key);
                    Send(key, false);
                }
            ConsoleKey typed;
            while (_interactive ? TryReadKey(out typed) : _piped.TryDequeue(out typed))
            {
                if (!_held.ContainsKey(typed))
                    Send(typed, true);
                _held[typed] = HoldFrames;
            }
        }

        static bool TryReadKey(out ConsoleKey key)
        {
            key = 0;
            try
            {
                if (!Console.KeyAvailable)
                    return false;
                key = Console.ReadKey(true).Key;
                return true;
            }
            catch (InvalidOperationException)
            {
                return false;
            }
        }

        void Send(ConsoleKey key, bool make)
        {
            XGamePadDevice.GamePadObjects control;
            if (PadKeys.TryGetValue(key, out control))
            {
                if (make)
                    _input.GamePad(0).Press(control);
                else
                    _input.GamePad(0).Release(control);
            }
            else if (make)
                _input.Keyboard.Press((Keys)(int)key);
            else
                _input.Keyboard.Release((Keys)(int)key);
        }
    }
}
