using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using GarageGames.Torque.MathUtil;
using Microsoft.Xna.Framework;


namespace StarterGame2D
{
    /// <summary>
    /// Enemy turret that fires a cloned projectile along its own rotation at a randomized interval,
    /// counting time only while it is inside the camera's view.
    /// </summary>
    [TorqueXmlSchemaType]
    public class ai_TimerShoots_camera : TorqueComponent, ITickObject
    {
        #region Private Members
        private T2DSceneObject _sceneObject;
        private T2DSceneObject _projectile;
        private T2DSceneCamera _mainCamera;
        private GameJunkCompnent.GameSounds _fireSound;
        private float _fireRate;
        private float _rateVariance;
        private float _projectileSpeed;
        private float _currentTime;

        private float _minTime;
        private float _fireTime;
        private bool _enabled;
        #endregion Private Members

        #region Properties
        /// <summary>
        /// The owning object as a T2DSceneObject.
        /// </summary>
        public T2DSceneObject SceneObject
        {
            get { return (Owner as T2DSceneObject); }
        }

        /// <summary>
        /// The projectile that is created when this weapon fires.
        /// </summary>
        public T2DSceneObject Projectile
        {
            get { return _projectile; }
            set { _projectile = value; }
        }

        /// <summary>
        /// The time between each round 
        /// </summary>
        [TorqueXmlSchemaType( DefaultValue = "2" )]
        public float FireRate
        {
            get { return _fireRate; }
            set { _fireRate = value; }
        }

        /// <summary>
        /// gives a range value for the _fireRate
        /// </summary>
        [TorqueXmlSchemaType( DefaultValue = "1" )]
        public float  RateVariance
        {
            get { return _rateVariance; }
            set { _rateVariance = value; }
        }


        /// <summary>
        /// The velocity of a given projectile.
        /// (distance per second)
        /// </summary>
        [TorqueXmlSchemaType( DefaultValue = "120" )]
        public float ProjectileSpeed
        {
            get { return _projectileSpeed; }
            set { _projectileSpeed = value; }
        }

        /// <summary>
        /// Sound to play when firing a projectile.
        /// </summary>
        public GameJunkCompnent.GameSounds FireSound
        {
            get { return _fireSound; }
            set { _fireSound = value; }
        }

        /// <summary>
        /// If true, the weapon is ready to fire.
        /// </summary>
        [TorqueXmlSchemaType( DefaultValue = "true" )]
        public bool Enabled
        {
            get { return _enabled; }
            set { _enabled = value; }
        }
        #endregion Properties

        #region ITickObject Members

        /// <summary>
        /// Called once per tick.
        /// </summary>
        /// <param name="move">Move describes what the object has done in the past timeslice.</param>
        /// <param name="dt">The duration of this tick, in seconds.</param>
        public virtual void ProcessTick(Move move, float dt)
        {
            // The timer is frozen off screen, so a turret never fires, and never builds up a shot,
            // before it is visible.
            if ( _enabled && _onCamera())
            {
                _currentTime += dt;

                if ( _currentTime > _fireTime )
                {
                    _fire();
                }
            }
        }

        public virtual void InterpolateTick(float k)
        {
        }

        #endregion ITickObject Members


        #region TorqueComponent Members
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            ai_TimerShoots_camera weaponObj = ( obj as ai_TimerShoots_camera );

            weaponObj.Projectile = Projectile;
            weaponObj.FireRate = FireRate;
            weaponObj.RateVariance = RateVariance;
            weaponObj.ProjectileSpeed = ProjectileSpeed;
            weaponObj.FireSound = FireSound;
            weaponObj.Enabled = Enabled;
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if ( !base._OnRegister( owner ) || !( owner is T2DSceneObject ) )
                return false;

            _sceneObject = (T2DSceneObject)owner;
            // The camera must be registered under the name "Camera" before this turret registers.
            // Otherwise _onCamera fails on the first tick.
            _mainCamera = TorqueObjectDatabase.Instance.FindObject<T2DSceneCamera>( "Camera" );

            _currentTime = 0;
            // The interval falls between FireRate - RateVariance and FireRate. With the defaults
            // of 2 and 1 that is 1 to 2 seconds, not centred on FireRate.
            _minTime = _fireRate - _rateVariance;

            _fireTime = _minTime  + ( TorqueUtil.GetFastRandomFloat() * _rateVariance );


            ProcessList.Instance.AddTickCallback( Owner, this );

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
        #endregion TorqueComponent Members

        #region Private Methods

        private void _fire()
        {
            if ( _projectile != null )
            {
                // first, clone the projectile
                T2DSceneObject fire = _projectile.Clone() as T2DSceneObject;
                // The projectile template must carry a T2DWorldLimitComponent, because limitComp
                // is used without a null check.
                T2DWorldLimitComponent limitComp = fire.Components.FindComponent<T2DWorldLimitComponent>();

                // set the projectiles position and rotation to that of the weapon.
                fire.Rotation = _sceneObject.Rotation;
                fire.Position = _sceneObject.Position;

                // The projectile is limited to a 256 by 144 box centred on the firing turret.
                limitComp.MoveLimitMin = new Vector2( SceneObject.Position.X - 128f, SceneObject.Position.Y - 72f );
                limitComp.MoveLimitMax = new Vector2( SceneObject.Position.X + 128f, SceneObject.Position.Y + 72f );

                // apply the rotation to the velocity
                fire.Physics.Velocity = T2DVectorUtil.VectorFromAngle( _sceneObject.Rotation ) * _projectileSpeed;

                // register the fired object with TorqueObjectDatabase.
                TorqueObjectDatabase.Instance.Register( fire );

                // play the appropriate sound
                if (_fireSound != GameJunkCompnent.GameSounds.None)
                    GameJunkCompnent.PlaySFX(_fireSound);
                
                // reset the timer
                _currentTime = 0;
                // Each shot draws a new random interval, so turrets do not fire in lockstep.
                _fireTime = _minTime + ( TorqueUtil.GetFastRandomFloat() * _rateVariance );
            } // if
        } // _fire()

        /// <summary>
        /// The test uses strict bounds, so an object exactly on the view edge counts as off camera.
        /// </summary>
        private bool _onCamera(){
            if(_sceneObject.Position.X < _mainCamera.SceneMax.X && _sceneObject.Position.X > _mainCamera.SceneMin.X){
                if(_sceneObject.Position.Y < _mainCamera.SceneMax.Y && _sceneObject.Position.Y > _mainCamera.SceneMin.Y){
                    return true;
                }
            }
            return false;
        }

        #endregion Private Methods
    } // ai_TimerShoots_camera
} // Namespace StarterGame2D
