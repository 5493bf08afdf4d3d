// Stand-in for the Torque X engine's game and engine component (GarageGames.Torque.GameUtil,
// GarageGames.Torque.XNA), its scene loader and its sound groups. It runs
// a game headless in a terminal at a fixed step; MonoGame's Game is not used, since it opens a
// window, so TorqueGame carries its own components and loop.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.XNA;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;

namespace GarageGames.Torque.GameUtil
{
    public class TorqueGame
    {
        /// <summary>
        /// For tests: Run returns after BeginRun instead of looping, and the test steps frames
        /// itself with Engine.Step.
        /// </summary>
        public static bool ManualStepping { get; set; }

        public TorqueGame()
        {
            Engine = new TorqueEngineComponent();
            Components.Add(Engine);
        }

        public GameComponentCollection Components { get; } = new GameComponentCollection();
        public TorqueEngineComponent Engine { get; }
        public SceneLoader SceneLoader { get; } = new SceneLoader();

        /// <summary>Initializes the components, calls BeginRun, then steps frames until Exit.</summary>
        public void Run()
        {
            foreach (IGameComponent component in Components)
                component.Initialize();
            BeginRun();
            if (!ManualStepping)
                Engine.RunLoop();
        }

        protected virtual void BeginRun()
        {
        }
    }

    /// <summary>
    /// Scenes (.txscene) are not written: a load runs the builder given for that path, if any,
    /// which names templates and registers objects as the scene file would. What is named or
    /// registered from then on belongs to the scene, and unloading it unregisters all of that.
    /// </summary>
    public class SceneLoader
    {
        readonly List<TorqueSceneData> _loaded = new List<TorqueSceneData>();

        public IReadOnlyList<TorqueSceneData> LoadedScenes
        {
            get { return _loaded; }
        }

        /// <summary>What each scene path holds, built in code.</summary>
        public Dictionary<string, Action> Builders { get; } = new Dictionary<string, Action>();

        public TorqueSceneData Load(string path)
        {
            TorqueSceneData scene = new TorqueSceneData(path);
            _loaded.Add(scene);
            TorqueObjectDatabase.Instance.CurrentScene = scene;
            Action build;
            if (Builders.TryGetValue(path, out build))
                build();
            return scene;
        }

        public void UnloadLastScene()
        {
            if (_loaded.Count == 0)
                return;
            TorqueSceneData scene = _loaded[_loaded.Count - 1];
            _loaded.RemoveAt(_loaded.Count - 1);
            TorqueObjectDatabase.Instance.Unload(scene);
            TorqueObjectDatabase.Instance.CurrentScene = _loaded.Count > 0 ? _loaded[_loaded.Count - 1] : null;
        }
    }
}

namespace GarageGames.Torque.XNA
{
    public class TorqueEngineComponent : IGameComponent
    {
        /// <summary>One frame of the fixed-step loop.</summary>
        public static readonly TimeSpan FrameTime = TimeSpan.FromTicks(TimeSpan.TicksPerSecond / 60);

        /// <summary>The XACT settings file SFXDevice reads, relative to the program's folder.</summary>
        public static string SFXSettingsFile { get; set; } = "data/sfx/Sounds.xgs";

        AudioEngine _sfxDevice;

        /// <summary>A new engine shuts the last one's objects down and makes fresh engine singletons: database, process list, input, players, canvas.</summary>
        public TorqueEngineComponent()
        {
            if (TorqueObjectDatabase.Instance != null)
                TorqueObjectDatabase.Instance.UnregisterAll();
            Instance = this;
            TorqueObjectDatabase.Instance = new TorqueObjectDatabase();
            ProcessList.Instance = new ProcessList();
            InputManager.Instance = new InputManager();
            PlayerManager.Instance = new PlayerManager();
            GUICanvas.Instance = new GUICanvas();
        }

        public static TorqueEngineComponent Instance { get; private set; }

        /// <summary>MonoGame's XACT audio engine over SFXSettingsFile, made on first use.</summary>
        public AudioEngine SFXDevice
        {
            get { return _sfxDevice ?? (_sfxDevice = new AudioEngine(SFXSettingsFile)); }
        }

        /// <summary>0 stops game time (ticks and the schedule), 1 runs it.</summary>
        public float GameTimeScale { get; set; } = 1f;

        public EventSchedule GameTimeSchedule { get; } = new EventSchedule();

        public GameTime GameTime { get; } = new GameTime();

        public bool IsExiting { get; private set; }

        public void Initialize()
        {
        }

        public void Exit()
        {
            IsExiting = true;
        }

        /// <summary>
        /// One frame: the terminal's keys (when running), the process list, the scene (physics,
        /// mounts, limits, triggers, collisions) and the schedule on scaled game time, deletion of marked objects, then OnRender on what the canvas shows.
        /// </summary>
        public void Step()
        {
            GameTime.ElapsedGameTime = FrameTime;
            GameTime.TotalGameTime += FrameTime;
            if (Terminal != null)
                Terminal.Poll();
            float dt = (float)FrameTime.TotalSeconds * GameTimeScale;
            if (dt > 0)
            {
                ProcessList.Instance.Tick(dt);
                T2DSceneGraph.Tick(dt);
                GameTimeSchedule.Advance(dt * 1000.0);
            }
            TorqueObjectDatabase.Instance.DeleteMarkedObjects();
            GUICanvas.Instance.RenderFrame();
        }

        TerminalInput Terminal { get; set; }

        internal void RunLoop()
        {
            Terminal = new TerminalInput(InputManager.Instance);
            Stopwatch clock = Stopwatch.StartNew();
            TimeSpan next = TimeSpan.Zero;
            while (!IsExiting)
            {
                Step();
                next += FrameTime;
                TimeSpan wait = next - clock.Elapsed;
                if (wait > TimeSpan.Zero)
                    Thread.Sleep(wait);
            }
            Terminal = null;
        }
    }
}

namespace GarageGames.Torque.GameUtil
{
    public class SoundManager
    {
        readonly Dictionary<string, SoundGroup> _groups = new Dictionary<string, SoundGroup>();

        public static SoundManager Instance { get; } = new SoundManager();

        public SoundGroup RegisterSoundGroup(string name, string waveBankPath, string soundBankPath)
        {
            SoundGroup group = new SoundGroup(name, waveBankPath, soundBankPath);
            _groups[name] = group;
            return group;
        }
    }

    /// <summary>A plain stand-in for the sound device: the wave and sound banks are missing art, so a cue is only noted.</summary>
    public class SoundGroup
    {
        internal SoundGroup(string name, string waveBankPath, string soundBankPath)
        {
            Name = name;
            WaveBankPath = waveBankPath;
            SoundBankPath = soundBankPath;
        }

        public string Name { get; }
        public string WaveBankPath { get; }
        public string SoundBankPath { get; }
        public string LastCue { get; private set; }

        public void PlaySound(string cue)
        {
            LastCue = cue;
        }
    }
}
