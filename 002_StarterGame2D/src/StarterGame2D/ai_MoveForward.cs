using System;
using System.Collections.Generic;
using System.Linq;

using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;   // 2D Namespace
using GarageGames.Torque.Util;
using GarageGames.Torque.MathUtil;
using GarageGames;

using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    /// <summary>
    /// Drives the owner in a straight line along its rotation at Speed. It needs a physics
    /// component, which the schema dependency declares.
    /// </summary>
    [TorqueXmlSchemaType]
    [TorqueXmlSchemaDependency(Type = typeof(T2DPhysicsComponent)) ]
    public class ai_MoveForward : TorqueComponent, ITickObject
    {
        #region Private Members
        private T2DSceneObject _sceneObject;
        private float          _angle;
        #endregion

        /// <summary>
        /// Velocity is recomputed from the current rotation every tick, so anything that rotates
        /// the object also steers it. Outside changes to velocity are overwritten.
        /// </summary>
        public T2DSceneObject SceneObject { get { return Owner as T2DSceneObject; } }

        // Friendly name for our property
        [TorqueXmlSchemaType(DefaultValue = "10")]
        public float Speed
        {
            get
            {
                return _speed;
            }
            set
            {
                _speed = value;
            }
        }

        /// <summary>
        /// Applied as the object's rotation only once, on register. Changing Angle afterwards has
        /// no effect on movement.
        /// </summary>
        public float Angle
        {
            get
            {
                return _angle;
            }
            set
            {
                _angle = value;
            }
        }

        #region Private Properties and Members

        private float _speed;

        #endregion

        //Run every tick, good for checking and setting things every game tick
        public virtual void ProcessTick(Move move, float dt)
        {
            //MoveForward
            _sceneObject.Physics.Velocity = T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation) * _speed;
        }

        //Run every frame to inerpote and ease thinks, good for smoothing things to look good
        public virtual void InterpolateTick(float k)
        {
        }

        //This is a command used by the game to copy settings from one component to another
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);                           // Call the default, essentially the properties above
            ai_MoveForward dObj = obj as ai_MoveForward;  // cast our variable object to our object

            dObj.Speed = Speed;
            dObj.Angle = Angle;
        }

        //This is called as an object loads, once for each component it loaded
        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner)) return false;

            //cast
            if (!(owner is T2DSceneObject)) return false;
            // Rotation is set before the velocity is computed, so the first frame already moves in
            // the configured direction.
            _sceneObject = owner as T2DSceneObject;

            // apply direction and velocity
            _sceneObject.Rotation = _angle;
            _sceneObject.Physics.Velocity = T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation) * _speed;

            //Register for Tick
            ProcessList.Instance.AddTickCallback(Owner, this);

            return true;
        }

        //This is seems to be called for each object when it is removed
        protected override void _OnUnregister()
        {
            base._OnUnregister();
        }

        //This is called as an object loads, once for each interface the object says it has
        protected override void _RegisterInterfaces(TorqueObject owner)
        {
            base._RegisterInterfaces(owner);
        }


        /// <summary>
        /// Wraps the difference into the range -180 to 180. For example, from 350 to 10 gives 20,
        /// not -340.
        /// </summary>
        private float angleDiff(float firstAngle, float secondAngle)
        {
        float difference = secondAngle - firstAngle;
        while (difference < -180) difference += 360;
        while (difference > 180) difference -= 360;
        return difference;
        }

    }
}
