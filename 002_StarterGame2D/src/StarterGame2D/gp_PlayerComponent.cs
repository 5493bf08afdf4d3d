/*
 * Keeps the player alive across deaths. A single registered instance spawns the player object at a
 * checkpoint with its starting hit points and reads its gp_TakesDamage hit points every tick. On
 * death it hides the player, spends a life, and either schedules a respawn four seconds later or
 * shows the score screen once lives run out. Game.Instance holds the shared state: Lives,
 * HealthLevel and the BonusItems list built at registration. Playa, StartHitPoints and CheckPoint
 * must be set before the component registers, because registration spawns the player straight
 * away.
 */
#region Using Statements

using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Util;
using GarageGames.Torque.SceneGraph;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

#endregion

namespace StarterGame2D
{
    [TorqueXmlSchemaType()]
    public class gp_PlayerComponent : TorqueComponent, ITickObject
    {
        /// <summary>
        /// The single live instance: set in _OnRegister, cleared in _OnUnregister, and read by
        /// DeadPlayer when it schedules the restart.
        /// </summary>
        static gp_PlayerComponent _instance = null;

        /// <summary>
        /// True while a respawn is scheduled, so a player whose hit points stay at or below zero
        /// during the four-second wait is counted dead only once.
        /// </summary>
        bool _restartPending = false;
        T2DSceneObject _player;
        T2DSceneObject _spawnSafe;
        gp_TakesDamage _damage;
        int _startHP;
        Vector2 _checkPoint;
        bool _killEm = false;
        /// <summary>
        /// Seconds since the last forced garbage collection; ProcessTick resets it after each
        /// collection.
        /// </summary>
        float _collectTime;
        /// <summary>
        /// Handle returned by the game-time scheduler, kept so _OnUnregister can cancel a pending
        /// respawn.
        /// </summary>
        int _restartEventId;

        /// <summary>
        /// Returns the castSceneObject that this component is attached to
        /// Returns null if this component is currently unowned.
        /// </summary>
        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        public static gp_PlayerComponent Instance
        {
            get { return _instance; }
        }

        public virtual void ProcessTick(Move move, float dt)
        {
            // Once Lives drops below zero the score screen has already been pushed, and the whole
            // tick does nothing.
            if (Game.Instance.Lives >= 0)
            {
                _collectTime += dt;
                // Forces a full garbage collection roughly once per second of game time.
                if (_collectTime > 1.0f)
                {
                    GC.Collect();
                    _collectTime = 0f;
                }

                // Negative hit points are reported to the game as zero.
                Game.Instance.HealthLevel = Math.Max(_damage.HitPoints, 0);
                if (_damage.HitPoints <= 0 && !_restartPending)
                {
                    _player.Visible = false;

                    // Trace: with Lives at 1 this leaves 0 and DeadPlayer schedules a respawn;
                    // with Lives at 0 it leaves -1 and DeadPlayer shows the score screen instead.
                    Game.Instance.Lives--;

                    _player.Position = Vector2.Zero;
                    DeadPlayer(_player);

                }
            }

        }

        public virtual void InterpolateTick(float k)
        {
        }

        public T2DSceneObject Playa
        {
            get { return _player; }
            set { _player = value; }
        }

        public T2DSceneObject SpawnSafe
        {
            get { return _spawnSafe; }
            set { _spawnSafe = value; }
        }

        public int StartHitPoints
        {
            get { return _startHP; }
            set { _startHP = value; }
        }

        public Vector2 CheckPoint
        {
            get { return _checkPoint; }
            set { _checkPoint = value; }
        }

        public bool KillEmAll
        {
            get { return _killEm; }
            set { _killEm = value; }
        }

        // Overridden from Component
        public override void CopyTo(TorqueComponent obj)
        {
            // Only base state is copied, so a clone keeps default values for the player,
            // checkpoint and hit-point settings.
            base.CopyTo(obj);
        }


        public void ScheduledRestart(object sender,
            ScheduledEventArguments scheduleEventArguments)
        {
            // Cleared before spawning so the next death can schedule a new respawn.
            _restartPending = false;
            spawnPlayer();

        }

