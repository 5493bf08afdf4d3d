using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.XNA;

namespace StarterGame2D {
    /// <summary>
    /// A bomb pick-up that blinks before it times out, vanishes when touched and runs the shared
    /// blow-up routine on collision.
    /// </summary>
    [TorqueXmlSchemaType()]
    [TorqueXmlSchemaDependency(Type = typeof(T2DCollisionComponent))]
    public class gp_BombBonus : TorqueComponent, ITickObject {
        #region Properties

        /// <summary>
        /// What is the scene object that this component is applied to?
        /// </summary>
        public T2DSceneObject SceneObject {
            get { return Owner as T2DSceneObject; }
        }

        /// <summary>
        /// Always true and never set anywhere, so the kill-on-touch branch always runs.
        /// </summary>
        private bool _deleteOnHit = true;

        private T2DSceneObject _collisionEffect;
        public T2DSceneObject CollisionEffect {
            get { return _collisionEffect; }
            set { _collisionEffect = value; }
        }

        private GameJunkCompnent.GameSounds _pickupSound;
        public GameJunkCompnent.GameSounds PickupSound {
            get { return _pickupSound; }
            set { _pickupSound = value; }
        }


        private int _fadeSeconds = 5;
        /// <summary>
        /// Time in seconds to fade away anyway
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "5")]
        public int FadeSeconds {
            get { return _fadeSeconds; }
            set { _fadeSeconds = value; }
        }
        #endregion

        #region ITickObject Members

        private T2DSceneObject _sceneObject;
        private float _currentTime = 0;
        private float _blinkLen = 0.3f;
        private float _blinkTime = 0;


        public virtual void ProcessTick(Move move, float dt) {
            _currentTime += dt;
            // make the object blink when it is getting close to timeout
            if ( _currentTime >= _fadeSeconds - 3 ) {
                _blinkTime += dt;
                if(_blinkTime > _blinkLen) { 
                    _sceneObject.Visible = !_sceneObject.Visible;
                    // Each toggle shortens the next blink interval by one frame time, so the
                    // blinking speeds up as the timeout nears.
                    _blinkLen -= dt;
                    _blinkTime = 0;
               }
            }
            // clean up if it was not picked up
            if ( _currentTime >= _fadeSeconds ) {
                _sceneObject.MarkForDelete = true;
            }
            
            
        }

        public virtual void InterpolateTick(float k) {
        }

        #endregion

        #region Copy, Register, Unregister, Interfaces

        public override void CopyTo(TorqueComponent obj) {
            base.CopyTo(obj);

            // Cast to our type
            gp_BombBonus obj_bonus = obj as gp_BombBonus;

            // Copy fields
            obj_bonus.CollisionEffect = CollisionEffect;
            obj_bonus.PickupSound = PickupSound;
            obj_bonus.FadeSeconds = FadeSeconds;
        }

        protected override bool _OnRegister(TorqueObject owner) {
            // Make sure we are added to an object
            if(!base._OnRegister(owner)) return false;

            // Make sure we are only applied to T2DSceneObject
            if(!(owner is T2DSceneObject)) return false;

            // GET SCENE OBJECT
            _sceneObject = (T2DSceneObject)owner;

            //Check if the bonus should go away when you hit it
            if ( _deleteOnHit ) {
                // KillCollision removes the pick-up as soon as something touches it.
                _sceneObject.Collision.ResolveCollision = T2DPhysicsComponent.KillCollision;
            }
            _sceneObject.Collision.OnCollision = GameJunkCompnent.BlowUp;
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
    }
}
