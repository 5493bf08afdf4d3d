using System;
using System.Collections.Generic;
using System.IO;
using GarageGames.Torque.GameUtil;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Sim;
using GarageGames.Torque.XNA;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Storage;
using StarterGame2D;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace StarterGame2D.Tests
{
    /// <summary>Starts the program through Game.Main and steps its frames by hand; the pad is gamepad 0.</summary>
    public sealed class GameDriver
    {
        public readonly List<string> Shown = new List<string>();

        public GameDriver(bool trial = true)
        {
            Guide.SimulateTrialMode = trial;
            StorageDevice.RootFolder = Path.Combine(Path.GetTempPath(), "StarterGame2D.Tests", Guid.NewGuid().ToString("N"));
            TorqueGame.ManualStepping = true;
            Game.Main();
            GUICanvas.Instance.Renderer.Output = new LineWriter(Shown);
        }

        public TorqueEngineComponent Engine
        {
            get { return Game.Instance.Engine; }
        }

        public GUIControl Screen
        {
            get { return GUICanvas.Instance.ContentControl; }
        }

        public void Seconds(double seconds)
        {
            for (int i = 0; i < seconds * 60; i++)
                Engine.Step();
        }

        /// <summary>A press and release of a pad control, a frame each.</summary>
        public void Tap(XGamePadDevice.GamePadObjects control)
        {
            InputManager.Instance.GamePad(0).Press(control);
            Engine.Step();
            InputManager.Instance.GamePad(0).Release(control);
            Engine.Step();
        }

        /// <summary>Through both splashes and the start screen.</summary>
        public GameDriver ToMainMenu()
        {
            Seconds(8.2);
            Tap(XGamePadDevice.GamePadObjects.Start);
            return this;
        }

        sealed class LineWriter : StringWriter
        {
            readonly List<string> _lines;

            public LineWriter(List<string> lines)
            {
                _lines = lines;
            }

            public override void WriteLine(string value)
            {
                _lines.Add(value);
            }
        }
    }
}
