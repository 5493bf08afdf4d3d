/*
 * Steers its owner toward a target on each tick by overwriting the owner's physics velocity with
 * one aimed at the target's current position at Speed. Registration caches the owner and adds the
 * tick callback. Enable can stop the steering without unregistering the component.
 */
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    public class ai_MoveTowards : TorqueComponent, ITickObject
    {
        #region Vars

        /// <summary>
        /// Cached owner, set in _OnRegister; ProcessTick depends on it, so steering only happens
        /// after registration.
        /// </summary>
        T2DSceneObject _sceneObject;
        T2DSceneObject _target;
        float _speed;
        bool _enable = true;

        #endregion

        #region Properties

        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        /// <summary>
        /// Needs a value before ticking while Enable is true, because ProcessTick reads the
        /// target's position on every tick.
        /// </summary>
        public T2DSceneObject Target
        {
            get { return _target; }
            set { _target = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "10")]
        public float Speed
        {
            get { return _speed; }
            set { _speed = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "true")]
        public bool Enable
        {
            get { return _enable; }
            set { _enable = value; }
        }

        #endregion

        #region Update & References

        public virtual void ProcessTick(Move move, float dt)
        {
            // When disabled, the owner's current velocity is left untouched rather than zeroed.
            if (!_enable) return;
            _sceneObject.Physics.Velocity = T2DVectorUtil.VelocityFromTarget(_sceneObject.Position, _target.Position, _speed);
        }

        public virtual void InterpolateTick(float k)
        {
            // no-op
        }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            //set all the CopyTo fields to the copied object
            ai_MoveTowards comp = obj as ai_MoveTowards;
            // The clone shares the same Target object; its own _sceneObject is set when the clone
            // registers.
            comp.Target = Target;
            comp.Speed = Speed;
            comp.Enable = Enable;
        }

        #endregion

        #region Object Callbacks

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;

            _sceneObject = (T2DSceneObject)owner;

            //register as a tick object for updates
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
