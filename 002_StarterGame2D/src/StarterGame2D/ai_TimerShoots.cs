using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using GarageGames.Torque.XNA;
using Microsoft.Xna.Framework;

namespace StarterGame2D {
    /// <summary>
    /// Fires a clone of a projectile template at random intervals along the owner's heading.
    /// </summary>
    [TorqueXmlSchemaType()]
    public class ai_TimerShoots : TorqueComponent, ITickObject {
        #region Properties

        /// <summary>
        /// What is the scene object that this component is applied to?
        /// </summary>
        public T2DSceneObject SceneObject {
            get { return Owner as T2DSceneObject; }
        }

        private T2DSceneObject _projectile;
        public T2DSceneObject Projectile {
            get { return _projectile; }
            set { _projectile = value; }
        }

        private GameJunkCompnent.GameSounds _fireSound;

        /// <summary>
        /// How fast we fire
        /// </summary>
        private float _fireRate = 2;
        [TorqueXmlSchemaType(DefaultValue = "2")]
        public float FireRate {
            get { return _fireRate; }
            set { _fireRate = value; }
        }

        /// <summary>
        /// Time between individual ship shots
        /// </summary>
        private float _rateVariance = 1;
        [TorqueXmlSchemaType(DefaultValue = "1")]
        public float RateVariance {
            get { return _rateVariance; }
            set { _rateVariance = value; }
        }


        private float _projectileSpeed = 120;
        [TorqueXmlSchemaType(DefaultValue = "120")]
        public float ProjectileSpeed {
            get { return _projectileSpeed; }
            set { _projectileSpeed = value; }
        }

        private bool _enabled = true;

        [TorqueXmlSchemaType(DefaultValue = "true")]
        public bool Enabled {
            get { return _enabled; }
            set { _enabled = value; }
        }

        public GameJunkCompnent.GameSounds FireSound {
            get { return _fireSound; }
            set { _fireSound = value; }
        }

        #endregion

        #region ITickObject Members

        private T2DSceneObject _sceneObject;
        private float _currentTime = 0;
        private float _minTime = 0;
        private float _fireTime = 0;

        /// <summary>
        /// Half the size of the area the projectile may move in, centred on the shooter: 256 by 144
        /// in total.
        /// </summary>
        Vector2 newMax = new Vector2(128, 72);
        public virtual void ProcessTick(Move move, float dt) {
            if ( _enabled ) {
                _currentTime += dt;
                // The timer only runs while enabled, so turning it off pauses the countdown
                // instead of resetting it.
                if ( _currentTime > _fireTime ) {
                    _fire();
                }
            }
        }

        public virtual void InterpolateTick(float k) {
        }

        #endregion

        #region Copy, Register, Unregister, Interfaces

        public override void CopyTo(TorqueComponent obj) {
            base.CopyTo(obj);

            // Cast to our type
            ai_TimerShoots obj_shoot = obj as ai_TimerShoots;

            // Copy fields
            obj_shoot.Projectile = Projectile;
            obj_shoot.FireRate = FireRate;
            obj_shoot.RateVariance = RateVariance;
            obj_shoot.ProjectileSpeed = ProjectileSpeed;
            obj_shoot.FireSound = FireSound;
            obj_shoot.Enabled = Enabled;
        }

        protected override bool _OnRegister(TorqueObject owner) {
            // Make sure we are added to an object
            if(!base._OnRegister(owner)) return false;

            // Make sure we are only applied to T2DSceneObject
            if(!(owner is T2DSceneObject)) return false;

            // GET SCENE OBJECT
            _sceneObject = (T2DSceneObject)owner;
            _currentTime = 0;
            // set up the random sequence in the shooting
            _minTime = _fireRate - _rateVariance;
            _fireTime = _minTime + TorqueUtil.GetFastRandomFloat() * _rateVariance;

            // Add as tick object
            ProcessList.Instance.AddTickCallback(Owner, this);

            return true;
        }

        protected override void _OnUnregister() {
            base._OnUnregister();
        }

        protected override void _RegisterInterfaces(TorqueObject owner) {
            base._RegisterInterfaces(owner);
        }

        #endregion

        #region move functions
        /// <summary>
        /// The fire command to take care of creating a projectile
        /// </summary>
        private void _fire() {
            //Only fire if it is a legal projectile
            if ( _projectile != null ) {
                // Clone the projectile to generate a new one
                T2DSceneObject newProjectile = _projectile.Clone() as T2DSceneObject;
                // The world limit component is used without a null check, so the projectile
                // template must carry one.
                T2DWorldLimitComponent UWLC = newProjectile.Components.FindComponent<T2DWorldLimitComponent>();
                //Offset the position and the direction of the projectile for solid functioning
                newProjectile.Rotation = _sceneObject.Rotation;
                newProjectile.Position = _sceneObject.Position;
                //set the active area of the projectile
                UWLC.MoveLimitMin = SceneObject.Position - newMax;
                UWLC.MoveLimitMax = SceneObject.Position + newMax;
                // set the speed of the projectile
                newProjectile.Physics.Velocity = T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation) * _projectileSpeed;

                // Register with the database to put it in the game world
                TorqueObjectDatabase.Instance.Register(newProjectile);
                //play a good firing sound
                if ( _fireSound != GameJunkCompnent.GameSounds.None ) {
                    GameJunkCompnent.PlaySFX(_fireSound);
                }

                _currentTime = 0;
                // A new random gap is drawn after each shot, so shooters made from one template
                // drift out of step.
                _fireTime = _minTime + TorqueUtil.GetFastRandomFloat() * _rateVariance;
            }
        }

        #endregion
    }
}
