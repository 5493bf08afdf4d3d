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
    [TorqueXmlSchemaType]
    public class ai_ArcForward : TorqueComponent, ITickObject
    {
        /// <summary>
        /// Moves the owner forward along its facing while turning at a fixed rate, so a constant
        /// RotateSpeed traces a circular arc.
        /// </summary>
        T2DSceneObject _sceneObject;

        float _rotateSpeed;
        float _rotateOffset;
        float _speed;

        /// <summary>
        /// Get the owner of this component as a T2DSceneObject.
        /// </summary>
        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        [TorqueXmlSchemaType(DefaultValue = "90")]
        public float RotateSpeed
        {
            get { return _rotateSpeed; }
            set
            {
                _rotateSpeed = value;
            }
        }
        [TorqueXmlSchemaType(DefaultValue = "0")]
        public float RotateOffset
        {
            get { return _rotateOffset; }
            set
            {
                _rotateOffset = value;
            }
        }
        [TorqueXmlSchemaType(DefaultValue = "0")]
        public float Speed
        {
            get { return _speed; }
            set
            {
                _speed = value;
            }
        }

        bool _enable=true;
        [TorqueXmlSchemaType(DefaultValue = "true")]
        public bool Enable
        {
            get { return _enable; }
            set { _enable = value; } 
        }
        

        /// <summary>
        /// Rotation is in degrees; with RotateSpeed 90 and Speed 50 the object turns a quarter
        /// circle each second at 50 units per second. While Enable is false the owner is left
        /// as it is.
        /// </summary>
        public virtual void ProcessTick(Move move, float dt)
        {
            if (!_enable) return;
            _sceneObject.Rotation += _rotateSpeed * dt;
            _sceneObject.Physics.Velocity = T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation) * _speed;
        }

        public virtual void InterpolateTick(float k)
        { }

        // See Advanced Game Programming 2D, pg. 25 for details on component copying.
        public override void CopyTo(TorqueComponent obj)
        {
            // Enable and all tuning values must be copied, or clones made from a template lose
            // their settings.
            base.CopyTo(obj);
            ai_ArcForward us = obj as ai_ArcForward;
            us.RotateSpeed = RotateSpeed;
            us.RotateOffset = RotateOffset;
            us.Speed = Speed;
            us.Enable = Enable;
        }

        /// <summary>
        /// Registers a component with a scene object.
        /// </summary>
        /// <param name="owner">Object this component is being registered with.</param>
        /// <returns>Returns true if registration succeeds.</returns>
        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;
            // RotateOffset sets only the starting heading; after this, ProcessTick adds to
            // Rotation every tick.
            _sceneObject = (T2DSceneObject)owner;
            _sceneObject.Rotation = _rotateOffset;
            // Registers for ticks against Owner, so the callback lives as long as the owner
            // object.
            ProcessList.Instance.AddTickCallback(Owner, this);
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
            
        }
    }
}