        public void spawnPlayer()
        {
            // With KillEmAll set, every registered scene object whose type bits match "nme",
            // "BonusPickup" or "nme_bullet" is marked for deletion before the player reappears.
            if (_killEm)
            {
                ulong enemyBits = 0;
                List<T2DSceneObject> objs =
                                    TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>();
                TorqueObjectType enemy =
                                    TorqueObjectDatabase.Instance.GetObjectType("nme");
                enemyBits = enemy.Bits;

                enemy = TorqueObjectDatabase.Instance.GetObjectType("BonusPickup");
                enemyBits |= enemy.Bits;

                enemy = TorqueObjectDatabase.Instance.GetObjectType("nme_bullet");
                enemyBits |= enemy.Bits;

                for (int i = 0; i < objs.Count; i++)
                {
                    if ((objs[i].ObjectType.Bits & enemyBits) != 0)
                        objs[i].MarkForDelete = true;
                }
            }



            _player.Position = _checkPoint;
            // Fetched again on every spawn. The player object must carry a gp_TakesDamage
            // component, because ProcessTick reads it without a null check.
            _damage = _player.Components.FindComponent<gp_TakesDamage>();
            _damage.HitPoints = _startHP;
            Game.Instance.HealthLevel = _damage.HitPoints;

            _player.Visible = true;

            // A clone of the SpawnSafe template is registered and mounted on the player at each
            // spawn.
            if (_spawnSafe != null)
            {
                T2DSceneObject safeObj = _spawnSafe.Clone() as T2DSceneObject;
                TorqueObjectDatabase.Instance.Register(safeObj);
                safeObj.Mount(_player, "", false);
            }

            T2DSceneCamera camera =
                TorqueObjectDatabase.Instance.FindObject<T2DSceneCamera>("Camera");
            // Snaps the camera named "Camera" to the checkpoint, which must exist by the time the
            // player spawns.
            camera.SetPosition(_player.Position, true);
        }

        public void DeadPlayer(
            T2DSceneObject dead)
        {
            // ProcessTick has already decremented Lives, so a value of zero still earns a respawn
            // and only -1 ends the game.
            if (Game.Instance.Lives >= 0)
            {
                if (!_instance._restartPending)
                {
                    // Calls ScheduledRestart after 4000 milliseconds of game time.
                    _restartEventId = Game.Instance.Engine.GameTimeSchedule.Schedule(4000,
                                                _instance.ScheduledRestart);

                    _instance._restartPending = true;
                }
            }
            else
            {

                GuiScoreScreen scorePage = new GuiScoreScreen();
                GUICanvas.Instance.PushDialogControl(scorePage, 0);

            }

        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;

            if (!(owner is T2DSceneObject))
                return false;

            // Only one player component may register; any later one fails registration while the
            // first is still live.
            if (_instance != null)
                return false;

            _instance = this;
            // The bonus list is built and the player spawned before tick callbacks are added, so
            // _damage is set before the first ProcessTick reads it.
            _fillBonusList();
            spawnPlayer();

            ProcessList.Instance.AddTickCallback(Owner, this);

            return true;
        }

        protected override void _OnUnregister()
        {
            base._OnUnregister();

            _instance = null;
            // Cancels a pending respawn so ScheduledRestart does not run after this component is
            // gone.
            if (_restartPending)
                Game.Instance.Engine.GameTimeSchedule.Remove(_restartEventId);

        }

        protected override void _RegisterInterfaces(TorqueObject owner)
        {
            base._RegisterInterfaces(owner);
        }

        void _fillBonusList()
        {
            // Rebuilt from scratch on each registration.
            Game.Instance.BonusItems = new List<T2DSceneObject>();

            List<T2DSceneObject> bonusObjs =
                TorqueObjectDatabase.Instance.FindObjects<T2DSceneObject>();

            TorqueObjectType bonusT =
                TorqueObjectDatabase.Instance.GetObjectType("BonusPickup");

            for (int i = 0; i < bonusObjs.Count; i++)
            {
                if ((bonusObjs[i].ObjectType.Bits & bonusT.Bits) != 0)
                {
                    // Every object typed BonusPickup is collected except the three star objects
                    // named here.
                    if (bonusObjs[i].Name != "BronzeStar" && bonusObjs[i].Name != "SilverStar" && bonusObjs[i].Name != "GoldStar")
                        Game.Instance.BonusItems.Add(bonusObjs[i]);
                }
            }


            T2DSceneObject radarTwo =
                TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Radar2");
            if (Game.Instance.PlanetDone == 0 && radarTwo != null)
            {
                // When PlanetDone is 0 and an object named Radar2 exists, eight entries starting
                // at index 12 are removed. RemoveRange throws ArgumentException if the list holds
                // fewer than 20 items.
                Game.Instance.BonusItems.RemoveRange(12, 8);
            }

        }

    }

}
