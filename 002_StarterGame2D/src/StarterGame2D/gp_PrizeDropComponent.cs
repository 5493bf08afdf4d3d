/*
 * Decides what, if anything, drops at the owner's position when _spawnStuff is called. The call
 * only acts if the owner's X lies strictly between the move limits of the "hero" object's
 * T2DWorldLimitComponent. A first roll against PrizePercent clones ThePrize, which may be swapped
 * for a "GoldStar" clone. If that roll fails, a second roll against BonusPercent clones a random
 * entry of Game.Instance.BonusItems.
 */
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    public class gp_PrizeDropComponent : TorqueComponent
    {
        #region Vars
        T2DSceneObject _sceneObject;
        /// <summary>
        /// Template cloned for each prize drop. It needs a gp_StarBonus component, because the star
        /// check reads that component whenever the star roll is under 10.
        /// </summary>
        T2DSceneObject _prize;
        int _prizePercent;
        int _bonusPercent;
        bool _shot;

        #endregion

        #region Properties

        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        public T2DSceneObject ThePrize
        {
            get { return _prize; }
            set { _prize = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "100")]
        public int PrizePercent
        {
            get { return _prizePercent; }
            set { _prizePercent = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "100")]
        public int BonusPercent
        {
            get { return _bonusPercent; }
            set { _bonusPercent = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "false")]
        public bool Shot
        {
            get { return _shot; }
            set { _shot = value; }
        }

        #endregion

        #region Update & References

        /// <summary>
        /// The fields are copied before base.CopyTo here; _sceneObject is not copied and is set
        /// when the clone registers.
        /// </summary>
        public override void CopyTo(TorqueComponent obj)
        {
            gp_PrizeDropComponent comp = obj as gp_PrizeDropComponent;
            comp.ThePrize = ThePrize;
            comp.PrizePercent = PrizePercent;
            comp.BonusPercent = BonusPercent;
            comp.Shot = Shot;
            base.CopyTo(obj);
        }

        #endregion

        #region Object Callbacks

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;

            // _spawnStuff reads this cached owner's position, so it relies on registration having
            // happened.
            _sceneObject = (T2DSceneObject)owner;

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

        #region Projectile Spawner

        public void _spawnStuff()
        {
            // Check if on Screen.

            var player = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero");
            var min = player.Components.FindComponent<T2DWorldLimitComponent>().MoveLimitMin;
            var max = player.Components.FindComponent<T2DWorldLimitComponent>().MoveLimitMax;

            // Only X is tested, and strictly inside the hero's limits, so an object exactly on a
            // limit drops nothing.
            if ((_sceneObject.Position.X > min.X) &&
                (_sceneObject.Position.X < max.X))
            {
                // Spawn the prize.
                if (TorqueUtil.GetFastRandomInt(100) < _prizePercent)
                {
                    // Starbonus?
                    int star = TorqueUtil.GetFastRandomInt(100);

                    // The prize is cloned before the star roll so the silver check can read the
                    // clone's gp_StarBonus. A gold swap replaces this clone without ever
                    // registering it.
                    T2DSceneObject newstar = _prize.Clone() as T2DSceneObject;

                    // A roll under 10 upgrades a silver prize to gold when a "GoldStar" object
                    // exists; a prize of any other colour is swapped only on a roll under 1. For
                    // example, a roll of 5 turns silver into gold but keeps any other colour,
                    // while a roll of 0 swaps either.
                    if (star < 10)
                    {
						if (newstar.Components.FindComponent<gp_StarBonus>().StarColor == gp_StarBonus.StarType.Silver)
                        {
                            T2DSceneObject goldstar = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("GoldStar");

                            if (goldstar != null)
                            {
                                newstar = goldstar.Clone() as T2DSceneObject;
                            }
                        }
                        else if (star < 1)
                        {
                            T2DSceneObject goldstar = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("GoldStar");

                            if (goldstar != null)
                            {
                                newstar = goldstar.Clone() as T2DSceneObject;
                            }
                        }
                    }

                    newstar.Position = _sceneObject.Position;
					TorqueObjectDatabase.Instance.Register(newstar);
                }
                else if (TorqueUtil.GetFastRandomInt(100) < _bonusPercent) // Random object.
                {
                    // Picks a random index into the list; if that entry is null, nothing drops.
                    T2DSceneObject bonus = Game.Instance.BonusItems[TorqueUtil.GetFastRandomInt(Game.Instance.BonusItems.Count)];
                    if (bonus != null)
                    {
                        T2DSceneObject newbonus = bonus.Clone() as T2DSceneObject;
                        newbonus.Position = _sceneObject.Position;
                        TorqueObjectDatabase.Instance.Register(newbonus);
                    }
                }
            }
        }
        
        #endregion
    }
}
