/*
 * Drives its owner through a timed turn. Registration sets the starting rotation to StepOneAngle
 * and adds the component to the tick list. Each tick then advances a clock and turns the owner at
 * RotateSpeed while the clock lies strictly between StepOneTime and StepTwoTime. It also sets the
 * velocity along the current heading at Speed, rewriting it from the heading every tick. CopyTo
 * copies the settings but not the elapsed time.
 */
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.XNA;
using Microsoft.Xna.Framework;

namespace StarterGame2D {
    [TorqueXmlSchemaType()]
    public class ai_Loops : TorqueComponent, ITickObject {
        #region Properties
        /// <summary>
        /// What is the scene object that this component is applied to?
        /// </summary>
        public T2DSceneObject SceneObject {
            get { return Owner as T2DSceneObject; }
        }

        private float _stepOneTime;
        /// <summary>
        /// Initial time stamp to rotate.
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "1")]
        public float StepOneTime {
            get { return _stepOneTime; }
            set { _stepOneTime = value; }
        }

        private float _stepOneAngle;
        /// <summary>
        /// Initial angle to start with
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "1")]
        public float StepOneAngle {
            get { return _stepOneAngle; }
            set { _stepOneAngle = value; }
        }


        private float _stepTwoTime;
        /// <summary>
        /// Second time stamp to rotate
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "1")]
        public float StepTwoTime {
            get { return _stepTwoTime; }
            set { _stepTwoTime = value; }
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


        private float _speed = 0;
        /// <summary>
        /// Forward speed.
        /// </summary>
        [TorqueXmlSchemaType(DefaultValue = "0")]
        public float Speed {
            get { return _speed; }
            set { _speed = value; }
        }

        #endregion

        #region ITickObject Members

        private T2DSceneObject _sceneObject;
        private float _currentTime = 0;


        public virtual void ProcessTick(Move move, float dt) {
            _currentTime += dt;
            // Both bounds are exclusive. With StepOneTime 1, StepTwoTime 3 and dt 0.5, the turn
            // runs on the ticks where the clock reads 1.5, 2 and 2.5. If StepTwoTime is not above
            // StepOneTime, no turning happens.
            if ( _currentTime > _stepOneTime && _currentTime < _stepTwoTime ) {
                // Rotation grows by RotateSpeed times dt, so 90 per second at dt 0.5 adds 45 each
                // tick.
                _sceneObject.Rotation += _rotateSpeed * dt;
            }
            // Velocity is rebuilt from the heading each tick, so Speed 0 holds the owner still and
            // any velocity set elsewhere is overwritten.
            _sceneObject.Physics.Velocity = T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation) * _speed;
        }

        public virtual void InterpolateTick(float k) {
        }

        #endregion

        #region Copy, Register, Unregister, Interfaces

        public override void CopyTo(TorqueComponent obj) {
            base.CopyTo(obj);

            // Cast to our type
            ai_Loops obj_loops = obj as ai_Loops;

            // Copy fields
            obj_loops.StepOneTime = StepOneTime;
            obj_loops.StepOneAngle = StepOneAngle;
            obj_loops.StepTwoTime = StepTwoTime;
            obj_loops.RotateSpeed = RotateSpeed;
            obj_loops.Speed = Speed;
        }

        /// <summary>
        /// StepOneAngle is applied once here at registration, so it only sets the heading the owner
        /// starts with.
        /// </summary>
        protected override bool _OnRegister(TorqueObject owner) {
            if(!base._OnRegister(owner)) return false;

            // Make sure we are only applied to T2DSceneObject
            if(!(owner is T2DSceneObject)) return false;

            // GET SCENE OBJECT
            _sceneObject = (T2DSceneObject)owner;

            //Setup the initial rotation
            _sceneObject.Rotation = _stepOneAngle;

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
