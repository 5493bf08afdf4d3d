/*
 * Runs a timed enemy-spawn schedule for a level. On registration it reads Game.Instance.Difficulty
 * to pick the gap spread, the base gap and the number of spawns, builds a list of SpawnTimeEvent
 * entries, and adds itself to the tick list. Each tick, time builds up while the player object is
 * visible. When it reaches the current event's EventTime, the named template is cloned, placed and
 * registered, and the timer restarts. Because the timer resets on every spawn, each EventTime is
 * the gap since the previous spawn, not an absolute time. The last slot is overwritten with a boss
 * entry.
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
    public class DesertPlanetControlComponent : TorqueComponent, ITickObject
    {
        /// <summary>
        /// Must be assigned through Player before the first tick, because ProcessTick reads its
        /// Visible flag on every tick.
        /// </summary>
        private T2DSceneObject _player;
        /// <summary>
        /// Built once by fillList; the entry at _currentEvent is the next spawn to fire.
        /// </summary>
        private List<SpawnTimeEvent> eventList;
        /// <summary>
        /// Seconds since the last spawn, counted only while the player is visible.
        /// </summary>
        private float _currentTime;
        /// <summary>
        /// Index of the next pending event; once it reaches _eventCount, no more spawns occur.
        /// </summary>
        private int  _currentEvent;
        private int _eventCount;
        /// <summary>
        /// Width of the random part of each gap, added on top of _minTime minus the per-index ramp.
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
            // Pausing the clock while the player is hidden stops the schedule from advancing; the
            // due check below still runs, so an event that is already due can still fire.
            if (_player.Visible)
            {
                _currentTime += dt;
            }
            // Stops indexing once the whole schedule, boss included, has fired.
            if (_currentEvent < _eventCount)
            {
                // At most one event fires per tick, because popEvent zeroes the timer.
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

            // Zeroes three slots of the shared stars array when this level registers.
            Game.Instance.stars[3] = 0;
            Game.Instance.stars[4] = 0;
            Game.Instance.stars[5] = 0;
            // Each difficulty sets the spread, base gap and spawn count; for example, difficulty 1
            // gives 80 events whose early gaps fall between 1.5 and 3.5 seconds.
            switch (Game.Instance.Difficulty)
            {
                case 0:
                    _randTime = 2.5f;
                    _minTime  = 1.5f;
                    _eventCount = 65;
                    break;
                case 1:
                    _randTime = 2.0f;
                    _minTime  = 1.5f;
                    _eventCount = 80;
                    break;
                case 2:
                    _randTime = 2.0f;
                    _minTime  = 1.0f;
                    _eventCount = 100;
                    break;
            }

            // The list has to exist before the tick callback is added, because ProcessTick indexes
            // into it.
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
            // Replaces the last random entry, so the schedule ends with the boss spawning at (0,
            // 78), 8 seconds after the previous spawn.
            eventList[_eventCount - 1] = new SpawnTimeEvent(8f, "bossShip", new Vector2(0, 78f));
        }

        private void _newEvent(int i){
            // Gaps shrink as the index grows. At difficulty 0 with i = 64 the ramp is 1.28, so the
            // base gap drops from 1.5 to 0.22 seconds. At difficulty 2, late entries can get a
            // negative base, and such an event fires on the very next tick.
            float ramp = i * 0.02f;
            int rand = TorqueUtil.GetFastRandomInt(18);
            // Add appends at position i, which is why fillList calls this with i ascending from an
            // empty list.
            eventList.Add(new SpawnTimeEvent());
            eventList[i].EventTime = TorqueUtil.GetFastRandomFloat() * _randTime + (_minTime - ramp);
            // Each case picks a named template and a spawn point. One coordinate is fixed at ±70,
            // ±67.5 or ±40, and the other is randomized within a band.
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
                case 14:
                    eventList[i].SpawnObject = "Spawn_5A";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(0, 45), -40);
                    break;
                case 15:
                    eventList[i].SpawnObject = "Spawn_5B";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(-45, 0), -40);
                    break;
                case 16:
                    eventList[i].SpawnObject = "Spawn_5C";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(-45, 0), 40);
                    break;
                case 17:
                    eventList[i].SpawnObject = "Spawn_5D";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(0, 45), 40);
                    break;
            }
        }

        private void popEvent(){
            // Finds the template by the event's SpawnObject name, clones it, moves the clone to
            // the event's position and registers it so it enters the scene.
            T2DSceneObject obj = (T2DSceneObject)TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>(eventList[_currentEvent].SpawnObject).Clone();
            obj.Position = eventList[_currentEvent].SpawnVector;
            TorqueObjectDatabase.Instance.Register(obj);
            // Resetting the timer here means the next EventTime is measured from this spawn.
            _currentTime = 0;
            _currentEvent++;
        }
    }
}
