/*
 * Holds the state that lasts across the whole game: score, lives, difficulty, star counts, audio
 * handles and the high score table. BeginRun sets up sound, allocates the star array and the
 * global sound list, then shows the first splash screen; each splash handler installs the next
 * screen. The high score table is static and built lazily by doTheScores: the first call seeds and
 * loads it, later calls insert the current score and save it. Loading and saving both go through a
 * storage device, asking the user to pick one asynchronously when none is connected.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;

using GarageGames.Torque.Core;
using GarageGames.Torque.Core.Xml;
using GarageGames.Torque.GameUtil;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Materials;
using GarageGames.Torque.Util;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Storage;

namespace StarterGame2D
{
    public class Game : TorqueGame
    {
        public int Player1ControllerIndex = 0;
        int _playerScore = 0;

        public string ScoreString;

        public int HealthLevel;
        public int FrameRate;
        public int PlanetDone;

        public int Lives;



        /// <summary>
        /// Six entries, allocated in BeginRun; newGame clears all six, so calling newGame before
        /// BeginRun would hit a null array.
        /// </summary>
        public int[] stars;
 

        public int StarCount;


        public List<T2DSceneObject> BonusItems;

        public WaveBank GameWaveBank;
        public SoundBank GameSoundBank;
        public AudioListener listener;

        public int Difficulty;
        public int dmgCount=0;



        public SoundGroup SoundGroup;

        public TorqueSceneData mylastscene=null;


        public string CurrentPlayerName = "AKA No Name";

        public float SFXVol=0.5454f;
        public float MusicVol=0.5454f;

        /// <summary>
        /// 11 lies outside the table's 0 to 9 positions and so marks "no place". SaveHighScores
        /// sets it to the index the score went in at, and newGame and doTheScores' callers start
        /// from 11 again.
        /// </summary>
        public int hs_pos=11;

        [Serializable]
        public struct HighScoreData
        {
            public string PlayerName;
            public int Score;
            public int Level;
        }
        /// <summary>
        /// Ten defaults in descending order, seeding the table by index in InitHighScores.
        /// </summary>
        int[] dfaultScores = new int[]{295000, 250000, 200000 ,150000 ,100000, 75000, 65000, 50000, 35000, 25000};

        /// <summary>
        /// Stays null until InitHighScores runs; doTheScores uses that null to tell a first call
        /// from a later one.
        /// </summary>
        public static List<HighScoreData> HighScores = null;
        public static StorageDevice StorageDevice = null;

        List<string> _globalSounds;

        static Game _myGame;
        public static Game Instance
        {
            get { return _myGame; }
        }

        /// <summary>
        /// Writing through this property keeps ScoreString in step; setting 1500 gives "Score:
        /// 1500". Writing _playerScore directly would leave the text stale.
        /// </summary>
        public int PlayerScore
        {
            get { return _playerScore; }
            set 
            {
                ScoreString = "Score: " + value;
                _playerScore = value;
            }
        }


        /// <summary>
        /// Starts running the game.
        /// </summary>
        public static void Main()
        {
            // Assigned before Run so that Instance is already valid inside BeginRun, which reads
            // Instance.Engine.
            _myGame = new Game();
            _myGame.Run();
        }

        public void newGame()
        {
            PlayerScore = 0;
            hs_pos = 11;
            PlanetDone = 0;
            Difficulty = 1;
            stars[0] = 0;
            stars[1] = 0;
            stars[2] = 0;
            stars[3] = 0;
            stars[4] = 0;
            stars[5] = 0;


        }

        public void InitHighScores()
        {
            HighScores = new List<HighScoreData>();

            HighScoreData tmp;
            // SaveHighScores reads indexes 0 to 9 and removes index 10, so the table must hold
            // exactly ten entries sorted highest first.
            for (int i = 0; i < 10; i++)
            {
                tmp.PlayerName = "SelviLorGame";
                tmp.Score = dfaultScores[i];
                tmp.Level = 0;
                HighScores.Add(tmp);                
            }

            // In trial mode nothing is loaded, so only the defaults are shown.
            if(!Guide.IsTrialMode)
                LoadHighScores();
        }

        public void doTheScores()
        {
            // Null when no gamer is signed in on that controller, and then the previous name is
            // kept.
            Gamer rsGamer=Gamer.SignedInGamers[(PlayerIndex)Player1ControllerIndex];
            if (rsGamer != null)
            {
                CurrentPlayerName = rsGamer.Gamertag;
            }

            if (HighScores == null)
            {
                // The first call only builds the table and returns, so no score is inserted or
                // saved on that call.
                InitHighScores();
                return;
            }

            if (!Guide.IsTrialMode)
                SaveHighScores();

            // A score of -1 is lower than every default, so a repeat call inserts nothing;
            // ScoreString also becomes "Score: -1".
            PlayerScore = -1;  // don't want to add it to the list more than once
        }


        public void OnFinishedLoadSplashStudio()
        {
            GuiSplashScreen myScreen = new GuiSplashScreen("data\\images\\gui\\SplashGG");
            GUICanvas.Instance.SetContentControl(myScreen);
        }

        public void OnFinishedLoadSplashGarageGames()
        {
            GuiStartScreen myScreen = new GuiStartScreen();
            GUICanvas.Instance.SetContentControl(myScreen);        
        }


        protected override void BeginRun()
        {
            base.BeginRun();

            Components.Add(new GamerServicesComponent(this));
            // The sound group must be registered before PlaySound below, which looks up
            // "EpicMusic" in these banks.
            SoundGroup = SoundManager.Instance.RegisterSoundGroup("Sounds", "data/sfx/Wave Bank.xwb", "data/sfx/Sound Bank.xsb");

            AudioCategory cat = Instance.Engine.SFXDevice.GetCategory("SFX");
            cat.SetVolume(SFXVol);
            cat = Instance.Engine.SFXDevice.GetCategory("Music");
            cat.SetVolume(MusicVol);

            SoundGroup.PlaySound("EpicMusic");

            listener = new AudioListener();
            listener.Position = Vector3.Zero;


            // Created here, not in a constructor, so stars is null until BeginRun runs.
            stars = new int[6];

            // The list is created before fillSounds, which only appends to it.
            _globalSounds = new List<string>();
            fillSounds();



            // First screen of the chain: OnFinishedLoadSplashStudio then puts up the second splash
            // and OnFinishedLoadSplashGarageGames the start screen.
            GuiSplashScreen myScreen = new GuiSplashScreen("data\\images\\gui\\splashStudio");
            GUICanvas.Instance.SetContentControl(myScreen);
        }

        #region high score stuff


        /// <summary>
        /// Loads high scores from a file, or creates a new file if one doesn't already exist.
        /// </summary>
        public static void LoadHighScores()
        {
            if (StorageDevice == null || !StorageDevice.IsConnected)
            {
                // Asynchronous: loading finishes in the callback once the user picks a device. The
                // else branch calls it with null so it skips EndShowStorageDeviceSelector.
                Guide.BeginShowStorageDeviceSelector(LoadHighScoresCallback, null);
                 
            }
            else
            { LoadHighScoresCallback(null); }
        }

        private static void LoadHighScoresCallback(IAsyncResult result)
        {
            // A new device is taken only from a completed selector result; a null result keeps the
            // one already held.
            if (result != null && result.IsCompleted)
                StorageDevice = Guide.EndShowStorageDeviceSelector(result);

            if (StorageDevice != null && StorageDevice.IsConnected)
            {
                try
                {
                    using (StorageContainer container = StorageDevice.OpenContainer("InvaderScores"))
                    {

                        string filename = Path.Combine(container.Path, "highscores.xml");

                        // Read in the Xml
                        if (File.Exists(filename))
                        {
                            using (FileStream stream = File.Open(filename, FileMode.Open))
                            {
                                XmlSerializer serializer = new XmlSerializer(typeof(List<HighScoreData>));
                                // HighScores is replaced only after a full deserialize, so a
                                // missing file or a thrown exception leaves the current table,
                                // often the defaults, in place.
                                HighScores = (List<HighScoreData>)serializer.Deserialize(stream);
                            }
                        }
                        return;
                    }
                }
                catch { Console.WriteLine("Again WTF!?!?"); }
            }
        }


        /// <summary>
        /// Saves high scores to a file.
        /// </summary>
        static void SaveHighScores()
        {
            HighScoreData tmp;
            tmp.PlayerName = Instance.CurrentPlayerName;
            tmp.Score = Instance.PlayerScore;
            tmp.Level = Instance.Difficulty;

            // Scores are compared strictly, so a tie ranks below the stored entry. Example: 120000
            // passes 295000 through 150000 and beats 100000 at i = 4, goes in there, the old tenth
            // entry (25000) is dropped and hs_pos becomes 4. A score that beats nothing leaves the
            // table and hs_pos unchanged.
            for (int i = 0; i < 10; i++)
            {
                if (tmp.Score > HighScores[i].Score)
                {
                    HighScores.Insert(i, tmp);
                    HighScores.RemoveAt(10);
                    Instance.hs_pos = i;
                    break;
                }
                
            }



            // The table is written even when no entry changed.
            if (StorageDevice == null || !StorageDevice.IsConnected)
            {
                Guide.BeginShowStorageDeviceSelector(SaveHighScoresCallback, null);

            }
            else
            { SaveHighScoresCallback(null); }

        }

        private static void SaveHighScoresCallback(IAsyncResult result)
        {
            if (result != null && result.IsCompleted)
                StorageDevice = Guide.EndShowStorageDeviceSelector(result);

            if (StorageDevice != null && StorageDevice.IsConnected)
            {
                try
                {
                    using (StorageContainer container = StorageDevice.OpenContainer("InvaderScores"))
                    {
                        // Save the high score data
                        string filename = Path.Combine(container.Path, "highscores.xml");
                        // File.Create replaces the whole file, so the saved table is always the
                        // complete in-memory list.
                        using (FileStream stream = File.Create(filename))
                        {
                            XmlSerializer serializer = new XmlSerializer(typeof(List<HighScoreData>));
                            serializer.Serialize(stream, HighScores);
                        }
                    
                    }
                }
                catch { System.Console.WriteLine("WTF!!?"); }
            }
        }

        public void SaveAScore()
        {            
            SaveHighScores();   
        }
        #endregion

        public void fillSounds()
        {
            _globalSounds.Add("");	// to match up with list in editor gui;s
            _globalSounds.Add("BaseHit");	// to match up with list in editor gui;
            _globalSounds.Add("MissileLaunch");
            _globalSounds.Add("MissileLaunch2");
            _globalSounds.Add("HeliDeath");
            _globalSounds.Add("explosion01");
            _globalSounds.Add("explosion02");
            _globalSounds.Add("explosion03");
            _globalSounds.Add("grenade_blast");
            _globalSounds.Add("powerUp1");
            _globalSounds.Add("cashReg");
            _globalSounds.Add("saucer1");
            _globalSounds.Add("laser1");
            _globalSounds.Add("laser2");
            _globalSounds.Add("laser3");
            _globalSounds.Add("laser4");
            _globalSounds.Add("laser5");
            _globalSounds.Add("laser6");
            _globalSounds.Add("laser7");
            _globalSounds.Add("low");
            _globalSounds.Add("menuClick");


        }



    }
}
