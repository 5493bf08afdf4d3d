using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using GarageGames.Torque.Core;
using GarageGames.Torque.Core.Xml;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    public class ai_SpawnOutside : TorqueComponent, ITickObject
    {
        #region SceneObject property

        /// <summary>
        /// Returns the owner as a T2DSceneObject.
        /// </summary>
        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        #endregion

        #region Data members

        // TorqueComponent interface:
        private T2DSceneObject _sceneObject;

        private T2DSceneObject _spawnTemplate;

        public T2DSceneObject SpawnTemplate {get{return _spawnTemplate;}set{_spawnTemplate=value;}}


        private T2DSceneObject _target;
        public T2DSceneObject Target { get { return _target; } set { _target = value; } }


        /// <summary>
        /// Time window arround when a spawn will happen.
        /// </summary>
        private float _spawnTime;
        [TorqueXmlSchemaType(DefaultValue = "2")]
        public float SpawnTime { get { return _spawnTime; } set { _spawnTime = value; } }

        /// <summary>
        /// Variance of time around <member>SpawnTime</member> when the next spawn should happen.
        /// </summary>
        private float _spawnVariance;
        [TorqueXmlSchemaType(DefaultValue = "1")]
        public float SpawnVariance { get { return _spawnVariance; } set { _spawnVariance = value; } }

        /// <summary>
        /// keeps track of how much time has elapsed
        /// </summary>
        private float _currentTime;

        /// <summary>
        /// Time to spawn
        /// </summary>
        private float _fireTime;

        /// <summary>
        /// Time minimum = SpawnTime - SpawnVariance;
        /// </summary>
        private float _minTime;

        /// <summary>
        /// Difference in time = SpawnVariance * 2; (used in random to determin time we can spawn.)
        /// </summary>
        private float _diffTime;

        /// <summary>
        /// The actual template spawned by this component
        /// </summary>
        /// 
        private T2DSceneObject _theSpawn;

        private Vector2 _tmpVect;

        /// <summary>
        /// False = spawning is off.  True = spawning is running.
        /// </summary>
        private bool _enable;
        [TorqueXmlSchemaType(DefaultValue = "false")]
        public bool Enable { get { return _enable; } set { _enable = value; } }

        #endregion

        #region ITickObject Methods
        public virtual void ProcessTick(Move move, float dt)
        {
            if (_enable)
            {
                //increment clock!
                _currentTime += dt;
                if (_currentTime > _fireTime)
                {
                    fireSpawn();
                }
            }

        }

        /// <summary>
        /// No cache interpolation, don't override
        /// </summary>
        /// <param name="k">The alpha value, normalized between 0 and 1, between the last tick and this tick, that we're rendering to. </param>
        public virtual void InterpolateTick(float k)
        {
        }
        #endregion

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            ai_SpawnOutside copy = obj as ai_SpawnOutside;
            copy.SpawnTemplate = SpawnTemplate;
            copy.Target = Target;
            copy.SpawnTime = SpawnTime;
            copy.SpawnVariance = SpawnVariance;
            copy.Enable = Enable;
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
            {
                return false;
            }

            //Pull some vars
            _sceneObject = (T2DSceneObject)owner;

            // The minimum delay is clamped at 0, so a variance larger than SpawnTime cannot
            // produce a negative delay. With the defaults of 2 and 1, spawns happen between 1 and
            // 3 seconds apart.
            _minTime = MathHelper.Max(0, _spawnTime - _spawnVariance);
            _diffTime = _spawnVariance * 2;
            // The first delay is drawn at registration, so SpawnTime and SpawnVariance must be set
            // before the component registers. Later changes to them are not picked up.
            _fireTime = _minTime + _diffTime * TorqueUtil.GetFastRandomFloat();


            // The tick callback is added even while Enable is false; ProcessTick only counts time
            // while spawning is enabled.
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

        /// <summary>
        /// This is where we make out babies.
        /// </summary>
        private void fireSpawn()
        {
            //create a random direction vector
            _tmpVect = T2DVectorUtil.VectorFromAngle(TorqueUtil.GetFastRandomInt(0, 360));
            //clone them, give a position and register it!

            _theSpawn = (T2DSceneObject)_spawnTemplate.Clone();
            // Spawns are placed on a circle of radius 75 around the target's current position, at
            // a whole-degree random angle. Both the template and the target must be set before the
            // first spawn.
            _theSpawn.Position = 75* _tmpVect + _target.Position;
            TorqueObjectDatabase.Instance.Register(_theSpawn);
            // A new delay is drawn and the clock is reset after every spawn, so at most one spawn
            // happens per tick.
            _fireTime = _minTime + _diffTime * TorqueUtil.GetFastRandomFloat();
            _currentTime = 0;
        }

    }
}
