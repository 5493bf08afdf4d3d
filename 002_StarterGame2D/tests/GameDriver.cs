using System;
using System.Collections.Generic;
using System.IO;
using GarageGames.Torque.Core;
using GarageGames.Torque.GameUtil;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Sim;
using GarageGames.Torque.Util;
using GarageGames.Torque.T2D;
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

        /// <summary>A fresh program; storage is a new folder unless an earlier run's is handed in.</summary>
        public GameDriver(bool trial = true, string storage = null)
        {
            Guide.SimulateTrialMode = trial;
            Storage = StorageDevice.RootFolder = storage ?? Path.Combine(Path.GetTempPath(), "StarterGame2D.Tests", Guid.NewGuid().ToString("N"));
            Game.HighScores = null;
            TorqueGame.ManualStepping = true;
            TorqueUtil.Random = new Random(7);
            Game.Main();
            GUICanvas.Instance.Renderer.Output = new LineWriter(Shown);
        }

        public string Storage { get; }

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

        public void Hold(XGamePadDevice.GamePadObjects control, double seconds)
        {
            InputManager.Instance.GamePad(0).Press(control);
            Seconds(seconds);
            InputManager.Instance.GamePad(0).Release(control);
        }

        /// <summary>A new game at that difficulty, then the level loaded as the load screens load it, under the play screen.</summary>
        public GameDriver Level(string path, Action build, int difficulty = 1, int planetsDone = 0)
        {
            Game.Instance.newGame();
            Game.Instance.Difficulty = difficulty;
            Game.Instance.PlanetDone = planetsDone;
            Game.Instance.Lives = 2;
            Game.Instance.SceneLoader.Builders[path] = build;
            Game.Instance.SceneLoader.Load(path);
            GUICanvas.Instance.SetContentControl(new GuiPlay());
            return this;
        }

        /// <summary>A press and release of a keyboard key, a frame each.</summary>
        public void Tap(Microsoft.Xna.Framework.Input.Keys key)
        {
            InputManager.Instance.Keyboard.Press(key);
            Engine.Step();
            InputManager.Instance.Keyboard.Release(key);
            Engine.Step();
        }

        /// <summary>The space map with its spawner off, so that only what a test places is about.</summary>
        public static GameDriver QuietSpace(int difficulty = 1)
        {
            GameDriver game = new GameDriver().Level(Scene.SpaceMapPath, Scene.SpaceMap, difficulty);
            Scene.Find<ai_SpawnSpace>("nme_spawn").Enable = false;
            return game;
        }

        /// <summary>A live clone of a template at a place, as the game's spawners make them.</summary>
        public static T2DSceneObject Spawn(string template, float x, float y)
        {
            return Scene.Register(((T2DSceneObject)Scene.Find(template).Clone()).At(x, y));
        }

        public static List<T2DSceneObject> Live(Func<T2DSceneObject, bool> which)
        {
            return TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>().FindAll(o => which(o));
        }

        public string LastSound
        {
            get { return Game.Instance.SoundGroup.LastCue; }
        }

        /// <summary>Through both splashes and the start screen.</summary>
        public GameDriver ToMainMenu()
        {
            Seconds(8.2);
            Tap(XGamePadDevice.GamePadObjects.Start);
            return this;
        }

        /// <summary>Random numbers told in advance: each whole number asked for is the next of the ints, round and round; each fraction is Fraction.</summary>
        public sealed class Rolls : Random
        {
            readonly Queue<int> _ints;

            public Rolls(params int[] ints)
            {
                _ints = new Queue<int>(ints);
            }

            public double Fraction { get; set; } = 0.5;

            public override int Next(int maxValue)
            {
                _ints.Enqueue(_ints.Peek());
                return _ints.Dequeue();
            }

            public override int Next(int minValue, int maxValue)
            {
                return Next(maxValue);
            }

            public override double NextDouble()
            {
                return Fraction;
            }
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
