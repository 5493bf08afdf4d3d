/*
 * Holds one timed spawn: a time, the name of the object to spawn, and a vector.
 */
using System;

using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    /// <summary>
    /// Comparing by EventTime lets List.Sort or Array.Sort order events from earliest to latest.
    /// </summary>
    class SpawnTimeEvent : IComparable<SpawnTimeEvent>
    {
        #region class properties

        float _eventTime;
        public float EventTime
        {
            get { return _eventTime; }
            set { _eventTime = value; }
        }

        string _spawnObject;
        public string SpawnObject
        {
            get { return _spawnObject; }
            set { _spawnObject = value; }
        }

        Vector2 _spawnVector;
        public Vector2 SpawnVector
        {
            get { return _spawnVector; }
            set { _spawnVector = value; }
        }
        #endregion
        #region class Methods

        public SpawnTimeEvent()
        {
            _eventTime = 0;
            _spawnObject = "";
            _spawnVector = Vector2.Zero;
        }
        public SpawnTimeEvent(float eventTime, string spawnObject, Vector2 spawnVector)
        {
            _eventTime = eventTime;
            _spawnObject = spawnObject;
            _spawnVector = spawnVector;
        }
        #endregion
        #region IComparable<SpawnTimeEvent> Members

        /// <summary>
        /// The comparison uses float.CompareTo, so for example 1.5 sorts before 3.0, and equal
        /// times compare as 0.
        /// </summary>
        public int CompareTo(SpawnTimeEvent rhs)
        {
            return EventTime.CompareTo(rhs.EventTime);
        }
        #endregion
    }
}
