using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.XNA;

namespace StarterGame2D {
    /// <summary>
    /// Turns the owner toward a target at a fixed rate each tick while Enable is true.
    /// </summary>
    [TorqueXmlSchemaType()]
    public class ai_FaceObject : TorqueComponent, ITickObject {
        #region Properties

        /// <summary>
        /// What is the scene object that this component is applied to?
        /// </summary>
        public T2DSceneObject SceneObject {
            get { return Owner as T2DSceneObject; }
        }

        private T2DSceneObject _target;
        public T2DSceneObject Target {
            get { return _target; }
            set { _target = value; }
        }

        private bool _enable = true;
        [TorqueXmlSchemaType(DefaultValue = "true")]
        public bool Enable {
            get { return _enable; }
            set { _enable = value; }
        }

        private float _rotateSpeed;
        /// <summary>
        /// How fast to rotate
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "90")]
        public float RotateSpeed {
            get { return _rotateSpeed; }
            set { _rotateSpeed = value; }
        }

        private float _rotateOffset;
        /// <summary>
        /// Offset added to the rotation when facing the target
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "0")]
        public float RotateOffset {
            get { return _rotateOffset; }
            set { _rotateOffset = value; }
        }

        #endregion

        #region ITickObject Members

        private T2DSceneObject _sceneObject;

        

        public virtual void ProcessTick(Move move, float dt) {
            if ( !_enable ) return;
            // Target is read without a null check, so it must be set before the first tick.
            float ang = T2DVectorUtil.AngleFromTarget(_sceneObject.Position, _target.Position);
            // The offset is added to the current rotation, so a sprite drawn facing a different
            // way can still point at the target.
            float headingDiff = angleDiff(ang, _sceneObject.Rotation + _rotateOffset);
            // The sign of the wrapped difference picks the shorter way round: positive turns the
            // object back and negative turns it forward.
            if ( headingDiff > 0 ) {
                // A full step is taken each tick, so near the target the heading overshoots and
                // swings back and forth by up to RotateSpeed times dt.
                _sceneObject.Rotation += -_rotateSpeed * dt;
            }
            if ( headingDiff < 0 ) {
                _sceneObject.Rotation += _rotateSpeed * dt;
            }
        }

        public virtual void InterpolateTick(float k) {
        }

        #endregion

        #region Copy, Register, Unregister, Interfaces

        /// <summary>
        /// Difference between two angles, wrapped to the range -180 to 180
        /// </summary>
        private float angleDiff(float firstAngle,float secondAngle)
        {
            float difference = secondAngle - firstAngle;
            // Wrapping keeps the result within -180 to 180; for example 350 minus 10 gives 340,
            // which becomes -20, the short way round.
            while (difference < -180)
            {
                difference += 360;
            }

            while (difference > 180)
            {
                difference -= 360;
            }

            return  difference;
        }


        public override void CopyTo(TorqueComponent obj) {
            base.CopyTo(obj);

            // Cast to our type
            ai_FaceObject obj_towards = obj as ai_FaceObject;

            // Copy fields
            obj_towards.Target = Target;
            obj_towards.RotateSpeed = RotateSpeed;
            obj_towards.RotateOffset = RotateOffset;
            obj_towards.Enable = Enable;
        }

        protected override bool _OnRegister(TorqueObject owner) {
            if(!base._OnRegister(owner)) return false;

            // Ensure we are only applied to T2DSceneObject(s)
            if(!(owner is T2DSceneObject)) return false;

            // GET SCENE OBJECT
            _sceneObject = (T2DSceneObject)owner;

            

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
