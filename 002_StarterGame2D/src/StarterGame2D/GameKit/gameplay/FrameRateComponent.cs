/*
 * Publishes a frame-rate figure to the game on every simulation tick. Once registered on a
 * T2DSceneObject, it adds itself as a tick callback. Each ProcessTick turns the tick's elapsed
 * seconds into a whole-number rate and stores it on Game.Instance.FrameRate.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;

namespace StarterGame2D.GameKit.gameplay
{
    [TorqueXmlSchemaType]
    public class FrameRateComponent : TorqueComponent, ITickObject
    {
        #region Properties

        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        #endregion

        #region Update & References

        public virtual void ProcessTick(Move move, float dt)
        {
            // The rate is the reciprocal of the step, truncated by the int cast: dt = 0.0166 gives
            // 60.24, which is stored as 60.
            Game.Instance.FrameRate = (int)(1 / dt);
        }

        public virtual void InterpolateTick(float k)
        {
            // no-op
        }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
        }

        #endregion

        #region Object Callbacks

        protected override bool _OnRegister(TorqueObject owner)
        {
            // Owners that are not T2DSceneObject are refused, so no tick callback is ever added
            // for them.
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;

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
