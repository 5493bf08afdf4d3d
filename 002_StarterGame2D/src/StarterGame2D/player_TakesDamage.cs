/*
 * Health component for a scene object. DoDamage subtracts hit points. On the hit that takes them
 * to zero or below, it adds Points to the game score, spawns a clone of the destruction effect at
 * the object's position and rotation, and marks the object for deletion. A non-lethal hit clones
 * the hit effect and mounts it on the object. Each tick also lowers a gamepad rumble level and
 * sends it to player 1's controller. CopyTo carries the configured properties over to clones made
 * from a template.
 */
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
    [TorqueXmlSchemaType]

    public class player_TakesDamage : TorqueComponent, ITickObject
    {
        #region Private Members
        /// <summary>
        /// Cached owner set in _OnRegister. DoDamage uses it, so damage must only be applied to a
        /// registered component.
        /// </summary>
        private T2DSceneObject _sceneObject;
        #endregion

        public T2DSceneObject SceneObject { get { return Owner as T2DSceneObject; } }

        // Friendly name for our property
        [TorqueXmlSchemaType(DefaultValue = "10")]
        public int HitPoints
        {
            get
            {
                return _hitPoints;
            }
            set
            {
                _hitPoints = value;
            }
        }

        [TorqueXmlSchemaType(DefaultValue = "0")]
        public int Points
        {
            get
            {
                return _points;
            }
            set
            {
                _points = value;
            }
        }

        public T2DSceneObject DestructionEffect
        {
            get { return _destructionEffect; }
            set { _destructionEffect = value; }
        }

        public T2DSceneObject HitEffect
        {
            get { return _hitEffect; }
            set { _hitEffect = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "")]
        public string DestructionSound
        {
            get { return _destructionSound; }
            set { _destructionSound = value; }
        }

        #region Private Properties and Members

        private int _hitPoints;
        private int _points = 0;
        private T2DSceneObject _destructionEffect;
        private T2DSceneObject _hitEffect;
        private string _destructionSound;
        /// <summary>
        /// Current rumble strength. Each tick lowers it by 0.05 until it reaches 0.
        /// </summary>
        private float _padRumble;

        #endregion

        public virtual void ProcessTick(Move move, float dt)
        {
            if(_padRumble > 0)
            {
                // The value steps down by 0.05 and never goes below 0. From 0.2 it takes four
                // ticks to reach 0. The second motor runs at half that strength.
                _padRumble = MathHelper.Max(_padRumble - 0.05f, 0.0f);
                InputManager.Instance.SetVibration(Game.Instance.Player1ControllerIndex, _padRumble, _padRumble/2.0f);
            }
        }

        public virtual void InterpolateTick(float k)
        {
        }




        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            // The target is cast to this type so the component-specific properties can be copied
            // over.
            player_TakesDamage dObj = obj as player_TakesDamage;

            dObj.HitPoints = HitPoints;
            dObj.Points = Points;
            dObj.DestructionEffect = DestructionEffect;
            dObj.HitEffect = HitEffect;
            dObj.DestructionSound = DestructionSound;

        }

        public void DoDamage(int value)
        {
            // Objects already at zero or fewer hit points ignore further damage, so points and
            // effects are awarded only once. With 10 HP, DoDamage(4) leaves 6 and shows the hit
            // effect. A later DoDamage(7) leaves −1 and destroys the object.
            if (_hitPoints > 0)
            {
                _hitPoints -= value;
                if (_hitPoints <= 0)
                {
                    // The score is added before any effect is spawned, and it is added even when
                    // no destruction effect is set.
                    Game.Instance.PlayerScore += _points;

                    if (_destructionEffect != null)
                    {
                        // The effect property holds a template, and each death spawns its own
                        // clone of it.
                        T2DSceneObject destructionEffect = (T2DSceneObject)_destructionEffect.Clone();
                        destructionEffect.Position = _sceneObject.Position;
                        destructionEffect.Rotation = _sceneObject.Rotation;
                        TorqueObjectDatabase.Instance.Register(destructionEffect);
                    }
                    // Deletion is flagged, not immediate, so the position and rotation read above
                    // are still valid.
                    _sceneObject.MarkForDelete = true;
                }
                else
                {
                    if (_hitEffect != null)
                    {
                        T2DSceneObject hitEffect = (T2DSceneObject)_hitEffect.Clone();
                        hitEffect.Position = _sceneObject.Position;
                        TorqueObjectDatabase.Instance.Register(hitEffect);
                        // Mounting after registration makes the hit effect follow the damaged
                        // object.
                        hitEffect.Mount(_sceneObject, null, true);
                    }           
                }
            }
        }


        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner)) return false;
            // Only scene-object owners are accepted, because DoDamage needs a position and
            // rotation.
            if (!(owner is T2DSceneObject)) return false;

            _sceneObject = owner as T2DSceneObject;

            // The tick callback is what decays the rumble level.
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

    }
}
