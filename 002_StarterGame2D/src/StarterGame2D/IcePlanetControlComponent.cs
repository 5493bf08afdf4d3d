/*
 * Enemy spawn scheduler for a level, attached to a scene object. On registration it zeroes entries
 * 3 to 5 of Game.Instance.stars and picks spawn timing and event count from the difficulty. It
 * then builds the whole event list up front and registers for ticks. Each tick advances a timer
 * while the player is visible. When the timer reaches the current event's delay, a named template
 * object is cloned, placed and registered, and the timer restarts. Delays are counted from the
 * previous spawn, not from the level start. The last event is replaced by a boss ship after 8 s.
 */
using System;
using System.Collections.Generic;

using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;   // 2D Namespace
using GarageGames.Torque.Util;
using GarageGames.Torque.MathUtil;
using GarageGames;

using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    public class IcePlanetControlComponent : TorqueComponent, ITickObject
    {

        public T2DSceneObject SceneObject { get { return Owner as T2DSceneObject; } }


        /// <summary>
        /// ProcessTick reads this object's Visible flag on every tick, so it must be assigned
        /// before ticking starts.
        /// </summary>
        public T2DSceneObject Player
        {
            get
            {
                return _player;
            }
            set
            {
                _player = value;
            }
        }

        #region Private Members

        private T2DSceneObject _player;
        #endregion


        /// <summary>
        /// Spawn events in firing order. Each EventTime is a delay after the previous spawn.
        /// </summary>
        List<SpawnTimeEvent> eventList;

        public virtual void ProcessTick(Move move, float dt)
        {
            // The spawn timer pauses while the player is hidden, so no enemies appear in that
            // time.
            if (_player.Visible)
            {
                _currentTime += dt;
            }

            // At most one event fires per tick. The count check comes first, so the list is never
            // indexed past its end.
            if (_currentEvent < _eventCount && _currentTime >= eventList[_currentEvent].EventTime)
            {
                popEvent();
            }
        }

        public virtual void InterpolateTick(float k)
        {
        }




        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
        }

        
        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner)) return false;
            // Only scene-object owners are accepted.
            if (!(owner is T2DSceneObject)) return false;



            Game.Instance.stars[3] = 0;
            Game.Instance.stars[4] = 0;
            Game.Instance.stars[5] = 0;

            // Harder settings shorten the random delay range and add events. Difficulty 0 gives
            // base delays of 1.5 to 4.0 s over 50 events. Difficulty 2 gives 1.0 to 3.0 s over 80
            // events.
            switch (Game.Instance.Difficulty)
            {
                case 0:
                    _randTime = 2.5f;
                    _minTime = 1.5f;
                    _eventCount = 50;
                    break;
                case 1:
                    _randTime = 2.0f;
                    _minTime = 1.5f;
                    _eventCount = 65;
                    break;
                case 2:
                    _randTime = 2.0f;
                    _minTime = 1.0f;
                    _eventCount = 80;
                    break;
            }

            // The list is built after the switch because its length comes from _eventCount.
            fillList();

            // Registers for ticks only after the list exists, since ProcessTick indexes it.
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

        float _currentTime;
        int _currentEvent;
        int _eventCount;
        float _randTime;
        float _minTime;

        private void fillList()
        {
            // The argument only sets capacity. The list starts empty and _newEvent appends to it.
            eventList = new List<SpawnTimeEvent>(_eventCount);
            for (int i = 0; i < _eventCount; i++)
            {
                _newEvent(i);
            }

            // Replaces the last random event with the boss, spawned 8 s after the event before it.
            eventList[_eventCount - 1] = new SpawnTimeEvent(8.0f, "bossShip", new Vector2(0.0f, 78.0f));
        }

        private void _newEvent(int i)
        {
            // Later events get shorter delays. On difficulty 2 at i = 40, tscale is 0.8, so the
            // delay is between 0.2 and 2.2 s. At i = 78 the lower bound is −0.56, and a negative
            // delay fires on the very next tick.
            float tscale = i * 0.02f;
            // Chooses which template and edge to spawn from. The switch handles values 0 through
            // 9.
            int ind = TorqueUtil.GetFastRandomInt(10);

            // Appends first, so index i exists for the assignments below. This works because
            // fillList calls this with i equal to the current count.
            eventList.Add(new SpawnTimeEvent());

            eventList[i].EventTime = TorqueUtil.GetFastRandomFloat() * _randTime + (_minTime -tscale);

            switch (ind)
            {
                case 0://left
                    eventList[i].SpawnObject = "spawn_3LD";
                    // Spawn positions are in world units. Side spawns use x = ±70 and a random y,
                    // and top and bottom spawns use y = ∓40 with a random x.
                    eventList[i].SpawnVector = new Vector2(-70, TorqueUtil.GetFastRandomInt(0, 25));
                    break;
                case 1://right
                    eventList[i].SpawnObject = "spawn_3RD";
                    eventList[i].SpawnVector = new Vector2(70, TorqueUtil.GetFastRandomInt(0, 25));
                    break;
                case 2://left
                    eventList[i].SpawnObject = "spawn_3LU";
                    eventList[i].SpawnVector = new Vector2(-70, TorqueUtil.GetFastRandomInt(-25, 0));
                    break;
                case 3://right
                    eventList[i].SpawnObject = "spawn_3RU";
                    eventList[i].SpawnVector = new Vector2(70, TorqueUtil.GetFastRandomInt(-25, 0));
                    break;
                case 4://Top
                    eventList[i].SpawnObject = "spawn_3TR";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(0, 60), -40);
                    break;
                case 5://Top
                    eventList[i].SpawnObject = "spawn_3TL";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(-60, 0), -40);
                    break;
                case 6://Bot
                    eventList[i].SpawnObject = "spawn_3BR";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(-60, 0), 40);
                    break;
                case 7://Bot
                    eventList[i].SpawnObject = "spawn_3BL";
                    eventList[i].SpawnVector = new Vector2(TorqueUtil.GetFastRandomInt(0, 60), 40);
                    break;
                case 8://left
                    eventList[i].SpawnObject = "spawn_2L";
                    // The two-ship side spawns always appear at a fixed height of 0.
                    eventList[i].SpawnVector = new Vector2(-67.5f, 0);
                    break;
                case 9://right
                    eventList[i].SpawnObject = "spawn_2R";
                    eventList[i].SpawnVector = new Vector2(67.5f, 0);
                    break;
            }
        }



        void popEvent()
        {
            // Looks up the template by name and spawns a clone, so the template itself stays in
            // the database for later events.
            T2DSceneObject spawned = (T2DSceneObject)TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>(eventList[_currentEvent].SpawnObject).Clone();

            spawned.Position = eventList[_currentEvent].SpawnVector;
            // Registering the clone adds it to the running scene.
            TorqueObjectDatabase.Instance.Register(spawned);



            // Resets the timer so the next event's delay counts from this spawn.
            _currentTime = 0.0f;
            _currentEvent++;
        }
    }
}
