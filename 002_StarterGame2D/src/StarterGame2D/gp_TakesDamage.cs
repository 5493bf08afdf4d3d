/*
 * Gives a scene object hit points and handles damage and healing. DoDamage subtracts damage only
 * while the object is alive and visible. For the player it also sets controller vibration and the
 * hero's rumble. On a lethal hit it adds Points to the score, spawns the destruction effect and
 * sound, and, for anything but the player, drops prizes and marks the owner for deletion. On a hit
 * that leaves it alive, it clones the on-hit effect every time and mounts hit effects 1 to 3 at
 * most once each. Effects 2 and 3 wait until hit points fall below 70% and 35% of the hit points
 * held at registration.
 */
using System;

using System.Collections.Generic;

using GarageGames.Torque.Core;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    [TorqueXmlSchemaType()]
    public class gp_TakesDamage : TorqueComponent
    {
        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }
        /// <summary>
        /// Set in _OnRegister, so DoDamage and AddHealth need the component to be registered first.
        /// </summary>
        T2DSceneObject _sceneObject = null;
        
        private int _hitPoints;

        [TorqueXmlSchemaType(DefaultValue = "10")]
        public int HitPoints
        {
            get { return _hitPoints; }
            set { _hitPoints = value; }
        }

        /// <summary>
        /// Only AddHealth uses this, as its upper bound. Neither the registration nor the damage
        /// thresholds read it.
        /// </summary>
        int _maxHitPoints;
        [TorqueXmlSchemaType(DefaultValue = "10")]
        public int MaxHitPoints
        {
            get { return _maxHitPoints; }
            set
            {
                _maxHitPoints = value;
            }
        }

        int _points = 0;

        [TorqueXmlSchemaType(DefaultValue = "0")]
        public int Points
        {
            get { return _points; }
            set { _points = value; }
        }

        /// <summary>
        /// _destructionEffect is the template, and _localDE holds the most recent clone made from
        /// it.
        /// </summary>
        T2DSceneObject _destructionEffect = null;
        T2DSceneObject _localDE = null;

        public T2DSceneObject DestructionEffect
        {
            get { return _destructionEffect; }
            set { _destructionEffect = value; }
        }

        T2DSceneObject _onHitEffect = null;

        public T2DSceneObject OnHitEffect
        {
            get { return _onHitEffect; }
            set { _onHitEffect = value; }
        }

        T2DSceneObject _hitEffect1 = null;

        public T2DSceneObject HitEffect1
        {
            get { return _hitEffect1; }
            set { _hitEffect1 = value; }
        }

        T2DSceneObject _hitEffect2 = null;

        public T2DSceneObject HitEffect2
        {
            get { return _hitEffect2; }
            set { _hitEffect2 = value; }
        }

        T2DSceneObject _hitEffect3 = null;

        public T2DSceneObject HitEffect3
        {
            get { return _hitEffect3; }
            set { _hitEffect3 = value; }
        }

        /// <summary>
        /// When true, damage also shakes the player 1 controller. A lethal hit does not delete the
        /// owner, and no prizes drop.
        /// </summary>
        bool _playerType = false;

        [TorqueXmlSchemaType(DefaultValue = "false")]
        public bool ThePlayer
        {
            get { return _playerType; }
            set { _playerType = value; }
        }

        /// <summary>
        /// Each flag makes sure its hit effect is cloned and mounted only once in the component's
        /// life. CopyTo does not copy the flags, so each copy starts with none mounted.
        /// </summary>
        bool _hitMounted1 = false;
        bool _hitMounted2 = false;
        bool _hitMounted3 = false;
        /// <summary>
        /// The thresholds are set in _OnRegister from the starting hit points.
        /// </summary>
        int _damageLevel2 = 0;
        int _damageLevel3 = 0;

        private GameJunkCompnent.GameSounds _destructionSound = GameJunkCompnent.GameSounds.None;

        public GameJunkCompnent.GameSounds DestructionSound
        {
            get { return _destructionSound; }
            set { _destructionSound = value; }
        }


        /// <summary>
        /// The effect templates are copied as references, so copies share templates. Each hit still
        /// makes its own clone.
        /// </summary>
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            gp_TakesDamage copy = obj as gp_TakesDamage;
            copy.HitPoints = HitPoints;
            copy.MaxHitPoints = MaxHitPoints;
            copy.Points = Points;
            copy.DestructionEffect = DestructionEffect;
            copy.OnHitEffect = OnHitEffect;
            copy.ThePlayer = ThePlayer;
            copy.HitEffect1 = HitEffect1;
            copy.HitEffect2 = HitEffect2;
            copy.HitEffect3 = HitEffect3;
            copy.DestructionSound = DestructionSound;
        }

        public void DoDamage(int value)
        {
            // Damage to a dead or hidden object is ignored, so one more hit after death does not
            // count points twice.
            if (_hitPoints > 0 && _sceneObject.Visible == true)
            {
                _hitPoints -= value;
                if (_playerType)
                {
                    InputManager.Instance.SetVibration(Game.Instance.Player1ControllerIndex, 1f, 1f);
                    GarageGames.Torque.T2D.T2DSceneObject player = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero");
                    in_DualStickControls ds = player.Components.FindComponent<in_DualStickControls>();
                    // The "hero" lookup and its in_DualStickControls are used without a null
                    // check, so a player-flagged object needs both in the scene.
                    ds.Rumble = 1;
                }

                if (_hitPoints <= 0)
                {
                    // A lethal hit adds Points to the score once, because later calls fail the
                    // hit-points check.
                    Game.Instance.PlayerScore += _points;
                    // Setting Length to 0 empties the shared builder, so it then holds only the
                    // new score as text.
                    GameJunkCompnent.strBuilder.Length = 0;
                    GameJunkCompnent.strBuilder.Append(Game.Instance.PlayerScore);


                    if (_destructionEffect != null)
                    {
                        _localDE = (_destructionEffect.Clone() as T2DSceneObject);
                        _localDE.Position = _sceneObject.Position;

                        TorqueObjectDatabase.Instance.Register(_localDE);
                        // When the object is mounted, the parent's BossCountComponent, if it has
                        // one, counts this part as destroyed. The effect is then mounted at the
                        // same link point, so it moves with the parent.
                        if (_sceneObject.IsMounted == true)
                        {
                            BossCountComponent bcc = _sceneObject.MountedTo.Components.FindComponent<BossCountComponent>();
                            if (bcc != null)
                                bcc.HitCount += 1;
                            _localDE.Mount(_sceneObject.MountedTo, _sceneObject.MountedName, true);
                        }    
                    }
                    if (DestructionSound != GameJunkCompnent.GameSounds.None)
                    {
                        GameJunkCompnent.PlaySFX(DestructionSound);
                    }

                    // Prizes spawn before deletion is flagged, while the owner is still in the
                    // scene.
                    if (_playerType == false)
                    {
                        gp_PrizeDropComponent pdc = SceneObject.Components.FindComponent<gp_PrizeDropComponent>();
                        if (pdc != null)
                        {
                            pdc._spawnStuff();
                        }
                        SceneObject.MarkForDelete = true;
                    }
                }
                else
                {
                    // if there is an On hit effect - play that
                    if (_onHitEffect != null)
                    {
                        // mounted to parent
                        T2DSceneObject _localOH = (_onHitEffect.Clone() as T2DSceneObject);
                        TorqueObjectDatabase.Instance.Register(_localOH);
                        _localOH.Mount(_sceneObject, null, true);
                    }
                    // if there are hit effects		
                    if (_hitEffect1 != null && _hitMounted1 == false)
                    {
                        // mounted to parent
                        T2DSceneObject _sceneLocal1 = (_hitEffect1.Clone() as T2DSceneObject);
                        _sceneLocal1.Position = _sceneObject.Position;
                        TorqueObjectDatabase.Instance.Register(_sceneLocal1);
                        _sceneLocal1.Mount(_sceneObject, null, true);
                        _hitMounted1 = true;
                    }
                    // use _damageLevel2 and _damageLevel3 to test for damage states.
                    if (_hitPoints < _damageLevel2)
                    {						// if there are hit effects
                        if (_hitEffect2 != null && _hitMounted2 == false)
                        {
                            // mounted to parent
                            T2DSceneObject _sceneLocal2 = (_hitEffect2.Clone() as T2DSceneObject);
                            _sceneLocal2.Position = _sceneObject.Position;
                            TorqueObjectDatabase.Instance.Register(_sceneLocal2);
                            _sceneLocal2.Mount(_sceneObject, null, true);
                            _hitMounted2 = true;
                        }
                    }
                    if (_hitPoints < _damageLevel3)
                    {						// if there are hit effects
                        if (_hitEffect3 != null && _hitMounted3 == false)
                        {
                            // mounted to parent
                            T2DSceneObject _sceneLocal3 = (_hitEffect3.Clone() as T2DSceneObject);
                            _sceneLocal3.Position = _sceneObject.Position;
                            TorqueObjectDatabase.Instance.Register(_sceneLocal3);
                            _sceneLocal3.Mount(_sceneObject, null, true);
                            _hitMounted3 = true;
                        }
                    }
                }

            }
        }
        public void AddHealth(int value)
        {
            // Dead or hidden objects can't be healed. For example, at 8 hit points with a maximum
            // of 10, adding 5 gives 10.
            if (_hitPoints > 0 && _sceneObject.Visible == true)
            {
                _hitPoints += value;
                _hitPoints = Math.Min(_maxHitPoints, _hitPoints);
            }
        }

        protected override bool _OnRegister(GarageGames.Torque.Core.TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;

            if (!(owner is T2DSceneObject))
                return false;
            _sceneObject = (T2DSceneObject)owner;
            // The casts truncate, so 5 hit points give levels of 3 and 1. With 1 hit point both
            // levels are 0, and effects 2 and 3 can never appear, because any hit that leaves the
            // object alive leaves at least 1.
            _damageLevel2 = (int)((float)_hitPoints * 0.7f);
            _damageLevel3 = (int)((float)_hitPoints * 0.35f);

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
