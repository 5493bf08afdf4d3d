using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.T2D;

namespace StarterGame2D {
    /// <summary>
    /// Relies on the collision component named in the dependency attribute and hands its collision
    /// handling to the shared damage routine.
    /// </summary>
    [TorqueXmlSchemaType()]
    [TorqueXmlSchemaDependency(Type = typeof(T2DCollisionComponent))]
    public class gp_DealsDamage : TorqueComponent {
        #region Properties

        public T2DSceneObject SceneObject {
            get { return Owner as T2DSceneObject; }
        }


        private int _hitPoints;
        /// <summary>
        /// How many hit points this SceneObject has.
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "1")]
        public int HitPoints {
            get { return _hitPoints; }
            set { _hitPoints = value; }
        }


        /// <summary>
        /// Not marked with the schema attribute, so it is set in code or by CopyTo rather than from
        /// XML defaults.
        /// </summary>
        private T2DSceneObject _collisionEffect;
        public T2DSceneObject CollisionEffect {
            get { return _collisionEffect; }
            set { _collisionEffect = value; }
        }

        #endregion

        #region Copy, Register, Unregister, Interfaces

        /// <summary>
        /// Both values are copied so each clone deals the same damage and uses the same effect.
        /// </summary>
        public override void CopyTo(TorqueComponent obj) {
            base.CopyTo(obj);

            // Cast to our type
            gp_DealsDamage obj_damage = obj as gp_DealsDamage;

            // Copy fields
            obj_damage.HitPoints = HitPoints;
            obj_damage.CollisionEffect = CollisionEffect;
        }

        protected override bool _OnRegister(TorqueObject owner) {
            // Make sure we are added to an object
            if(!base._OnRegister(owner)) return false;

            // Make sure we are only applied to T2DSceneObject
            if(!(owner is T2DSceneObject)) return false;

            // Look for the T2DCollisionComponent
            T2DCollisionComponent CC = Owner.Components.FindComponent<T2DCollisionComponent>();

            //Update the collision component to check for damage if you hit.
            CC.OnCollision = GameJunkCompnent.DoDamage;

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
