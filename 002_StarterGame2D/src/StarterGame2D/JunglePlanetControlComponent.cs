/*
 * Runs a timed enemy-spawn schedule for a level. On registration it reads Game.Instance.Difficulty
 * to choose the gap spread, base gap and spawn count, fills a list of SpawnTimeEvent entries, and
 * joins the tick list. Ticks advance a timer only while the player object is visible. When the
 * timer reaches the current entry's EventTime, the named template is cloned, positioned and
 * registered, and the timer goes back to zero, so each EventTime is a gap since the last spawn.
 * The schedule always ends with a boss entry, and its random picks cover 14 templates.
 */
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    public class JunglePlanetControlComponent : TorqueComponent, ITickObject
    {
        /// <summary>
        /// Has to be set through Player before ticking starts, because ProcessTick reads its
        /// Visible flag every tick.
        /// </summary>
        private T2DSceneObject _player;
        /// <summary>
        /// Created by fillList during registration and read in order through _currentEvent.
        /// </summary>
        private List<SpawnTimeEvent> eventList;
        /// <summary>
        /// Seconds since the previous spawn; it does not advance while the player is hidden.
        /// </summary>
        private float _currentTime;
        /// <summary>
        /// Index of the next entry to spawn; reaching _eventCount ends the schedule.
        /// </summary>
        private int  _currentEvent;
        private int _eventCount;
        /// <summary>
        /// Range of the random part of each gap, added to _minTime minus the per-index ramp.
        /// </summary>
        private float _randTime;
        private float _minTime;

        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        public T2DSceneObject Player
        {
            get { return _player; }
            set { _player = value; }
        }

        #region ITickObject stuff

        public virtual void ProcessTick(Move move, float dt)
        {
            // Freezing the clock while the player is invisible holds the schedule; an entry that
            // is already due is still popped by the check below.
            if (_player.Visible)
            {
                _currentTime += dt;
            }
            // Keeps the index inside the list once every entry, the boss included, has spawned.
            if (_currentEvent < _eventCount)
            {
                // Only one entry can fire per tick, since popEvent sets the timer back to zero.
                if(_currentTime >= eventList[_currentEvent].EventTime)
                    popEvent();
            }
        }

        public virtual void InterpolateTick(float k)
        {
        }

        #endregion

        #region TorqueComponent stuff

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;

            // Clears three slots of the shared stars array as this level registers.
            Game.Instance.stars[3] = 0;
            Game.Instance.stars[4] = 0;
            Game.Instance.stars[5] = 0;
            // Difficulty sets the spread, base gap and count; for example, difficulty 0 gives 50
            // entries whose first gap falls between 1.5 and 4.0 seconds.
            switch (Game.Instance.Difficulty)
            {
                case 0:
                    _randTime = 2.5f;
                    _minTime  = 1.5f;
                    _eventCount = 50;
                    break;
                case 1:
                    _randTime = 2.0f;
                    _minTime  = 1.5f;
                    _eventCount = 65;
                    break;
                case 2:
                    _randTime = 2.0f;
                    _minTime  = 1.0f;
                    _eventCount = 80;
                    break;
            }

            // Fills the list before the tick callback is added, because ProcessTick indexes into
            // it from the first tick.
            fillList();
            ProcessList.Instance.AddTickCallback(this.Owner, this);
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

        private void fillList(){
            eventList = new List<SpawnTimeEvent>(_eventCount);
            for(int i = 0; i < _eventCount; i++){
                _newEvent(i);
            }
            // Overwrites the final random entry, so the last spawn is the boss at (0, 78), 8
            // seconds after the previous one.
            eventList[_eventCount - 1] = new SpawnTimeEvent(8, "bossShip", new Vector2(0, 78));
        }

        private void _newEvent(int i){
            // The ramp is 0.01 seconds per index. At difficulty 2 with i = 79 it is 0.79, which
            // leaves a base of 0.21 seconds plus up to 2.0 seconds of random spread.
            float ramp = i*0.01f;
            int rand = TorqueUtil.GetFastRandomInt(14);
            // Appending at position i relies on fillList calling this in ascending order on an
            // empty list.
            eventList.Add(new SpawnTimeEvent());
            eventList[i].EventTime = TorqueUtil.GetFastRandomFloat() * _randTime + (_minTime-ramp);
            // Each case chooses a named template and a spawn point. One coordinate is fixed at
            // ±70, ±67.5 or ±40, and the other is drawn from a band.
            switch(rand){
                default:
                    break;
                case 0:
                    eventList[i].SpawnObject = "spawn_3LD";
                    eventList[i].SpawnVector = new Vector2(-70, TorqueUtil.GetFastRandomInt(0, 25));
                    break;
                case 1:
                    eventList[i].SpawnObject = "spawn_3RD";
                    eventList[i].SpawnVector = new Vector2(70, TorqueUtil.GetFastRandomInt(0, 25));
                    break;
                case 2:
                    eventList[i].SpawnObject = "spawn_3LU";
                    eventList[i].SpawnVector = new Vector2(-70, TorqueUtil.GetFastRandomInt(-25, 0));
                    break;
                case 3:
                    eventList[i].SpawnObject = "spawn_3RU";
                    eventList[i].SpawnVector = new Vector2(70, TorqueUtil.GetFastRandomInt(-25, 0));
                    break;
                case 4:
                    eventList[i].SpawnObject = "spawn_3TR";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(0, 60), -40);
                    break;
                case 5:
                    eventList[i].SpawnObject = "spawn_3TL";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(-60, 0), -40);
                    break;
                case 6:
                    eventList[i].SpawnObject = "spawn_3BR";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(-60, 0), 40);
                    break;
                case 7:
                    eventList[i].SpawnObject = "spawn_3BL";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(0, 60), 40);
                    break;
                case 8:
                    eventList[i].SpawnObject = "spawn_2L";
                    eventList[i].SpawnVector = new Vector2(-67.5f, 0);
                    break;
                case 9:
                    eventList[i].SpawnObject = "spawn_2R";
                    eventList[i].SpawnVector = new Vector2(67.5f, 0);
                    break;
                case 10:
                    eventList[i].SpawnObject = "spawn_1A";
                    eventList[i].SpawnVector = new Vector2(-70, TorqueUtil.GetFastRandomInt(-25, 0));
                    break;
                case 11:
                    eventList[i].SpawnObject = "spawn_1B";
                    eventList[i].SpawnVector = new Vector2(70, TorqueUtil.GetFastRandomInt(-25, 0));
                    break;
                case 12:
                    eventList[i].SpawnObject = "spawn_1C";
                    eventList[i].SpawnVector = new Vector2(-70, TorqueUtil.GetFastRandomInt(0, 25));
                    break;
                case 13:
                    eventList[i].SpawnObject = "spawn_1D";
                    eventList[i].SpawnVector = new Vector2(70, TorqueUtil.GetFastRandomInt(0, 25));
                    break;
            }
        }

        private void popEvent(){
            // Looks up the template named by the entry's SpawnObject, clones it, moves the clone
            // to the entry's position and registers it.
            T2DSceneObject obj = (T2DSceneObject)TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>(eventList[_currentEvent].SpawnObject).Clone();
            obj.Position = eventList[_currentEvent].SpawnVector;
            TorqueObjectDatabase.Instance.Register(obj);
            // Zeroing the timer makes the next entry's EventTime count from this spawn.
            _currentTime = 0;
            _currentEvent++;
        }
    }
}
