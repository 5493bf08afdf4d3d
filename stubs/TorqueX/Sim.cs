// Stand-in for the Torque X engine's simulation (GarageGames.Torque.Sim): the process list that
// ticks components, the game-time schedule, players and their moves.
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using Microsoft.Xna.Framework;

namespace GarageGames.Torque.Sim
{
    /// <summary>A player's stick values for one tick: 0 left, 1 right.</summary>
    public class Move
    {
        public Vector2[] Sticks { get; } = new Vector2[2];
    }

    public interface ITickObject
    {
        void ProcessTick(Move move, float dt);
        void InterpolateTick(float k);
    }

    public class ProcessList
    {
        readonly List<KeyValuePair<TorqueObject, ITickObject>> _callbacks = new List<KeyValuePair<TorqueObject, ITickObject>>();
        readonly Move _noMove = new Move();

        public static ProcessList Instance { get; internal set; }

        public void AddTickCallback(TorqueObject owner, ITickObject obj)
        {
            _callbacks.Add(new KeyValuePair<TorqueObject, ITickObject>(owner, obj));
        }

        /// <summary>The database calls it when the owner is deleted: its callbacks end.</summary>
        internal void RemoveObject(TorqueObject owner)
        {
            _callbacks.RemoveAll(c => c.Key == owner);
        }

        /// <summary>Ticks every callback with dt in seconds; the player's control object gets the player's move.</summary>
        public void Tick(float dt)
        {
            foreach (KeyValuePair<TorqueObject, ITickObject> callback in _callbacks.ToArray())
            {
                if (callback.Key.MarkForDelete && !callback.Key.IsRegistered)
                    continue;
                Move move = PlayerManager.Instance.MoveOf(callback.Key) ?? _noMove;
                callback.Value.ProcessTick(move, dt);
            }
        }
    }

    public class ScheduledEventArguments : EventArgs
    {
    }

    public delegate void ScheduledEventDelegate(object sender, ScheduledEventArguments e);

    /// <summary>Timed callbacks on game time (Engine.GameTimeSchedule).</summary>
    public class EventSchedule
    {
        class Entry
        {
            public int Id;
            public double Due;
            public ScheduledEventDelegate Callback;
        }

        readonly List<Entry> _entries = new List<Entry>();
        double _nowMs;
        int _nextId = 1;

        /// <summary>Runs callback after ms of game time; returns the event's id.</summary>
        public int Schedule(int ms, ScheduledEventDelegate callback)
        {
            Entry entry = new Entry { Id = _nextId++, Due = _nowMs + ms, Callback = callback };
            _entries.Add(entry);
            return entry.Id;
        }

        public void Remove(int id)
        {
            _entries.RemoveAll(e => e.Id == id);
        }

        /// <summary>Moves game time on and runs the events now due, earliest first.</summary>
        public void Advance(double ms)
        {
            _nowMs += ms;
            while (true)
            {
                Entry next = null;
                foreach (Entry entry in _entries)
                    if (entry.Due <= _nowMs && (next == null || entry.Due < next.Due))
                        next = entry;
                if (next == null)
                    return;
                _entries.Remove(next);
                next.Callback(this, new ScheduledEventArguments());
            }
        }
    }

    public class Player
    {
        InputMap _inputMap;

        public TorqueObject ControlObject { get; set; }

        public Move Move { get; } = new Move();

        /// <summary>Setting it makes the map live: it is pushed, and the map it replaces is popped.</summary>
        public InputMap InputMap
        {
            get { return _inputMap; }
            set
            {
                if (_inputMap != null)
                    InputManager.Instance.PopInputMap(_inputMap);
                _inputMap = value;
                if (value != null)
                {
                    value.Player = this;
                    InputManager.Instance.PushInputMap(value);
                }
            }
        }
    }

    public class PlayerManager
    {
        readonly Player[] _players = { new Player(), new Player(), new Player(), new Player() };

        public static PlayerManager Instance { get; internal set; }

        public Player GetPlayer(int index)
        {
            return _players[index];
        }

        /// <summary>The move of the player controlling obj, or null.</summary>
        internal Move MoveOf(TorqueObject obj)
        {
            for (int i = 0; i < _players.Length; i++)
                if (_players[i].ControlObject == obj)
                    return _players[i].Move;
            return null;
        }
    }
}
