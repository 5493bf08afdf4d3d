/*
 * Removes its owner scene object after a fixed lifetime. Registration stores the owner as a
 * T2DSceneObject and adds this component to the process list for ticks. Each tick then adds the
 * frame time to a running total and marks the owner for deletion once the total reaches
 * FadeSeconds. Registration must succeed before ticking starts, because the tick uses the stored
 * owner.
 */
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.XNA;

namespace StarterGame2D.GameKit.gameplay{
    [TorqueXmlSchemaType()]
    public class gp_FadeAway : TorqueComponent, ITickObject {
        #region Properties

        public T2DSceneObject SceneObject {
            get { return Owner as T2DSceneObject; }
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

        private T2DSceneObject _sceneObject;
        private float _currentTime = 0;

        #region ITickObject Members

        public virtual void ProcessTick(Move move, float dt) {
            // This is the elapsed seconds since ticking began. With dt of 1/60 and FadeSeconds 5,
            // the threshold is reached after about 300 ticks. A FadeSeconds of zero or less
            // deletes the owner on the first tick.
            _currentTime += dt;
            if ( _currentTime >= _fadeSeconds ) {
                _sceneObject.MarkForDelete = true;
            }
        }

        public virtual void InterpolateTick(float k) {
        }

        #endregion

        #region Copy, Register, Unregister, Interfaces

        /// <summary>
        /// Only FadeSeconds goes to the copy; the elapsed time is not copied.
        /// </summary>
        public override void CopyTo(TorqueComponent obj) {
            base.CopyTo(obj);

            // Cast to our type
            gp_FadeAway obj_fade = obj as gp_FadeAway;

            // Copy fields
            obj_fade.FadeSeconds = FadeSeconds;
        }

        protected override bool _OnRegister(TorqueObject owner) {
            // Make sure we are added to an object
            if(!base._OnRegister(owner)) return false;

            // Make sure we are only applied to T2DSceneObject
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
