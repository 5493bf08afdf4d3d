/*
 * Runs a scripted boss on a Torque X 2D scene object, replaying a fixed looping list of timed
 * actions that retarget its rotation and destination or spawn sine-wave attackers. _OnRegister
 * builds the action list and hooks the component into the tick list, and each ProcessTick fires
 * due actions, then steers the object toward the current angle and point. Once the sibling
 * BossCountComponent's hit count equals GunCount, the tick switches to a crash sequence. The crash
 * strips engines, clears enemies, shrinks the boss, and finally destroys it and opens the score
 * screen.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Storage;
using GarageGames.Torque.Core;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.GUI;

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    public class Boss_3_Component : TorqueComponent, ITickObject
    {
        #region Private Fields
        private T2DSceneObject _sceneObject;
        /// <summary>
        /// Timed actions, run in order by _popEvent and restarted from index 0 after the last one.
        /// </summary>
        private List<_timeCommand> _actionQueue;
        private delegate void _actionDelegate();
        /// <summary>
        /// One queue entry: time is the delay in seconds since the previous entry fired, and
        /// doAction is run when that delay has passed.
        /// </summary>
        private struct _timeCommand
        {
            public float time;
            public _actionDelegate doAction;
        }
        private T2DSceneObject _destructionEffect;
        private float _speed = 10.0f;
        private float _rotateSpeed = 45.0f;
        /// <summary>
        /// Target angle in degrees that ProcessTick turns toward at _rotateSpeed degrees per
        /// second.
        /// </summary>
        private float _rotateTo = 0.0f;
        /// <summary>
        /// Destination ProcessTick steers toward; it defaults to Vector2.Zero until an action sets
        /// it.
        /// </summary>
        Vector2 _moveTo;
        /// <summary>
        /// Seconds since the last event fired; _popEvent resets it to zero.
        /// </summary>
        private float _currentTime;
        /// <summary>
        /// Set on the first crash tick so the one-time teardown in _doCrash is not repeated.
        /// </summary>
        bool enginesOff = false;
        private int _gunCount = 0;

        /// <summary>
        /// Index into _actionQueue of the next action to fire.
        /// </summary>
        private int _currentEvent;
        /// <summary>
        /// Scratch value reused by _fillList for each queue entry.
        /// </summary>
        private _timeCommand _nextEvent;
        /// <summary>
        /// Sibling component whose HitCount is compared against _gunCount each tick.
        /// </summary>
        BossCountComponent _countComp;
        GameJunkCompnent.GameSounds _destructionSound = GameJunkCompnent.GameSounds.None;
        #endregion

        #region Properties
        public T2DSceneObject SceneObject { get { return Owner as T2DSceneObject; } }
        public T2DSceneObject DestructionEffect
        {
            get { return _destructionEffect; }
            set { _destructionEffect = value; }
        }
        [TorqueXmlSchemaType(DefaultValue = "10")]
        public float Speed { get { return _speed; } set { _speed = value; } }
        [TorqueXmlSchemaType(DefaultValue = "45")]
        public float RotateSpeed { get { return _rotateSpeed; } set { _rotateSpeed = value; } }
        public GameJunkCompnent.GameSounds DestructionSound { get { return _destructionSound; } set { _destructionSound = value; } }
        public int GunCount { get { return _gunCount; } set { _gunCount = value; } }
        #endregion

        #region ITickObject Members
        public virtual void ProcessTick(Move move, float dt)
        {
            // Once the hit count reaches GunCount, the crash sequence replaces scripting and
            // steering for every later tick.
            _currentTime += dt;
            if (_countComp.HitCount == _gunCount)
            {
                _doCrash(dt);
                return;
            }

            // At most one event fires per tick, and the timer resets when it does, so the times in
            // _fillList add up in sequence.
            if(_currentTime >= _actionQueue[_currentEvent].time)
            {
                _popEvent();
            }

            if (_sceneObject.Rotation != _rotateTo)
            {
                // angleDiff returns current minus target, folded into -180..180. For example, at
                // 10 degrees with a target of 90, diff is -80, so the object turns by
                // +RotateSpeed*dt. Within 1 degree it snaps, which stops it from overshooting back
                // and forth.
                float diff = angleDiff(_rotateTo, _sceneObject.Rotation);
                if (diff < 1f && diff > -1f)
                {
                    _sceneObject.Rotation = _rotateTo;
                }
                else
                {
                    if (diff > 0.0f)
                    {
                        _sceneObject.Rotation += -(_rotateSpeed * dt);
                    }
                    if (diff < 0.0f)
                    {
                        _sceneObject.Rotation += (_rotateSpeed * dt);
                    }
                }
            }

            // Velocity is recomputed toward _moveTo every tick; the else branch only runs once the
            // target is within one tick's step, and snaps to it.
            if (Vector2.Distance(_sceneObject.Position, _moveTo) > _speed * dt)
            {
                _sceneObject.Physics.Velocity = T2DVectorUtil.VelocityFromTarget(_sceneObject.Position, _moveTo, _speed);
            }
            else
            {
                _sceneObject.Position = _moveTo;
                _sceneObject.Physics.Velocity = Vector2.Zero;
            }
        }

        public virtual void InterpolateTick(float k)
        {
        }
        #endregion

        #region Overrides
        /// <summary>
        /// Copies only the configured properties; the queue, timers and component references are
        /// rebuilt when the copy registers.
        /// </summary>
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            Boss_3_Component torqueComponent = obj as Boss_3_Component;
            torqueComponent.DestructionEffect = DestructionEffect;
            torqueComponent.Speed = Speed;
            torqueComponent.RotateSpeed = RotateSpeed;
            torqueComponent.DestructionSound = DestructionSound;
            torqueComponent.GunCount = GunCount;
        }



        protected override bool _OnRegister(TorqueObject owner)
        {
            // Registration fails for owners that are not T2DSceneObjects, because every other
            // method works through _sceneObject.
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;

            _sceneObject = (T2DSceneObject)owner;

            // The queue has to exist before the tick callback is added, since ProcessTick indexes
            // it on its first tick.
            _fillList();

            // ProcessTick reads HitCount from this component every tick, so the owner is expected
            // to carry one.
            _countComp = _sceneObject.Components.FindComponent<BossCountComponent>();

            ProcessList.Instance.AddTickCallback(Owner, this);
            return true;
        }

        protected override void _OnUnregister()
        {
            base._OnUnregister();
        }

        protected override void _RegisterInterfaces(TorqueObject owner)
        {
            base._RegisterInterfaces(owner);
        }
        #endregion

        /// <summary>
        /// Called every tick after defeat. The first call does the teardown, and each call then
        /// shrinks the boss until it is small enough to be destroyed.
        /// </summary>
        private void _doCrash(float t)
        {
            if (enginesOff == false)
            {
                _sceneObject.Physics.Velocity = Vector2.Zero;
                // All six engines and two link points are removed, but sparks are mounted only on
                // Engine1 to Engine4.
                _sceneObject.GetMountedObject("Engine1").MarkForDelete = true;
                _sceneObject.GetMountedObject("Engine2").MarkForDelete = true;
                _sceneObject.GetMountedObject("Engine3").MarkForDelete = true;
                _sceneObject.GetMountedObject("Engine4").MarkForDelete = true;
                _sceneObject.GetMountedObject("Engine5").MarkForDelete = true;
                _sceneObject.GetMountedObject("Engine6").MarkForDelete = true;
                _sceneObject.GetMountedObject("LinkPoint8").MarkForDelete = true;
                _sceneObject.GetMountedObject("LinkPoint9").MarkForDelete = true;

                // EFFECTS
                T2DSceneObject e = (T2DSceneObject)TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone();
                TorqueObjectDatabase.Instance.Register(e);
                e.Mount(_sceneObject, "Engine1", true);

                T2DSceneObject e2 = (T2DSceneObject)TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone();
                TorqueObjectDatabase.Instance.Register(e2);
                e2.Mount(_sceneObject, "Engine2", true);

                T2DSceneObject e3 = (T2DSceneObject)TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone();
                TorqueObjectDatabase.Instance.Register(e3);
                e3.Mount(_sceneObject, "Engine3", true);

                T2DSceneObject e4 = (T2DSceneObject)TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone();
                TorqueObjectDatabase.Instance.Register(e4);
                e4.Mount(_sceneObject, "Engine4", true);

                enginesOff = true;

                // Removing "fortSpawn" stops new spawns once the boss is defeated.
                T2DSceneObject fortSpawner = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("fortSpawn");
                if (fortSpawner != null)
                {
                    fortSpawner.MarkForDelete = true;
                }

                _KillEmAll();
            }
            Vector2 curSize = _sceneObject.Size;

            // Size shrinks by 0.5% per tick and the shadow offset by 10% per tick. A boss 50 units
            // tall reaches 25 after about 139 ticks, since 0.995^139 ≈ 0.498.
            if (curSize.Y > 25.0f)
            {
                curSize *= 0.995f;
                _sceneObject.Size = curSize;
                float curOffset = _sceneObject.Components.FindComponent<gp_Shadow>().Offset;
                _sceneObject.Components.FindComponent<gp_Shadow>().Offset = curOffset * 0.9f;
            }
            else
            {
                if (_destructionSound != GameJunkCompnent.GameSounds.None)
                {
                    GameJunkCompnent.PlaySFX(_destructionSound);
                }

                if (_destructionEffect != null)
                {
                    // The explosion copies the boss's final position and rotation before the boss
                    // is marked for deletion.
                    T2DSceneObject sceneObj = _destructionEffect.Clone() as T2DSceneObject;
                    sceneObj.Position = _sceneObject.Position;
                    sceneObj.Rotation = _sceneObject.Rotation;
                    TorqueObjectDatabase.Instance.Register(sceneObj);
                }
                Owner.MarkForDelete = true;

                T2DSceneObject playerObj = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero");
                if (playerObj != null)
                {
                    // Stops the hero's movement under the score screen; the hero is expected to
                    // carry in_DualStickControls.
                    playerObj.Components.FindComponent<in_DualStickControls>().Acceleration = 0.0f;
                    playerObj.Physics.Velocity = Vector2.Zero;
                }
                GuiScoreScreen screen = new GuiScoreScreen();
                GUICanvas.Instance.PushDialogControl(screen, 0);
            }
        }

        /// <summary>
        /// ORs the type bits of four object types into one mask, then marks every registered scene
        /// object whose type shares any bit with it.
        /// </summary>
        private void _KillEmAll()
        {
            ulong mask = 0;
            List<T2DSceneObject> currentlyRegObjects = TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>();
            TorqueObjectType check = TorqueObjectDatabase.Instance.GetObjectType("nme");
            mask = check.Bits;

            check = TorqueObjectDatabase.Instance.GetObjectType("BonusPickup");
            mask |= check.Bits;

            check = TorqueObjectDatabase.Instance.GetObjectType("nme_bullet");
            mask |= check.Bits;

            check = TorqueObjectDatabase.Instance.GetObjectType("nme_spawner");
            mask |= check.Bits;

            // Objects are only marked here, not removed, so the list can be walked by index
            // without shifting.
            for (int i = 0; i < currentlyRegObjects.Count; i++)
            {
                if ((currentlyRegObjects[i].ObjectType.Bits & mask) != 0)
                {
                    currentlyRegObjects[i].MarkForDelete = true;
                }
            }
        }

        /// <summary>
        /// Builds the nine-step loop. Because _timeCommand is a struct, each Add stores a copy, so
        /// reusing _nextEvent does not change earlier entries. Delays add up to one cycle: 10, 5,
        /// 8, 12, 3, 5, 4, 0.5, 12 make 59.5 seconds before the list restarts.
        /// </summary>
        private void _fillList()
        {
            _nextEvent = new _timeCommand();
            _actionQueue = new List<_timeCommand>();

            _nextEvent.time = 10.0f;
            _nextEvent.doAction = turn_2_90;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 5.0f;
            _nextEvent.doAction = exitStageRight;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 8.0f;
            _nextEvent.doAction = enterStageLeft;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 12.0f;
            _nextEvent.doAction = turn_2_0;
            _actionQueue.Add(_nextEvent);

            // exitStageTop appears twice in a row, so the boss keeps the same target for another 5
            // seconds.
            _nextEvent.time = 3.0f;
            _nextEvent.doAction = exitStageTop;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 5.0f;
            _nextEvent.doAction = exitStageTop;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 4.0f;
            _nextEvent.doAction = _attackLeft;
            _actionQueue.Add(_nextEvent);

            // The right-side attack follows the left one after only half a second.
            _nextEvent.time = 0.5f;
            _nextEvent.doAction = _attackRight;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 12.0f;
            _nextEvent.doAction = enterStageBottom;
            _actionQueue.Add(_nextEvent);
        }

        private void turn_2_90()
        {
            _rotateTo = 90.0f;
        }

        private void turn_2_180()
        {
            _rotateTo = 180.0f;
        }

        private void turn_2_270()
        {
            _rotateTo = 270.0f;
        }

        private void turn_2_0()
        {
            _rotateTo = 0.0f;
        }

        private void goto_center()
        {
            _moveTo = Vector2.Zero;
        }

        private void exitStageLeft()
        {
            _moveTo = new Vector2(-90.0f, 0.0f);
        }

        private void exitStageRight()
        {
            _moveTo = new Vector2(90.0f, 0.0f);
        }

        private void exitStageTop()
        {
            _moveTo = new Vector2(0.0f, -78.0f);
        }

        private void exitStageBottom()
        {
            _moveTo = new Vector2(0.0f, 78.0f);
        }

        /// <summary>
        /// Each enterStage method moves the boss straight to an edge and sets its rotation and
        /// target to the same angle, so it does not turn before flying to the centre.
        /// </summary>
        private void enterStageLeft()
        {
            _sceneObject.Position = new Vector2(-90.0f, 0.0f);
            _sceneObject.Rotation = 90.0f;
            _rotateTo = 90.0f;
            _moveTo = Vector2.Zero;
        }

        private void enterStageRight()
        {
            _sceneObject.Position = new Vector2(90.0f, 0.0f);
            _sceneObject.Rotation = 270.0f;
            _rotateTo = 270.0f;
            _moveTo = Vector2.Zero;
        }

        private void enterStageTop()
        {
            _sceneObject.Position = new Vector2(0.0f, -78.0f);
            _sceneObject.Rotation = 180.0f;
            _rotateTo = 180.0f;
            _moveTo = Vector2.Zero;
        }


        private void enterStageBottom()
        {
            _sceneObject.Position = new Vector2(0.0f, 78.0f);
            _sceneObject.Rotation = 0.0f;
            _rotateTo = 0.0f;
            _moveTo = Vector2.Zero;
        }
        
        private void _attackLeft()
        {
            sineAttack(false);
        }

        private void _attackRight()
        {
            sineAttack(true);
        }

        /// <summary>
        /// Clones a named template to a fixed spot near one side: (67.5, 20) for the right, (-67.5,
        /// -20) for the left. If the template is not registered, nothing spawns.
        /// </summary>
        private void sineAttack(bool _stageRight)
        {
            T2DSceneObject sineShooterObj;
            Vector2 spawnPos;
            if (_stageRight == true)
            {
                sineShooterObj = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("sineSpawnRight");
                spawnPos = new Vector2(75.0f - 7.5f, 20.0f);
            }
            else
            {
                sineShooterObj = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("sineSpawnLeft");
                spawnPos = new Vector2(-75.0f + 7.5f, -20.0f);
            }
            
            if (sineShooterObj != null)
            {
                T2DSceneObject so = (T2DSceneObject)sineShooterObj.Clone();
                so.Position = spawnPos;
                TorqueObjectDatabase.Instance.Register(so);
            }
        }

        private void _popEvent()
        {
            // The action runs before the index moves on, so an action reads the state left by the
            // previous event.
            _actionQueue[_currentEvent].doAction();
            _currentEvent += 1;

            // Wraps the index to the start, for example from 9 back to 0 after the ninth event, so
            // the script loops forever.
            if(_currentEvent == _actionQueue.Count)
            {
                _currentEvent = 0;
            }
            _currentTime = 0;
        }
        /// <summary>
        /// Returns secondAngle minus firstAngle folded into -180..180, which picks the shorter
        /// turn. For example, 350 minus 10 is 340, which folds to -20.
        /// </summary>
        private float angleDiff(float firstAngle, float secondAngle)
        {
            float diff = secondAngle - firstAngle;
            while (diff < -180)
                diff += 360f;
            while (diff > 180)
                diff -= 360f;
            return diff;
        }
    }
}
