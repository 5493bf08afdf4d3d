/*
 * Component that launches its owner once, when registered: it sets the scene object's rotation to
 * FireAngle and its velocity to a vector along Angle scaled by Speed. The schema attribute
 * declares a dependency on T2DPhysicsComponent, which is where the velocity is written. Nothing
 * after registration touches the velocity again, so the object keeps its motion only as long as
 * other code leaves it alone. The direction of motion and the facing are set separately, so an
 * object can move one way while pointing another.
 */
using GarageGames.Torque.Util;
using GarageGames.Torque.T2D;
namespace StarterGame2D
{
    using GarageGames.Torque.Core;
    using GarageGames.Torque.GUI;

    
    [TorqueXmlSchemaType, TorqueXmlSchemaDependency(Type = typeof(T2DPhysicsComponent))]
    public class ai_DirectVelocity : TorqueComponent
    {
        
        private T2DSceneObject _sceneObject;

        private float _angle;
        private float _fireAngle = 0;
        private float _speed;

        public T2DSceneObject SceneObject
        {
            get { return this.Owner as T2DSceneObject; }
        }

        [TorqueXmlSchemaType(DefaultValue = "0")]
        public float Angle
        {
            get { return _angle; }
            set { _angle = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "0")]
        public float FireAngle
        {
            get { return _fireAngle; }
            set { _fireAngle = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "10")]
        public float Speed
        {
            get { return _speed; }
            set { _speed = value; }
        }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            ai_DirectVelocity component = obj as ai_DirectVelocity;

            // The settings are copied so that a clone made from a template launches with the same
            // angle, facing and speed.
            component.Angle = this.Angle;    
            component.FireAngle = this.FireAngle;    
            component.Speed = this.Speed;

        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;

            // Refuses to register on anything that is not a 2D scene object, since both the
            // rotation and the physics velocity below need one.
            if (owner is T2DSceneObject == false)
                return false;

            _sceneObject = owner as T2DSceneObject;
            _sceneObject.Rotation = _fireAngle;
            // The unit vector from Angle is scaled by Speed. For example, Speed 10 gives a
            // velocity of length 10 in that direction.
            _sceneObject.Physics.Velocity = T2DVectorUtil.VectorFromAngle(_angle) * _speed;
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
    }
}
