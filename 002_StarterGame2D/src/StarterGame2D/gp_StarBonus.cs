/*
 * Timed bonus star: while registered, it counts up elapsed time each tick, blinks at a shrinking
 * interval during its last three seconds, and marks its owner for deletion once FadeSeconds have
 * passed. Registration requires a T2DSceneObject owner, hooks its collision to
 * GameJunkCompnent.DoStars, installs KillCollision as the resolver, and adds the tick callback
 * that drives the timer.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;

using GarageGames.Torque.Core;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Platform;
using GarageGames.Torque.RenderManager;
using GarageGames.Torque.Sim;
using GarageGames.Torque.SceneGraph;
using GarageGames.Torque.Util;
using GarageGames.Torque.Materials;
using GarageGames.Torque.T2D;
#endregion

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    [TorqueXmlSchemaDependency(Type = typeof(T2DCollisionComponent))]
    public class gp_StarBonus : TorqueComponent, ITickObject
    {
        #region public properties

        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        

        private bool _deleteOnHit = true;
        private T2DSceneObject _collisionEffect;
        public T2DSceneObject CollisionEffect
        {
            get { return _collisionEffect; }
            set { _collisionEffect = value; }
        }

        private GameJunkCompnent.GameSounds _pickupSound;
        public GameJunkCompnent.GameSounds PickupSound
        {
            get { return _pickupSound; }
            set { _pickupSound = value; }
        }

        public enum StarType
        {
            Bronze = 0,
            Silver = 1,
            Gold = 2
        }

        private StarType _starColor = StarType.Bronze;
        public StarType StarColor
        {
            get { return _starColor; }
            set { _starColor = value; }
        }

        private int _fadeSeconds = 5;
        [TorqueXmlSchemaType(DefaultValue = "5")]
        public int FadeSeconds
        {
            get { return _fadeSeconds; }
            set { _fadeSeconds = value; }
        }
        #endregion

        private T2DSceneObject _sceneObject;
        /// <summary>
        /// _blinkLen is the current interval between visibility toggles. _currentTime and
        /// _blinkTime start at zero and count total lifetime and time since the last toggle.
        /// </summary>
        float _blinkLen = 0.3f, _currentTime, _blinkTime;

        public virtual void ProcessTick(Move move, float dt)
        {
            // if its time for this lil' star to die, then it should
            // start to; well, this is a life and a life has it's finality
            _currentTime += dt;

            // With the default of 5 seconds, blinking begins at 2 seconds; a FadeSeconds of 3 or
            // less makes it start on the first tick.
            if (_currentTime >= _fadeSeconds - 3)
            {
                _blinkTime += dt;

                if (_blinkTime > _blinkLen)
                {
                    _sceneObject.Visible = !_sceneObject.Visible;
                    // Each toggle shortens the next interval by that tick's dt, so the blinking
                    // speeds up; with dt of 1/60 s, the gap drops from 0.3 by about 0.017 per
                    // toggle.
                    _blinkLen -= dt;
                    _blinkTime = 0;
                }
            }

            if (_currentTime >= _fadeSeconds)
            {
                // Deletion is requested on the first tick at or past FadeSeconds, after that
                // tick's blink check.
                _sceneObject.MarkForDelete = true;
            }
        }

        public virtual void InterpolateTick(float k)
        {
        }

        /// <summary>
        /// Copies the configurable values onto a clone; obj must be a gp_StarBonus for the cast to
        /// succeed.
        /// </summary>
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            gp_StarBonus comp = obj as gp_StarBonus;

            comp.CollisionEffect = CollisionEffect;
            comp.PickupSound = PickupSound;
            comp.StarColor = StarColor;
            comp.FadeSeconds = FadeSeconds;
        }

        #region Registration

        /// <summary>
        /// Registers the component
        /// </summary>
        /// <param name="owner"></param>
        /// <returns></returns>
        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;

            // Make sure this object is a T2DSceneObject
            if (!(owner is T2DSceneObject))
                return false;

            _sceneObject = owner as T2DSceneObject;

            // _deleteOnHit starts true and nothing shown changes it, so KillCollision is installed
            // as the resolver.
            if (_deleteOnHit)
                _sceneObject.Collision.ResolveCollision = T2DPhysicsComponent.KillCollision;

            _sceneObject.Collision.OnCollision = GameJunkCompnent.DoStars;

            // Without this callback, ProcessTick never runs and the star would neither blink nor
            // expire.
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
    }
}
