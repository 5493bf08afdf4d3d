using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.XNA;

namespace StarterGame2D
{
    /// <summary>
    /// A weapon pick-up with the same blink and timeout as the bomb pick-up; on collision it runs
    /// the shared routine that adds weapons.
    /// </summary>
    [TorqueXmlSchemaType()]
    [TorqueXmlSchemaDependency(Type = typeof(T2DCollisionComponent))]
    public class gp_WeaponBonus : TorqueComponent, ITickObject
    {
        #region Properties

        /// <summary>
        /// What is the scene object that this component is applied to?
        /// </summary>
        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        private bool _deleteOnHit = true;

        private T2DSceneObject _projectile;
        public T2DSceneObject Projectile
        {
            get { return _projectile; }
            set { _projectile = value; }
        }

        /// <summary>
        /// Any of these values read on a collision is read by the shared routine, so all of them
        /// are copied in CopyTo.
        /// </summary>
        private int _projectileCount = 1;
        /// <summary>
        /// How much extra to add to the player
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue="1")]
        public int ProjectileCount
        {
            get { return _projectileCount; }
            set { _projectileCount = value; }
        }
        
        /// <summary>
        /// How fast we fire
        /// </summary>
        private float _fireRate = 2;
        [TorqueXmlSchemaType(DefaultValue = "2")]
        public float FireRate
        {
            get { return _fireRate; }
            set { _fireRate = value; }
        }

        private float _projectileSpeed = 120;
        [TorqueXmlSchemaType(DefaultValue = "120")]
        public float ProjectileSpeed
        {
            get { return _projectileSpeed; }
            set { _projectileSpeed = value; }
        }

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


        private int _fadeSeconds = 5;
        /// <summary>
        /// Time in seconds to fade away anyway
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "5")]
        public int FadeSeconds
        {
            get { return _fadeSeconds; }
            set { _fadeSeconds = value; }
        }
        #endregion

        #region ITickObject Members

        private T2DSceneObject _sceneObject;
        private float _currentTime = 0;
        private float _blinkLen = 0.3f;
        private float _blinkTime = 0;

        public virtual void ProcessTick(Move move, float dt)
        {
            _currentTime += dt;
            // make the object blink when it is getting close to timeout
            if (_currentTime >= _fadeSeconds - 3)
            {
                _blinkTime += dt;
                if (_blinkTime > _blinkLen)
                {
                    _sceneObject.Visible = !_sceneObject.Visible;
                    // The interval shrinks by dt at each toggle: at 60 ticks per second it goes
                    // 0.3, about 0.283, about 0.267 and so on, so the flashes get faster.
                    _blinkLen -= dt;
                    _blinkTime = 0;
                }
            }
            // clean up if it was not picked up
            if (_currentTime >= _fadeSeconds)
            {
                _sceneObject.MarkForDelete = true;
            }
            
        }

        public virtual void InterpolateTick(float k)
        {
        }

        #endregion

        #region Copy, Register, Unregister, Interfaces

        /// <summary>
        /// Every field is copied, including the projectile template, so a clone grants the same
        /// weapon.
        /// </summary>
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            // Cast to our type
            gp_WeaponBonus obj_bonus = obj as gp_WeaponBonus;

            // Copy fields
            obj_bonus.Projectile = Projectile;
            obj_bonus.ProjectileCount = ProjectileCount;
            obj_bonus.FireRate = FireRate;
            obj_bonus.ProjectileSpeed = ProjectileSpeed;
            obj_bonus.CollisionEffect = CollisionEffect;
            obj_bonus.PickupSound = PickupSound;
            obj_bonus.FadeSeconds = FadeSeconds;
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            // Make sure we are added to an object
            if (!base._OnRegister(owner)) return false;

            // Make sure we are only applied to T2DSceneObject
            if (!(owner is T2DSceneObject)) return false;

            // GET SCENE OBJECT
            _sceneObject = (T2DSceneObject)owner;

            //Check if we want to delet the object once something hits it.
            if (_deleteOnHit)
            {
                // KillCollision makes the pick-up disappear on touch, so it can only be collected
                // once.
                _sceneObject.Collision.ResolveCollision = T2DPhysicsComponent.KillCollision;
            }

            // Assigning the handler replaces any OnCollision already set on the owner's collision
            // component.
            _sceneObject.Collision.OnCollision = GameJunkCompnent.AddWeapons;

            // Add as tick object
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
