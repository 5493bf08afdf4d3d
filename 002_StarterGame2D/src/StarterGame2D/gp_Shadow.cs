using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using GarageGames.Torque.Core;
using GarageGames.Torque.GameUtil;
using GarageGames.Torque.Materials;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using GarageGames.Torque.XNA;
using GarageGames.Torque.Sim;


namespace StarterGame2D
{
    /// <summary>
    /// A class defining a custom TorqueComponent, which can be assigned
    /// to a SceneObject in the Torque C# Defined Object creation window.
    /// </summary>
    [TorqueXmlSchemaType]
    public class gp_Shadow : TorqueComponent, ITickObject
    {
        T2DSceneObject _sceneObject;
        T2DSceneObject _shadow;
        T2DSceneObject _ourShadow;

        float _angle;
        float _offset;
        float _percent;
        float _pc;

        Vector2 _shadPos;
        

        /// <summary>
        /// Get the owner of this component as a T2DSceneObject.
        /// </summary>
        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        /// <summary>
        /// Sets and gets the object that is cloned as the shadow.
        /// </summary>
        public T2DSceneObject Shadow
        {
            get { return _shadow; }
            set { _shadow = value; }
        }

        public float Angle
        {
            get { return _angle; }
            set { _angle = value; }
        }
        
        [TorqueXmlSchemaType(DefaultValue = "85")]   
        public float Percent
        {
            get { return _percent; }
            set { _percent = value; }
        }

        public float Offset
        {
            get { return _offset; }
            set { _offset = value; _shadPos = T2DVectorUtil.VectorFromAngle(_angle) * value; }
        }
           
        

        public virtual void ProcessTick(Move move, float dt)
        {
            _ourShadow.Position = _sceneObject.Position+_shadPos;
            _ourShadow.Rotation = _sceneObject.Rotation;
            _ourShadow.Visible = _sceneObject.Visible;
            _ourShadow.Size = _sceneObject.Size * _pc;
        }

        public virtual void InterpolateTick(float k)
        { }

        // See Advanced Game Programming 2D, pg. 25 for details on component copying.
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            gp_Shadow us = obj as gp_Shadow;
            us.Shadow = Shadow;            
            us.Angle = Angle;
            us.Percent = Percent;
            us.Offset = Offset;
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


            _sceneObject = (T2DSceneObject)owner;
            _ourShadow = (T2DSceneObject)_shadow.Clone();
            TorqueObjectDatabase.Instance.Register(_ourShadow);

            _shadPos = T2DVectorUtil.VectorFromAngle(_angle);
            _shadPos *= _offset;
            _pc=_percent * 0.01f;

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
            if(_ourShadow.IsRegistered)
                _ourShadow.MarkForDelete = true;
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
