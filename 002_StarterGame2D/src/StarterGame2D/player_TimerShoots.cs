/*
 * Fires projectiles automatically from its owner scene object on a fixed timer. Each tick adds the
 * elapsed time, and once that passes FireRate, _fire clones the Projectile template at the owner's
 * position and rotation. It sends the clone along the owner's facing at ProjectileSpeed, clamps it
 * to the camera's scene bounds and registers it. A ProjectileCount of 3 or 5 adds angled copies to
 * make a spread. The camera named "Camera" is looked up once at registration and must exist by
 * then.
 */
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Util;
using GarageGames.Torque.SceneGraph;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    [TorqueXmlSchemaType()]
    public class player_TimerShoots : TorqueComponent, ITickObject
    {
        /// <summary>
        /// When false the timer stops counting, so firing pauses without losing the time already
        /// counted.
        /// </summary>
        bool _enabled = true;
        Vector3 listenPos = Vector3.Zero;

        /// <summary>
        /// Returns the castSceneObject that this component is attached to
        /// Returns null if this component is currently unowned.
        /// </summary>
        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        private T2DSceneObject _sceneObject;
        private T2DSceneObject _projectile;
        private T2DSceneCamera _mainCamera;

        private float _fireRate;
        private int _projectileCount;
        private float _projectileSpeed;

        /// <summary>
        /// Seconds since the last shot; reset to zero in _OnRegister and after each shot in _fire.
        /// </summary>
        private float _currentTime;

        public virtual void ProcessTick(Move move, float dt)
        {
            if (_enabled)
            {
                _currentTime += dt;
                // The comparison is strict. With FireRate 2 and ticks of 0.5 seconds the total
                // reads 0.5, 1.0, 1.5, 2.0, 2.5, so the shot comes on the fifth tick. If no
                // Projectile is set, _fire does not reset the timer, so it is called again on
                // every tick until a template is set.
                if (_currentTime > _fireRate)
                    _fire();
            }
        }

        public virtual void InterpolateTick(float k)
        {
        }

        public T2DSceneObject Projectile
        {
            get { return _projectile; }
            set { _projectile = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "2")]
        public float FireRate
        {
            get { return _fireRate; }
            set { _fireRate = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "1")]
        public int ProjectileCount
        {
            get { return _projectileCount; }
            set { _projectileCount = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "120")]
        public float ProjectileSpeed
        {
            get { return _projectileSpeed; }
            set { _projectileSpeed = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "true")]
        public bool Enabled
        {
            get { return _enabled; }
            set { _enabled = value; }
        }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            // Copies every configurable property so that cloned owners fire the same way. The
            // elapsed time is not copied; it starts at zero when the clone registers.
            player_TimerShoots castObj = obj as player_TimerShoots;
            castObj.Projectile = Projectile;
            castObj.FireRate = FireRate;
            castObj.ProjectileCount = ProjectileCount;
            castObj.ProjectileSpeed = ProjectileSpeed;
            castObj.Enabled = Enabled;
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;

            if (!(owner is T2DSceneObject))
                return false;

            // The owner is cached so its position and rotation can be read at the moment of
            // firing.
            _sceneObject = (T2DSceneObject)owner;
            _mainCamera =
                TorqueObjectDatabase.Instance.FindObject<T2DSceneCamera>("Camera");
            _currentTime = 0;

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


        private void _fire()
        {
            if (_projectile != null)
            {
                // The template must carry a T2DWorldLimitComponent and physics, because both are
                // used below without null checks.
                T2DSceneObject newProjectile =
                    (T2DSceneObject)_projectile.Clone();

                T2DWorldLimitComponent worldLimit =
                    newProjectile.Components.FindComponent<T2DWorldLimitComponent>();

                newProjectile.Rotation = _sceneObject.Rotation;
                newProjectile.Position = _sceneObject.Position;
                // The limits come from the camera's scene extent at the moment of firing, not at
                // registration.
                worldLimit.MoveLimitMin = _mainCamera.SceneMin;
                worldLimit.MoveLimitMax = _mainCamera.SceneMax;

                newProjectile.Physics.Velocity =
                    T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation) *
                    _projectileSpeed;

                // The centre shot is registered first. The extra shots below are clones of it, so
                // they share its position, rotation and world limits and differ only in velocity.
                TorqueObjectDatabase.Instance.Register(newProjectile);

                // Any value other than 3 or 5, including the default 1, fires only the centre
                // shot. Case 3 adds shots at the owner's rotation plus and minus 5. Case 5 adds
                // plus and minus 3.5 and plus and minus 7, which makes five shots in all.
                switch (_projectileCount)
                {
                    case 3:
                        T2DSceneObject projOne = newProjectile.Clone() as T2DSceneObject;
                        projOne.Physics.Velocity =
                        T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation + 5) *
                            _projectileSpeed;
                        TorqueObjectDatabase.Instance.Register(projOne);

                        T2DSceneObject projTwo = newProjectile.Clone() as T2DSceneObject;
                        projTwo.Physics.Velocity =
                        T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation - 5) *
                            _projectileSpeed;
                        TorqueObjectDatabase.Instance.Register(projTwo);
                        break;
                    case 5:
                        T2DSceneObject projThree = newProjectile.Clone() as T2DSceneObject;
                        projThree.Physics.Velocity =
                        T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation + 3.5f) *
                            _projectileSpeed;
                        TorqueObjectDatabase.Instance.Register(projThree);

                        T2DSceneObject projFour = newProjectile.Clone() as T2DSceneObject;
                        projFour.Physics.Velocity =
                        T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation + 7) *
                            _projectileSpeed;
                        TorqueObjectDatabase.Instance.Register(projFour);

                        T2DSceneObject projFive = newProjectile.Clone() as T2DSceneObject;
                        projFive.Physics.Velocity =
                        T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation - 3.5f) *
                            _projectileSpeed;
                        TorqueObjectDatabase.Instance.Register(projFive);

                        T2DSceneObject projSix = newProjectile.Clone() as T2DSceneObject;
                        projSix.Physics.Velocity =
                        T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation - 7) *
                            _projectileSpeed;
                        TorqueObjectDatabase.Instance.Register(projSix);
                        break;
                }

                // Reset only after a shot has actually been fired.
                _currentTime = 0;
            }
        }
    }
}
