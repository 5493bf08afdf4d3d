/*
 * Drives a boss scene object through a looping timetable of moves, turns and enemy-spawner
 * attacks, and runs a crash sequence once enough of its guns are counted as destroyed. Registering
 * on a T2DSceneObject builds the timetable, finds a BossCountComponent on the same object and adds
 * a tick callback. Each tick adds dt to a timer, fires the current entry when the timer reaches
 * that entry's delay, and steers rotation and velocity toward the _rotateTo and _moveTo targets
 * that the entries set. The crash path strips engine mounts and clears enemies. It then shrinks
 * the boss over many ticks, and finally marks it for deletion, stops the hero and shows a score
 * screen.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.Core.Xml;
using GarageGames.Torque.T2D;
using GarageGames.Torque.GameUtil;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.GUI;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    /// <summary>
    /// Component that Torque can create from XML and that receives ticks through ITickObject.
    /// </summary>
    [TorqueXmlSchemaType]
    public class Boss_4_Component : TorqueComponent, ITickObject
    {
        T2DSceneObject _sceneObject;
        public T2DSceneObject SceneObject
        {
            // Reads Owner on each call instead of returning the _sceneObject field that
            // _OnRegister fills; after a successful registration both refer to the same object.
            get { return Owner as T2DSceneObject; }
        }

        //particle destruction effect 
        T2DSceneObject _destructionEffect;
        /// <summary>
        /// Template that _doCrash clones at the boss's final position and rotation; when it is
        /// null, no effect is spawned.
        /// </summary>
        public T2DSceneObject DestructionEffect
        {
            get { return _destructionEffect; }
            set { _destructionEffect = value; }
        }

        // store a list of events to execute
        // its better then having a switch statement as long
        // as my arm
        delegate void _actionDelegate();
        /// <summary>
        /// One timetable entry. Its time is a delay counted from when the previous entry fired, not
        /// an absolute time, because _popEvent resets the timer to zero.
        /// </summary>
        struct _timeCommand
        {
            public float time;
            public _actionDelegate doAction;
        }
        /// <summary>
        /// Built once in _OnRegister and walked in order by _currentEvent, wrapping to the start;
        /// ProcessTick indexes it every tick, so it must be filled before ticks begin.
        /// </summary>
        List<_timeCommand> _actionQueue;
        //data members for movement
        float _speed; [TorqueXmlSchemaType(DefaultValue = "10")]
        public float Speed { get { return _speed; } set { _speed = value; } }

        /// <summary>
        /// Degrees added or removed per unit of dt while turning; with the default 45 and a dt of
        /// 0.1, the boss turns 4.5 degrees per tick.
        /// </summary>
        float _rotateSpeed; [TorqueXmlSchemaType(DefaultValue = "45")]
        public float RotateSpeed { get { return _rotateSpeed; } set { _rotateSpeed = value; } }

        /// <summary>
        /// Targets set by timetable actions. They start at 0 and the zero vector, so until the
        /// first entry fires the boss heads for the origin and turns toward 0.
        /// </summary>
        float _rotateTo;
        Vector2 _moveTo;
        /// <summary>
        /// Time accumulated since the last entry fired; _popEvent resets it.
        /// </summary>
        float _currentTime;

        /// <summary>
        /// Set on the first crash tick so that mount removal, the replacement mounts and the enemy
        /// clear run once, while the shrink continues every tick.
        /// </summary>
        bool enginesOff;

        /// <summary>
        /// Played once, when the crash shrink finishes; the value None skips the sound.
        /// </summary>
        GameJunkCompnent.GameSounds _destructionSound;
        public GameJunkCompnent.GameSounds DestructionSound
        {
            get { return _destructionSound; }
            set { _destructionSound = value; }
        }

        //how many canons do i have to destory before the boss crashes...
        int _gunCount; public int GunCount { get { return _gunCount; } set { _gunCount = value; } }

        /// <summary>
        /// Index of the entry waiting to fire; _nextEvent is only scratch space used while building
        /// the list.
        /// </summary>
        int _currentEvent;
        _timeCommand _nextEvent;
        /// <summary>
        /// Found on the same object during registration. Its HitCount is compared with _gunCount
        /// every tick, and crashing starts on a tick where the two are equal.
        /// </summary>
        BossCountComponent _countComp;


        /// <summary>
        /// Once the gun count is met, this only runs the crash and skips scheduling and movement.
        /// Otherwise it fires at most one due entry per tick, because _popEvent sets the timer to
        /// zero and drops any time past the delay, then steers toward the current targets.
        /// </summary>
        public virtual void ProcessTick(Move move, float dt)
        {
            //update the timer
            _currentTime += dt;

            //crash once the count comp has counted all the guns
            if ( _countComp.HitCount == _gunCount) { _doCrash(dt); return; }

            //test if ready for next event
            if (_currentTime >= _actionQueue[_currentEvent].time) { _popEvent(); }

            #region Move
                    //find out the angle difference
            float deltaRotate = angleDiff(_rotateTo, _sceneObject.Rotation);
        
            //if the objects rotation is different then what the boss wants.
            if (_sceneObject.Rotation != _rotateTo)
            {
                //if the difference is very low then just set it
                if (deltaRotate < 1 && deltaRotate > -1)
                { _sceneObject.Rotation = _rotateTo; }
                else
                {
                    // angleDiff gives current minus target wrapped into -180..180, so a positive
                    // value means the boss is past the target and turns back. For example, target
                    // 90 and rotation 0 give -90, so Ammount is +RotateSpeed*dt. With target 0 and
                    // rotation 350 the difference is -10, so rotation climbs toward 360 until it
                    // is within 1 degree, where it snaps to exactly 0.
                    float Ammount = 0;
                    //if its greater then 0 then turn left
                    if (deltaRotate > 0) { Ammount = -_rotateSpeed * dt; }
                    //if its less the 0 then move right
                    if (deltaRotate < 0) { Ammount = +_rotateSpeed * dt; }
                    _sceneObject.Rotation += Ammount;
                }
            }
            //if the scene objects position is farther than a tick's step from the boss_4_class position
            //then move
            if (Vector2.Distance(_sceneObject.Position, _moveTo) > _speed * dt)
            {
                // The threshold is one tick's travel at _speed, so the boss snaps onto the target
                // instead of overshooting it; for example, speed 10 with dt 0.1 gives 1 unit.
                // Velocity is recomputed every tick, so a new _moveTo redirects the boss at once.
                _sceneObject.Physics.Velocity = T2DVectorUtil.VelocityFromTarget(_sceneObject.Position, _moveTo, _speed);
            }
            else
            {
                //make sure its set to the correct position
                _sceneObject.Position = _moveTo;

                //make sure it stop
                _sceneObject.Physics.Velocity = Vector2.Zero;

            }
            #endregion
        }
        // only doing discrete data, so no interoplate needed.
        public virtual void InterpolateTick(float k) { }

        /// <summary>
        /// Copies only the settings exposed as properties; the timetable, targets, timer and count
        /// component are rebuilt or looked up when the copy registers.
        /// </summary>
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            Boss_4_Component castobj = obj as Boss_4_Component;
            castobj.DestructionEffect = this.DestructionEffect;
            castobj.Speed = this.Speed;
            castobj.RotateSpeed = this.RotateSpeed;
            castobj.DestructionSound = this.DestructionSound;
            castobj.GunCount = this.GunCount;
        }

        /// <summary>
        /// Returns false for owners that are not T2DSceneObjects. The list is filled and the count
        /// component found before the tick callback is added, because ProcessTick uses both from
        /// its first call.
        /// </summary>
        protected override bool _OnRegister(GarageGames.Torque.Core.TorqueObject owner)
        {
            if (!base._OnRegister(owner)) return false;
            if (owner is T2DSceneObject)
                _sceneObject = owner as T2DSceneObject;
            else
                return false;
            _fillList();
            _countComp = _sceneObject.Components.FindComponent<BossCountComponent>();
            ProcessList.Instance.AddTickCallback(base.Owner, this);
            return true;
        }
        protected override void _OnUnregister()
        {
            base._OnUnregister();
        }
        protected override void _RegisterInterfaces(GarageGames.Torque.Core.TorqueObject owner)
        {
            base._RegisterInterfaces(owner);
        }
        
        /// <summary>
        /// Called every tick once the guns are down; the dt argument is not used. The first call
        /// stops the boss and marks its six engine mounts and two link points for deletion. It also
        /// mounts four clones of the "Electric" object at Engine1 to Engine4, marks "fortSpawn" for
        /// deletion if found, and clears enemies. Later calls shrink the boss until its height is
        /// 25 or less, then finish it off.
        /// </summary>
        private void _doCrash(float t)
        {
            #region remove all the linkpoint objects that make him fly
             //destroy current engine effects
            if (!enginesOff)
            {
                //stop movement
                _sceneObject.Physics.Velocity = Vector2.Zero;

                _sceneObject.GetMountedObject("Engine1" ).MarkForDelete =true;
                _sceneObject.GetMountedObject("Engine2" ).MarkForDelete =true;
                _sceneObject.GetMountedObject("Engine3" ).MarkForDelete =true;
                _sceneObject.GetMountedObject("Engine4" ).MarkForDelete =true;
                _sceneObject.GetMountedObject("Engine5" ).MarkForDelete =true;
                _sceneObject.GetMountedObject("Engine6" ).MarkForDelete =true;
                //and the linkpoints in the middle
                _sceneObject.GetMountedObject("LinkPoint8"  ).MarkForDelete=true;
                _sceneObject.GetMountedObject("LinkPoint9"  ).MarkForDelete =true;

                //make some junk to take their place
                T2DSceneObject c1 = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
                TorqueObjectDatabase.Instance.Register(c1);
                c1.Mount(_sceneObject, "Engine1", true);

                T2DSceneObject c2 = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
                TorqueObjectDatabase.Instance.Register(c2);
                c2.Mount(_sceneObject, "Engine2", true);

                T2DSceneObject c3 = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
                TorqueObjectDatabase.Instance.Register(c3);
                c3.Mount(_sceneObject, "Engine3", true);

                T2DSceneObject c4 = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
                TorqueObjectDatabase.Instance.Register(c4);
                c4.Mount(_sceneObject, "Engine4", true);

                //make sure this only happens once.
                enginesOff = true;

                //kill the enemy spawner
                T2DSceneObject spawner = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject> ("fortSpawn");
                if (spawner != null) { spawner.MarkForDelete = true; }
                //kill all the baddies...
                _KillEmAll();
            }

            #endregion

            // this is a smaller scale-down-explode poof effect!
            if (_sceneObject.Size.Y > 25){
                // The boss shrinks 0.5% per tick rather than per unit of dt, and the gp_Shadow
                // offset drops by 10% per tick. From a height of 50 it takes 139 ticks to reach 25
                // or less (0.995^139 is about 0.498).
                Vector2 newSize = _sceneObject.Size;
                newSize *= 0.995f;
                _sceneObject.Size = newSize;
                float ofset = _sceneObject.Components.FindComponent<gp_Shadow>().Offset;
                _sceneObject.Components.FindComponent<gp_Shadow>().Offset = ofset* 0.9f;

                // Returning here keeps the final steps from running until the height condition
                // fails.
                return;
            }
            else
            {
                // Final tick: the sound plays, the effect clone takes the boss's pose, and the
                // boss is marked for deletion.
                if (_destructionSound != GameJunkCompnent.GameSounds.None)
                {
                    GameJunkCompnent.PlaySFX(_destructionSound);
                }
                if (_destructionEffect != null)
                {
                    T2DSceneObject tmp = _destructionEffect.Clone() as T2DSceneObject;
                    tmp.Position = _sceneObject.Position;
                    tmp.Rotation = _sceneObject.Rotation;
                    TorqueObjectDatabase.Instance.Register(tmp);
                }
                _sceneObject.MarkForDelete = true;

                //stop the hero from moving because the boss is gone.
                T2DSceneObject hero = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero");
                if (hero != null)
                {
                    // Zeroing the hero's in_DualStickControls acceleration and its velocity stops
                    // it; this only happens when an object named "hero" is found.
                    hero.Components.FindComponent<in_DualStickControls>().Acceleration = 0;
                    hero.Physics.Velocity = Vector2.Zero;

                }

                //give the user the bonus points etc.
                GuiScoreScreen sc = new GuiScoreScreen();
                // Shows the score screen by pushing a new GuiScoreScreen onto the canvas.
                GUICanvas.Instance.PushDialogControl(sc, 0);
            }

        }
        
        /// <summary>
        /// ORs the type bits of "nme", "BonusPickup", "nme_bullet" and "nme_spawner" into one mask.
        /// A single pass over all registered scene objects then marks any whose type bits overlap
        /// the mask for deletion.
        /// </summary>
        private void _KillEmAll()
        {
            ulong mask = 0;

            TorqueObjectType torqueType = TorqueObjectDatabase.Instance.GetObjectType("nme");
            mask |= torqueType.Bits;

            torqueType = TorqueObjectDatabase.Instance.GetObjectType("BonusPickup");
            mask |= torqueType.Bits;

            torqueType = TorqueObjectDatabase.Instance.GetObjectType("nme_bullet");
            mask |= torqueType.Bits;

            torqueType = TorqueObjectDatabase.Instance.GetObjectType("nme_spawner");
            mask |= torqueType.Bits;

            List<T2DSceneObject> list = TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>();
            for (int i = 0; i < list.Count; i++) 
            {
                if ((list[i].ObjectType.Bits & mask) != 0) 
                {
                    list[i].MarkForDelete = true;
                }
            } 
        }
        /// <summary>
        /// Builds a 21-entry timetable: ten entries in the first stage, whose delays total 46, and
        /// eleven in the second, totalling 64.5. That gives 110.5 units of dt per cycle before
        /// _popEvent wraps back to the first entry. _nextEvent is a struct, so each Add stores a
        /// copy, and reusing it for the next entry leaves the earlier ones unchanged.
        /// </summary>
        private void _fillList()
        {
            _nextEvent = new _timeCommand();


            // STAGE 1 UnAimed Walls

            _actionQueue = new List<_timeCommand>();

            // The first entry fires 10 units after registration; until then the boss moves toward
            // the origin.
            _nextEvent.time = 10;
            _nextEvent.doAction = new _actionDelegate ( turn_2_90 );
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 5;
            _nextEvent.doAction = new _actionDelegate ( exitStageRight);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 4;
            _nextEvent.doAction = new _actionDelegate ( _attackRight6);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 4;
            _nextEvent.doAction = new _actionDelegate ( enterStageLeft);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 4;
            _nextEvent.doAction = new _actionDelegate ( _attackLeft2);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 8;
            _nextEvent.doAction = new _actionDelegate ( turn_2_0);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 4;
            _nextEvent.doAction = new _actionDelegate ( _attackRight2);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 3;
            _nextEvent.doAction = new _actionDelegate ( exitStageTop);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 2;
            _nextEvent.doAction = new _actionDelegate ( _attackRight6);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 2;
            _nextEvent.doAction = new _actionDelegate ( _attackLeft6);
            _actionQueue.Add(_nextEvent);

            // END STAGE 1


            // STAGE 2 starts from bottom

            _nextEvent.time = 10;
            // Stage one ends after exitStageTop, so this entry teleports the boss to the bottom
            // edge instead of moving it there.
            _nextEvent.doAction = new _actionDelegate (enterStageBottom );
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 10;
            _nextEvent.doAction = new _actionDelegate ( turn_2_90 );
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 5;
            _nextEvent.doAction = new _actionDelegate ( exitStageRight);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 8;
            _nextEvent.doAction = new _actionDelegate ( enterStageLeft);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 4;
            _nextEvent.doAction = new _actionDelegate ( _attackRight2);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 8;
            _nextEvent.doAction = new _actionDelegate ( turn_2_0);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 4;
            _nextEvent.doAction = new _actionDelegate ( _attackLeft2);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 3;
            _nextEvent.doAction = new _actionDelegate ( exitStageTop);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 2;
            _nextEvent.doAction = new _actionDelegate ( _attackLeft);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = .5f;
            _nextEvent.doAction = new _actionDelegate ( _attackRight);
            _actionQueue.Add(_nextEvent);

            _nextEvent.time = 10;
            // After this last entry the index wraps to turn_2_90, so each repeat of stage one
            // begins with the boss entering from the bottom.
            _nextEvent.doAction = new _actionDelegate ( enterStageBottom);
            _actionQueue.Add(_nextEvent);

            // END STAGE 2

        }

        #region Movement
            /// <summary>
            /// Rotation targets in degrees; ProcessTick turns toward them gradually at RotateSpeed.
            /// </summary>
            private void turn_2_90() { _rotateTo = 90; }
            private void turn_2_180() { _rotateTo = 180; }
            private void turn_2_270() { _rotateTo = 270; }
            private void turn_2_0() { _rotateTo = 0; }

            private void goto_center() { _moveTo = Vector2.Zero; }
            /// <summary>
            /// Off-edge destinations; only _moveTo changes, so the boss keeps its facing while
            /// sliding there.
            /// </summary>
            private void exitStageLeft() { _moveTo = new Vector2(-90, 0); }
            private void exitStageRight() { _moveTo = new Vector2(90, 0); }
            private void exitStageTop() { _moveTo = new Vector2(0, -78); }
            private void exitStageBottom() { _moveTo = new Vector2(0, 78); }

            /// <summary>
            /// Entry helpers teleport the boss to an edge and set rotation and target together, so
            /// it does not turn on arrival, then glide it to the origin.
            /// </summary>
            private void enterStageLeft()
            {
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
                _sceneObject.Position = new Vector2(0, -78 );
                _sceneObject.Rotation = 180;
                _rotateTo = 180;
                _moveTo = Vector2.Zero;
            }

            private void enterStageBottom() 
            {
                _sceneObject.Position = new Vector2(0, 78 );
                _sceneObject.Rotation = 0;
                _rotateTo = 0;
                _moveTo = Vector2.Zero;
            }
        #endregion

        #region Attacks
            /// <summary>
            /// Each attack clones a named template object, places the clone at a fixed position
            /// unrelated to the boss's position, and registers it; if the template is not found,
            /// nothing spawns.
            /// </summary>
            void _attackLeft() { sineAttack(false); }
            void _attackRight() { sineAttack(true); }

            void sineAttack(bool _stageRight)
            {
                //find the sine spawn 
                T2DSceneObject tmp;
                Vector2 pos;
                //if its stage right
                if (_stageRight)
                {
                    tmp = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("sineSpawnRight");
                    // Right uses "sineSpawnRight" at (67.5, 20); left mirrors both coordinates.
                    pos = new Vector2(67.5f, 20); // just manually put in some value
                }
                else
                {
                    tmp = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("sineSpawnLeft");
                    pos = new Vector2(-67.5f, -20);
                }
                if (tmp != null)
                {
                    T2DSceneObject spawner = tmp.Clone() as T2DSceneObject;
                    spawner.Position = pos;
                    TorqueObjectDatabase.Instance.Register(spawner);

                }//end if !=null
            }

            void _attackLeft6() { sixAttack(false); }
            void _attackRight6() { sixAttack(true); }

            void sixAttack(bool _stageRight)
            {
                //find the six spawn 
                T2DSceneObject tmp;
                Vector2 pos;
                //if its stage right
                if (_stageRight)
                {
                    tmp = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("spawn_6R");
                    // Right uses "spawn_6R" at (32, -40); left mirrors only x.
                    pos = new Vector2(32, -40); // just manually put in some value
                }
                else
                {
                    tmp = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("spawn_6L");
                    pos = new Vector2(-32, -40);
                }
                if (tmp != null)
                {
                    T2DSceneObject spawner = tmp.Clone() as T2DSceneObject;
                    spawner.Position = pos;
                    TorqueObjectDatabase.Instance.Register(spawner);

                }//end if !=null
            }

            
            void _attackLeft2() { twoAttack(false); }
            void _attackRight2() { twoAttack(true); }

            void twoAttack(bool _stageRight)
            {
                //find the two spawn 
                T2DSceneObject tmp;
                Vector2 pos;
                //if its stage right
                if (_stageRight)
                {
                    tmp = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("spawn_2R");
                    // Right uses "spawn_2R" at (67.5, 0); left mirrors x.
                    pos = new Vector2(67.5f, 0); // just manually put in some value
                }
                else
                {
                    tmp = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("spawn_2L");
                    pos = new Vector2(-67.5f, 0);
                }
                if (tmp != null)
                {
                    T2DSceneObject spawner = tmp.Clone() as T2DSceneObject;
                    spawner.Position = pos;
                    TorqueObjectDatabase.Instance.Register(spawner);

                }//end if !=null
            }
        #endregion
    
        #region utils

            /// <summary>
            /// Runs the current entry, advances the index (wrapping to 0 after the last entry),
            /// then zeroes the timer so the next entry's delay counts from now.
            /// </summary>
            private void _popEvent()
            {
                
                //execute the action
                _actionQueue[_currentEvent].doAction ();

                //increment the event. If it is the end of the list then goto frist item
                _currentEvent++;
                if (_currentEvent == _actionQueue.Count) { _currentEvent = 0; }

                // restart the timer for the next event
                _currentTime = 0;

            }

            /// <summary>
            /// There is much weirdness if I use objects rotation with MathUtil
            /// So i'll just use my homegrown system.  The weirdness comes from the fact
            /// that objects rotation state is only increasing and never actually placed 
            /// between 0 and 360 even after calling Obj.Rotation(x,y) stuff
            /// </summary>
            private float angleDiff(float firstAngle, float secondAngle)
            {
                // Returns second minus first, wrapped into -180..180 by whole turns, so rotations
                // that have accumulated past 360 still compare correctly. For example, first 90
                // and second 1000 go 910, 550, 190, -170. Exactly -180 or 180 is returned
                // unchanged.
                float diff = secondAngle - firstAngle;
                while (diff <- 180)
                {
                    diff+= 360;
                }
                while (diff > 180)
                {
                    diff-= 360;
                }

                return diff;
            }
   #endregion
    }
}
