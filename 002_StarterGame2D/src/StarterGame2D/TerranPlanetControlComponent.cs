/*
 * Runs a timed stream of enemy spawns for one level. On registration it reads
 * Game.Instance.Difficulty to choose the event count and timing window, builds a list of random
 * spawn events, and adds itself to the tick list. Each tick adds dt to a timer while the player is
 * visible. When the timer reaches the next event's EventTime, popEvent clones the named template,
 * places it and registers it, then resets the timer and advances the index. The last entry in the
 * list is the boss event.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Input;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    public class TerranPlanetControlComponent : TorqueComponent, ITickObject
    {
        #region Properties

        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        /// <summary>
        /// Must be assigned before ticking begins, because ProcessTick reads its Visible flag on
        /// every tick.
        /// </summary>
        T2DSceneObject _player;
        public T2DSceneObject Player
        {
            get { return _player; }
            set { _player = value; }
        }

        List<SpawnTimeEvent> eventList;
        /// <summary>
        /// Seconds accumulated since the last spawn, or since registration; popEvent resets it to
        /// zero.
        /// </summary>
        float _currentTime;
        /// <summary>
        /// Index of the next event to fire; once it equals _eventCount, no further spawns happen.
        /// </summary>
        int _currentEvent;
        int _eventCount;
        float _randTime;
        float _minTime;
        #endregion

        #region Update & References

        public virtual void ProcessTick(Move move, float dt)
        {
            // Time only advances while the player is visible, so the schedule pauses while the
            // player is hidden.
            if (_player.Visible)
            {
                _currentTime += dt;
            }

            // At most one event fires per tick, even when several pending EventTimes are tiny or
            // negative.
            if (_currentEvent < _eventCount && _currentTime >= eventList[_currentEvent].EventTime)
            {
                popEvent();
            }
        }

        public virtual void InterpolateTick(float k)
        {
            // no-op
        }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
        }

        #endregion

        #region Object Callbacks

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;

            // Registration clears entries 3 to 5 of the shared Game.Instance.stars array.
            Game.Instance.stars[3] = 0;
            Game.Instance.stars[4] = 0;
            Game.Instance.stars[5] = 0;

            // Only values 0, 1 and 2 set these fields; each step up gives more events and smaller
            // _minTime and _randTime, so spawns come denser.
            switch (Game.Instance.Difficulty)
            {
                case 0:
                    _randTime = 2.5f;
                    _minTime = 2f;
                    _eventCount = 66;
                    break;
                case 1:
                    _randTime = 2f;
                    _minTime = 1.5f;
                    _eventCount = 90;
                    break;
                case 2:
                    _randTime = 1.5f;
                    _minTime = 1.25f;
                    _eventCount = 120;
                    break;
            }
            // The list is filled before the tick callback is added, because ProcessTick indexes
            // eventList.
            fillList();

            //register as a tick object for updates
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

        private void fillList()
        {
            // The constructor argument sets capacity only: the list starts empty and _newEvent
            // appends one entry per index. After the loop, the final random entry is overwritten
            // with the boss event, which fires 8 seconds after the previous spawn.
            eventList = new List<SpawnTimeEvent>(_eventCount);

            // Fill the event table with rolling events
            for (int i = 0; i < _eventCount; i++)
            {
                _newEvent(i);
            }

            // just the one. 
            eventList[_eventCount - 1] = new SpawnTimeEvent(8.0f, "bossShip", new Vector2(0f, 78f));
        }

        private void _newEvent(int i)
        {
            // The offset grows by 0.02 s per index, so later events come sooner. With a random
            // value r, entry 10 on difficulty 0 gets r*2.5 + 1.8 seconds. On difficulty 2, entry
            // 100 gets r*1.5 - 0.75, which can be negative and then fires on the next tick.
            float offset = i * 0.02f;
            int spawnPattern = TorqueUtil.GetFastRandomInt(20);//we have 20 options
            // The writes below address eventList[i], which works because fillList calls this with
            // ascending i on an empty list, so each new entry lands at position i.
            eventList.Add(new SpawnTimeEvent());
            eventList[i].EventTime = (TorqueUtil.GetFastRandomFloat() * _randTime) + (_minTime - offset);
            // Each case sets the template name that popEvent looks up, plus a spawn position. Some
            // cases pin one coordinate at an edge (±70 or ±67.5 in X, ±40 in Y) and randomize the
            // other within a band; others use fixed points.
            switch (spawnPattern)
            {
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
                    eventList[i].SpawnVector = new Vector2(-67.5f, 0f);
                    break;
                case 9:
                    eventList[i].SpawnObject = "spawn_2R";
                    eventList[i].SpawnVector = new Vector2(67.5f, 0f);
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
                case 18:
                    eventList[i].SpawnObject = "spawn_6R";
                    eventList[i].SpawnVector = new Vector2(32.0f, -40);
                    break;
                case 19:
                    eventList[i].SpawnObject = "spawn_6L";
                    eventList[i].SpawnVector = new Vector2(-32.0f, -40);
                    break;
            }
        }

        private void popEvent()
        {
            // The template is found by name and only its clone is positioned and registered, so
            // the template itself is left untouched.
            T2DSceneObject shipToSpawn = (T2DSceneObject)TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>(eventList[_currentEvent].SpawnObject).Clone();
            shipToSpawn.Position = eventList[_currentEvent].SpawnVector;
            TorqueObjectDatabase.Instance.Register(shipToSpawn);
            // Resetting here makes each EventTime a delay measured from the previous spawn, not
            // from the start of the level.
            _currentTime = 0;
            _currentEvent++;
        }
    }
}
