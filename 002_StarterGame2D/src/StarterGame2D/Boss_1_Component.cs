/*
 * Drives a boss through a looping timed script and then through its destruction. _OnRegister
 * builds a list of timed commands and adds the component to the tick list. Each ProcessTick
 * advances a timer, fires the current command once its delay has passed, then turns and moves the
 * owner toward the angle and position that commands set. Once the BossCountComponent on the same
 * object reports as many hits as GunCount, every tick goes to _doCrash instead. Its first call
 * strips engines and guns and clears enemies, and later calls shrink the boss until it is removed
 * and a score screen is pushed.
 */
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    /// <summary>
    /// Component driving the first boss.
    /// </summary>
    [TorqueXmlSchemaType]
    public class Boss_1_Component : TorqueComponent, ITickObject
    {
        /// <summary>
        /// One scripted step: time is the delay in seconds, counted from when the previous step
        /// fired (or from registration for the first), before doAction runs.
        /// </summary>
        struct _timeCommand
        {
            public float time;
            public _actionDelegate doAction;
        }

        delegate void _actionDelegate();

        private T2DSceneObject _sceneObject;
        /// <summary>
        /// Script built by _fillList and replayed in order without end; _currentEvent indexes it
        /// and wraps to 0 after the last entry.
        /// </summary>
        private List<_timeCommand> _actionQueue;
        private T2DSceneObject _destructionEffect;
        private float _speed;
        private float _rotateSpeed;
        /// <summary>
        /// Target angle in degrees that ProcessTick turns toward; set by the turn and enter
        /// commands.
        /// </summary>
        private float _rotateTo;
        /// <summary>
        /// Target position that ProcessTick steers toward; set by the exit and enter commands.
        /// </summary>
        private Vector2 _moveTo;
        /// <summary>
        /// Seconds since the last command fired; _popEvent resets it to 0.
        /// </summary>
        private float _currentTime = 0f;
        /// <summary>
        /// One-shot flag so the teardown part of _doCrash runs only on the first crash tick.
        /// </summary>
        private bool enginesOff = false;
        private int _gunCount;
        private int _currentEvent = 0;
        /// <summary>
        /// Scratch value used only while _fillList builds the script.
        /// </summary>
        private _timeCommand _nextEvent;
        private BossCountComponent _countComp;
        private GameJunkCompnent.GameSounds _destructionSound;

        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        public T2DSceneObject DestructionEffect
        {
            get { return _destructionEffect; }
            set { _destructionEffect = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "10")]
        public float Speed
        {
            get { return _speed; }
            set { _speed = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "45")]
        public float RotateSpeed
        {
            get { return _rotateSpeed; }
            set { _rotateSpeed = value; }
        }

        public GameJunkCompnent.GameSounds DestructionSound
        {
            get { return _destructionSound; }
            set { _destructionSound = value; }
        }

        public int GunCount
        {
            get { return _gunCount; }
            set { _gunCount = value; }
        }


        #region ITickObject Methods

        public virtual void ProcessTick(Move move, float dt)
        {
            _currentTime += dt;

            // Checked before the script, so once the hit count matches, no further commands fire
            // and no steering is applied; the crash sequence controls the object from then on.
            if (_countComp.HitCount == _gunCount)
            {
                _doCrash(dt);
                return;
            }

            // At most one command fires per tick, and any time past the delay is dropped when
            // _popEvent resets the timer.
            if (_currentTime >= _actionQueue[_currentEvent].time)
            {
                _popEvent();
            }

            if (_sceneObject.Rotation != _rotateTo)
            {
                // da is the current rotation minus the target, wrapped into -180..180, so its sign
                // picks the shorter way round. Example: rotation 0 and target 90 give -90, so
                // rotation grows by RotateSpeed*dt.
                float da = angleDiff(_rotateTo, _sceneObject.Rotation);
                // Snapping within a degree ends the turn exactly on target; with RotateSpeed 45
                // and a dt of 1/60 each step is 0.75 degrees, smaller than the 2-degree window, so
                // the turn settles instead of stepping past it back and forth.
                if (da < 1f && da > -1f)
                {
                    _sceneObject.Rotation = _rotateTo;
                }
                else
                {
                    if (da > 0f)
                        _sceneObject.Rotation += -_rotateSpeed * dt;
                    if (da < 0f)
                        _sceneObject.Rotation += _rotateSpeed * dt;
                }
            }

            // With Speed 10 and a dt of 1/60 that one-tick step is about 0.17 units.
            if (Vector2.Distance(_sceneObject.Position, _moveTo) > _speed * dt)
            {
                // Velocity is set toward the target every tick instead of moving by a fixed step.
                // The else branch runs once the target is within one tick's step, and snaps to it.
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

        /// <summary>
        /// Copies only the designer-set properties; the script, timers and cached references are
        /// rebuilt when the copy registers.
        /// </summary>
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            Boss_1_Component component = obj as Boss_1_Component;
            component.DestructionEffect = DestructionEffect;
            component.Speed = Speed;
            component.RotateSpeed = RotateSpeed;
            component.DestructionSound = DestructionSound;
            component.GunCount = GunCount;
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            // Owners that are not T2DSceneObjects are refused, since every movement and crash step
            // works on the scene object.
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;

            _sceneObject = owner as T2DSceneObject;

            // The script and the count component are set up before the tick callback is added
            // because ProcessTick reads both on its first tick.
            _fillList();
            _countComp = _sceneObject.Components.FindComponent<BossCountComponent>();

            // Register for ticks.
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

        private void _doCrash(float t)
        {
            // First crash tick only: stops the boss, deletes the four engine and two gun mounts,
            // and mounts a clone of the "Electric" template on each engine link point.
            if (!enginesOff)
            {
                _sceneObject.Physics.Velocity = Vector2.Zero;

                _sceneObject.GetMountedObject("Engine1").MarkForDelete = true;
                _sceneObject.GetMountedObject("Engine2").MarkForDelete = true;
                _sceneObject.GetMountedObject("Engine3").MarkForDelete = true;
                _sceneObject.GetMountedObject("Engine4").MarkForDelete = true;

                _sceneObject.GetMountedObject("Gun4").MarkForDelete = true;
                _sceneObject.GetMountedObject("Gun5").MarkForDelete = true;

                T2DSceneObject eFlash1 = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
                TorqueObjectDatabase.Instance.Register(eFlash1);
                eFlash1.Mount(_sceneObject, "Engine1", true);

                T2DSceneObject eFlash2 = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
                TorqueObjectDatabase.Instance.Register(eFlash2);
                eFlash2.Mount(_sceneObject, "Engine2", true);

                T2DSceneObject eFlash3 = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
                TorqueObjectDatabase.Instance.Register(eFlash3);
                eFlash3.Mount(_sceneObject, "Engine3", true);

                T2DSceneObject eFlash4 = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
                TorqueObjectDatabase.Instance.Register(eFlash4);
                eFlash4.Mount(_sceneObject, "Engine4", true);

                enginesOff = true;

                // Removes the "fortSpawn" object if present, then _KillEmAll clears the remaining
                // enemies, enemy bullets, spawners and pickups.
                T2DSceneObject spawn = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("fortSpawn");
                if (spawn != null)
                {
                    spawn.MarkForDelete = true;
                }

                _KillEmAll();
            }


            Vector2 scale;
            scale = _sceneObject.Size;
            // Size and shadow offset shrink by 0.5% per tick rather than per second, so the length
            // of the shrink depends on tick rate; from a height of 50, reaching 25 takes about 139
            // ticks.
            if (scale.Y > 25f)
            {
                scale *= 0.995f;
                _sceneObject.Size = scale;
                float offs;
                offs = _sceneObject.Components.FindComponent<gp_Shadow>().Offset;
                _sceneObject.Components.FindComponent<gp_Shadow>().Offset = offs * 0.995f;
            }
            else
            {
                // Final crash tick: plays the sound and effect if set, deletes the boss, halts the
                // hero and pushes the score screen.
                if (_destructionSound != GameJunkCompnent.GameSounds.None)
                    GameJunkCompnent.PlaySFX(_destructionSound);

                if (_destructionEffect != null)
                {
                    // The effect is a clone of the template, placed at the boss's position and
                    // rotation.
                    T2DSceneObject effectObject = _destructionEffect.Clone() as T2DSceneObject;
                    effectObject.Position = _sceneObject.Position;
                    effectObject.Rotation = _sceneObject.Rotation;
                    TorqueObjectDatabase.Instance.Register(effectObject);
                }

                _sceneObject.MarkForDelete = true;


                T2DSceneObject hero = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero");
                if (hero != null)
                {
                    // Both the hero's control acceleration and its physics velocity are zeroed so
                    // it comes to rest behind the score screen.
                    hero.Components.FindComponent<in_DualStickControls>().Acceleration = 0;
                    hero.Physics.Velocity = Vector2.Zero;
                }

                GuiScoreScreen levelScreen = new GuiScoreScreen();

                GUICanvas.Instance.PushDialogControl(levelScreen, 0);
            }
        }

        private void _KillEmAll()
        {
            // Builds a bitmask from four object types; any registered scene object whose type bits
            // overlap it is marked for deletion, so an object carrying several types is caught if
            // any one of them matches.
            ulong mask = 0;
            List<T2DSceneObject> objects = TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>();

            TorqueObjectType type = TorqueObjectDatabase.Instance.GetObjectType("nme");
            mask = type.Bits;

            type = TorqueObjectDatabase.Instance.GetObjectType("BonusPickup");
            mask |= type.Bits;

            type = TorqueObjectDatabase.Instance.GetObjectType("nme_bullet");
            mask |= type.Bits;

            type = TorqueObjectDatabase.Instance.GetObjectType("nme_spawner");
            mask |= type.Bits;

            for (int i = 0; i < objects.Count; i++)
            {
                if ((objects[i].ObjectType.Bits & mask) != 0)
                {
                    objects[i].MarkForDelete = true;
                }
            }
        }

        private void _fillList()
        {
            // _timeCommand is a struct, so each Add stores a copy and reusing _nextEvent for every
            // entry leaves earlier entries unchanged.
            _nextEvent = new _timeCommand();
            _actionQueue = new List<_timeCommand>();

            // Script of 16 steps lasting 108.7 seconds per loop: turn to 90, exit right, re-enter
            // from the left, turn to 0, exit top, send two saucers from the left, re-enter from
            // the bottom. The second half repeats this with saucers from the right and a
            // 1.5-second gap instead of 1.2.
            _nextEvent.time = 10f;
            _nextEvent.doAction = turn_2_90;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 5f;
            _nextEvent.doAction = exitStageRight;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 8f;
            _nextEvent.doAction = enterStageLeft;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 12f;
            _nextEvent.doAction = turn_2_0;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 3f;
            _nextEvent.doAction = exitStageTop;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 5f;
            _nextEvent.doAction = _saucerLeft;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 1.2f;
            _nextEvent.doAction = _saucerLeft;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 10f;
            _nextEvent.doAction = enterStageBottom;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 10f;
            _nextEvent.doAction = turn_2_90;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 5f;
            _nextEvent.doAction = exitStageRight;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 8f;
            _nextEvent.doAction = enterStageLeft;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 12f;
            _nextEvent.doAction = turn_2_0;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 3f;
            _nextEvent.doAction = exitStageTop;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 5f;
            _nextEvent.doAction = _saucerRight;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 1.5f;
            _nextEvent.doAction = _saucerRight;
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 10f;
            _nextEvent.doAction = enterStageBottom;
            _actionQueue.Add(_nextEvent);
        }

        private void turn_2_90()
        {
            _rotateTo = 90f;
        }

        private void turn_2_180()
        {
            _rotateTo = 180f;
        }

        private void turn_2_270()
        {
            _rotateTo = 270f;
        }

        private void turn_2_0()
        {
            _rotateTo = 0f;
        }

        private void goto_center()
        {
            _moveTo = Vector2.Zero;
        }

        private void exitStageLeft()
        {
            _moveTo = new Vector2(-90, 0);
        }

        private void exitStageRight()
        {
            _moveTo = new Vector2(90, 0);
        }

        private void exitStageTop()
        {
            _moveTo = new Vector2(0, -78);
        }

        private void exitStageBottom()
        {
            _moveTo = new Vector2(0, 78);
        }

        private void enterStageLeft()
        {
            // Position and rotation are set directly and _rotateTo matches them, so the boss
            // appears already facing its heading and ProcessTick does not turn it on entry; it
            // then flies to the centre.
            _sceneObject.Position = new Vector2(-90, 0);
            _sceneObject.Rotation = 90;
            _rotateTo = 90;
            _moveTo = Vector2.Zero;
        }

        private void enterStageRight()
        {
            _sceneObject.Position = new Vector2(90, 0);
            _sceneObject.Rotation = 270;
            _rotateTo = 270;
            _moveTo = Vector2.Zero;
        }

        private void enterStageTop()
        {
            _sceneObject.Position = new Vector2(0, -78);
            _sceneObject.Rotation = 180;
            _rotateTo = 180;            
            _moveTo = Vector2.Zero;
        }

        private void enterStageBottom()
        {
            _sceneObject.Position = new Vector2(0, 78);
            _sceneObject.Rotation = 0;
            _rotateTo = 0;
            _moveTo = Vector2.Zero;
        }

        private void _saucerLeft()
        {
            saucerAttack(false);
        }

        private void _saucerRight()
        {
            saucerAttack(true);
        }

        /// <summary>
        /// Clones the named spawner template for the chosen side and places it at x = 67.5 or
        /// -67.5; if the template is not found nothing is spawned.
        /// </summary>
        private void saucerAttack(bool _stageRight)
        {
            T2DSceneObject spawn;
            Vector2 pos;
            if (_stageRight)
            {
                spawn = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("spawn_2R");
                pos = new Vector2(67.5f, 0f);
            }
            else
            {
                spawn = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("spawn_2L");
                pos = new Vector2(-67.5f, 0f);
            }
            if (spawn != null)
            {
                T2DSceneObject attacker = spawn.Clone() as T2DSceneObject;
                attacker.Position = pos;
                TorqueObjectDatabase.Instance.Register(attacker);
            }
        }

        private void _popEvent()
        {
            // The action runs before the index advances and the timer resets, so the next entry's
            // delay counts from this moment.
            _actionQueue[_currentEvent].doAction();
            _currentEvent++;
            if (_currentEvent == _actionQueue.Count)
            {
                _currentEvent = 0;
            }
            _currentTime = 0f;
        }

        private float angleDiff(float firstAngle, float secondAngle)
        {
            // Returns second minus first wrapped into -180..180. Example: rotation 350 and target
            // 0 give 350, wrapped to -10, so ProcessTick raises rotation toward 360; at 359.2 the
            // difference is -0.8 and it snaps to 0.
            float diff = secondAngle - firstAngle;
            while (diff < -180)
            {
                diff += 360;
            }
            while (diff > 180)
            {
                diff -= 360;
            }
            return diff;
        }
    }
}
