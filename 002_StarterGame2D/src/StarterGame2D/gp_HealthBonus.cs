using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;

namespace StarterGame2D
{
    /// <summary>
    /// Health pickup that restores hit points on collision, starts blinking three seconds before
    /// FadeSeconds and deletes itself at FadeSeconds.
    /// </summary>
    [TorqueXmlSchemaType]
    [TorqueXmlSchemaDependency(Type = typeof(T2DCollisionComponent))]
    public class gp_HealthBonus : TorqueComponent, ITickObject
    {
        #region Private Members
        private T2DSceneObject _sceneObject;
        private int _hitPoints;
        private T2DSceneObject _collisionEffect;
        private GameJunkCompnent.GameSounds _pickupSound;
        private int _fadeSeconds = 5;
        private float _currentTime;
        #endregion Private Members


        // Blink parameters
        private float _blinkLen = 0.3f; // how long the no-show part of a cycle

        /// <summary>
        /// Both blink fields are per instance and are not copied in CopyTo, so each clone blinks
        /// from its own starting values.
        /// </summary>
        private float _blinkTime;     // when looking for FadeSeconds, how long since last blink

        // Boolean - Do we delete ourselves after we hit something?
        private bool _deleteOnHit = true;


        #region Properties
        /// <summary>
        /// Returns the owning object as a T2DSceneObject.
        /// </summary>
        public T2DSceneObject SceneObject
        {
            get { return (base.Owner as T2DSceneObject); }
        }

        /// <summary>
        /// The number of hitpoints to restore
        /// </summary>
        [TorqueXmlSchemaType( DefaultValue = "1" )]
        public int HitPoints
        {
            get { return _hitPoints; }
            set { _hitPoints = value; }
        }

        /// <summary>
        /// The object to spawn on collision.
        /// </summary>
        public T2DSceneObject CollisionEffect
        {
            get { return _collisionEffect; }
            set { _collisionEffect = value; }
        }

        /// <summary>
        /// The sound to play when hit.
        /// </summary>
        public GameJunkCompnent.GameSounds PickupSound
        {
            get { return _pickupSound; }
            set { _pickupSound = value; }
        }
        /// <summary>
        /// The number of seconds it takes for this object to vanish
        /// </summary>
        [TorqueXmlSchemaType( DefaultValue = "5" )]
        public int FadeSeconds
        {
            get { return _fadeSeconds; }
            set { _fadeSeconds = value; }
        }
        #endregion Properties

        #region ITickObject Members

        public virtual void ProcessTick(Move move, float dt)
        {
            // Check to see if we're past our expiration date
            _currentTime += dt;

            // Three seconds before fading, start to blink
            if ( _currentTime >= ( _fadeSeconds - 3 ) )
            {
                _blinkTime += dt;

                if ( _blinkTime > _blinkLen )
                {
                    _sceneObject.Visible = !_sceneObject.Visible;
                    // Each toggle shortens the next interval by one tick, so the blinking speeds
                    // up as the pickup nears expiry.
                    _blinkLen -= dt;
                    _blinkTime = 0;
                }
            }


            if ( _currentTime >= _fadeSeconds )
            {
                _sceneObject.MarkForDelete = true;
            }
        } // ProcessTick()

        public virtual void InterpolateTick(float k)
        {
        }

        #endregion

        #region TorqueComponent Members

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            gp_HealthBonus bonus = ( obj as gp_HealthBonus );
            bonus.HitPoints = HitPoints;
            bonus.CollisionEffect = CollisionEffect;
            bonus.PickupSound = PickupSound;

            bonus.FadeSeconds = FadeSeconds;
  
        } // CopyTo()

        protected override bool _OnRegister(TorqueObject owner)
        {
            if ( !base._OnRegister( owner ) || !( owner is T2DSceneObject ) )
                return false;

            _sceneObject = (T2DSceneObject)owner;
            // Kill resolution removes the pickup when it hits something. AddHealth applies the
            // heal on that same collision.
            if ( _deleteOnHit )
                _sceneObject.Collision.ResolveCollision = T2DPhysicsComponent.KillCollision;
            _sceneObject.Collision.OnCollision = GameJunkCompnent.AddHealth;

            ProcessList.Instance.AddTickCallback( Owner, this );

            return true;
        } // _OnRegister()

        protected override void _OnUnregister()
        {
            base._OnUnregister();
        }

        protected override void _RegisterInterfaces(TorqueObject owner)
        {
            base._RegisterInterfaces(owner);
        }

        #endregion
    } // gp_HealthBonus
} //Namespace StarterGame2D
