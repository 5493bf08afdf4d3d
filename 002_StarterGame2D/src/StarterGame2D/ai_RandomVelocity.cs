using System;
using Microsoft.Xna.Framework;
using GarageGames.Torque.Core;
using GarageGames.Torque.GameUtil;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using GarageGames.Torque.XNA;
using GarageGames.Torque.Sim;

using GarageGames.Torque.Core.Xml;
using GarageGames.Torque.Materials;

namespace StarterGame2D
{
    /// <summary>
    /// A class defining a custom TorqueComponent, which can be assigned
    /// to a SceneObject in the Torque C# Defined Object creation window.
    /// </summary>
    [TorqueXmlSchemaDependency(Type = typeof(T2DPhysicsComponent))]
    [TorqueXmlSchemaType]
    public class ai_RandomVelocity : TorqueComponent
    {
        /// <summary>
        /// One-shot random launch: on register it picks a heading, speed and spin, and after that
        /// only the physics component moves the object.
        /// </summary>
        T2DSceneObject _sceneObject;

        private float _minAngle;
        private float _maxAngle;
        private float _minSpeed;
        private float _maxSpeed;
        private float _minRotationSpeed;
        private float _maxRotationSpeed;

        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        [TorqueXmlSchemaType(DefaultValue = "0")]
        public float MinAngle
        {
            get { return _minAngle; }
            set { _minAngle = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "360")]
        public float MaxAngle
        {
            get { return _maxAngle; }
            set { _maxAngle = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "10")]
        public float MinSpeed
        {
            get { return _minSpeed; }
            set { _minSpeed = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "25")]
        public float MaxSpeed
        {
            get { return _maxSpeed; }
            set { _maxSpeed = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "-90")]
        public float MinRotationSpeed
        {
            get { return _minRotationSpeed; }
            set { _minRotationSpeed = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "90")]
        public float MaxRotationSpeed
        {
            get { return _maxRotationSpeed; }
            set { _maxRotationSpeed = value; }
        }

        // See Advanced Game Programming 2D, pg. 25 for details on component copying.
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            ai_RandomVelocity us = obj as ai_RandomVelocity;
            us.MinAngle = MinAngle;
            us.MaxAngle = MaxAngle;
            us.MinSpeed = MinSpeed;
            us.MaxSpeed = MaxSpeed;
            us.MinRotationSpeed = MinRotationSpeed;
            us.MaxRotationSpeed = MaxRotationSpeed;
        }


        /// <summary>
        /// Registers a component with a scene object.
        /// </summary>
        /// <param name="owner">Object this component is being registered with.</param>
        /// <returns>Returns true if registration succeeds.</returns>
        protected override bool _OnRegister(TorqueObject owner)
        {
            // Depends on the owner having a T2DPhysicsComponent, as the schema dependency
            // declares; Physics is used below without a null check.
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;

            _sceneObject = (T2DSceneObject)owner;
            // A single random value drives angle, speed and spin together, so they are correlated:
            // a value of 0.5 with the defaults gives 180 degrees, speed 17.5 and spin 90.
            float rand = TorqueUtil.GetFastRandomFloat();

            // With min greater than max the same formula still works, running the range in
            // reverse.
            _sceneObject.Rotation = (((_maxAngle - _minAngle) * rand) + _minAngle);

            Vector2 vec= T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation);
            // Velocity is set along the chosen rotation, so the object travels the way it faces.
            float speed=((_maxSpeed - _minSpeed) * rand) + _minSpeed;
            _sceneObject.Physics.VelocityX = vec.X*speed;
            _sceneObject.Physics.VelocityY = vec.Y*speed;
            
            // Like angle and speed, the spin runs from its minimum to its maximum: -90 to 90 with
            // the defaults.
            _sceneObject.Physics.AngularVelocity = ((_maxRotationSpeed-_minRotationSpeed) * rand) + _minRotationSpeed;

            return true;
        }

        /// <summary>
        /// Called on unregistering this component from its owner.
        /// </summary>
        protected override void _OnUnregister()
        {
            // Always call the base class after your start of _OnUnregister().
            base._OnUnregister();
        }


        /// <summary>
        /// Called when an object is being registered or unregistered, used to define a component's
        /// needed interfaces.
        /// </summary>
        /// <param name="owner">Object this component is registering interfaces with.</param>
        protected override void _RegisterInterfaces(TorqueObject owner)
        {
            base._RegisterInterfaces(owner);

            // If you wish your component to act on its owner's behalf as this type, register your component here.
            // You may call owner.RegisterCachedInterface(...) to register your component as a different type
            // as well.
        }
    }
}
