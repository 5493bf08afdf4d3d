using System;
using System.Collections.Generic;
using System.Text;

using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

using GarageGames.Torque.Core;
using GarageGames.Torque.Core.Xml;
using GarageGames.Torque.Platform;
using GarageGames.Torque.Sim;
using GarageGames.Torque.Util;

using GarageGames.Torque.T2D;

namespace StarterGame2D
{
	#region GameJunkComponent
	/// <summary>
	///  This class is a catch all class for all the little niggling things I didn't feel needed to make it's own component,
	///  but still do needed stuff.  Please move these out if they become important enough and we need to do more complicated stuff.
	/// </summary>
    [TorqueXmlSchemaType]
	public class GameJunkCompnent : TorqueComponent
	{
		#region SceneObject property

		/// <summary>
		/// Returns the owner as a T2DSceneObject.
		/// </summary>
		public T2DSceneObject SceneObject
		{
			get { return Owner as T2DSceneObject; }
		}

		#endregion

		/// <summary>
		/// I use this class like a big toolbox to hold my game specific callbacks.  All my games
		/// logic should be located here.
		/// </summary>
		/// 

		private static string[] GameSFX =
		{
				"",					//0
				"BaseHit",			//1
				"MissileLaunch",	//2
				"MissileLaunch2",	//3
				"HeliDeath",		//4
				"explosion01",		//5
				"explosion02",		//6
				"explosion03",		//7
				"grenade_blast",	//8
				"powerUp1",			//9
				"cashReg",			//10
                "saucer1",			//11
				"laser1",			//12
				"laser2",			//13
				"laser3",			//14
				"laser4",			//15
				"laser5",			//16
				"laser6",			//17
				"laser7",			//18
				"low",				//19
				"menuClick",		//20
                "oneup"				//21
		};


		/// <summary>
		/// Each member's position must match the index of the same-named entry in GameSFX; adding a
		/// sound means adding it to both lists at the same position.
		/// </summary>
		public enum GameSounds
		{
			None,
			BaseHit,
			MissileLaunch,
			MissileLaunch2,
			HeliDeath,
			explosion01,
			explosion02,
			explosion03,
			grenade_blast,
			powerUp1,
			cashReg,
			saucer1,
			laser1,
			laser2,
			laser3,
            laser4,
            laser5,
            laser6,
            laser7,
            low,
            menuClick,
            oneup
		}

        public static void PlaySFX(GameSounds sfx)
		{
            // The enum value is used directly as an index into GameSFX, so both lists must stay in
            // the same order and length. None maps to index 0, the empty name, which is why
            // callers check for None before playing.
            Game.Instance.SoundGroup.PlaySound(GameSFX[(int)sfx]);
		}




		public static StringBuilder strBuilder = new StringBuilder();


		/// <summary>
		/// Use this callback when you want an object to tile nicely in game world.
		/// P.S. Only use it on objects that have WorldLimits
		/// </summary>
        [TorqueXmlSchemaType]
		public static T2DOnCollisionDelegate WorldWrapLimit
		{
			get { return ReachLimitWrap; }
		}

		/// <summary>
		/// Moves the object to the opposite side of its world limits once it reaches an edge.
		/// </summary>
		/// <param name="ourObject">object containing this callback</param>
		/// <param name="theirObject">object that has collided with ours</param>
		/// <param name="info"></param>
		/// <param name="resolve"></param>
		/// <param name="physicsMaterial"></param>
		public static void ReachLimitWrap(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
		{
			// The wrap triggers one object-size inside the limit, not at the edge itself. The X
			// and Y checks are independent, so a corner hit can move the object on both axes in
			// one call.
			if (ourObject.Position.X >= ourObject.WorldLimit.MoveLimitMax.X - ourObject.Size.X)
			{
				// The extra 0.1 places the object just past the min-side test below, so it is not
				// immediately sent back to the max side in the same call.
				ourObject.Position = new Vector2(ourObject.WorldLimit.MoveLimitMin.X + ourObject.Size.X + 0.1f, ourObject.Position.Y);
			}
			if (ourObject.Position.X <= ourObject.WorldLimit.MoveLimitMin.X + ourObject.Size.X)
			{
				// No offset is added here because the max-side test above has already run in this
				// call.
				ourObject.Position = new Vector2(ourObject.WorldLimit.MoveLimitMax.X - ourObject.Size.X, ourObject.Position.Y);
			}

			if (ourObject.Position.Y >= ourObject.WorldLimit.MoveLimitMax.Y - ourObject.Size.Y)
			{
				// As with X, the 0.1 keeps the new position clear of the min-Y test that follows.
				ourObject.Position = new Vector2(ourObject.Position.X, ourObject.WorldLimit.MoveLimitMin.Y + ourObject.Size.Y + 0.1f);
			}
			if (ourObject.Position.Y <= ourObject.WorldLimit.MoveLimitMin.Y + ourObject.Size.Y)
			{
				ourObject.Position = new Vector2(ourObject.Position.X, ourObject.WorldLimit.MoveLimitMax.Y - ourObject.Size.Y);
			}
		}

		/// <summary>
		/// Call back to handle damage being done to the base.  (Would work for any damagable object.)
		/// </summary>
        [TorqueXmlSchemaType]
		public static T2DOnCollisionDelegate DoDamage
		{
			get { return ApplyDamage; }
		}

		/// <summary>
		/// I wanted to reach through and find the damage dealer on the object that
		/// collided with me instead of going through a massive on Collision event.
		/// </summary>
		/// <param name="ourObject">object containing this callback</param>
		/// <param name="theirObject">object that has collided with ours</param>
		/// <param name="info"></param>
		/// <param name="resolve"></param>
		/// <param name="physicsMaterial"></param>
		public static void ApplyDamage(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
		{
			// The damage taker is looked up on the other object and the damage amount on this one,
			// so this callback belongs on the object that does the hitting.
			gp_TakesDamage damageComp = theirObject.Components.FindComponent<gp_TakesDamage>();
			gp_DealsDamage hitComp = ourObject.Components.FindComponent<gp_DealsDamage>();
			if (damageComp != null)
			{
				// hitComp is not checked, so the object carrying this callback must have a
				// gp_DealsDamage component whenever the other object can take damage.
				damageComp.DoDamage(hitComp.HitPoints);
				if (hitComp.CollisionEffect != null)
				{
					// The effect is a clone placed at the hitting object's position. It only
					// becomes active once registered with the object database.
					T2DSceneObject effect = hitComp.CollisionEffect.Clone() as T2DSceneObject;
					effect.Position = ourObject.Position;
					TorqueObjectDatabase.Instance.Register(effect);
				}

                // The prize flag is set only when damage was applied, so objects without
                // gp_TakesDamage never get marked as shot.
                gp_PrizeDropComponent prize = theirObject.Components.FindComponent<gp_PrizeDropComponent>();
                if (prize != null)
                {
                    prize.Shot = true;
                }

			}
		}

        /// <summary>
        /// Call back to handle damage being done to the base.  (Would work for any damagable object.)
        /// </summary>
        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate DoDamage_5
        {
            get { return ApplyDamage5; }
        }

        /// <summary>
        /// I wanted to reach through and find the damage taker on the object that
        /// collided with me instead of going through a massive on Collision event.
        /// </summary>
        /// <param name="ourObject">object containing this callback</param>
        /// <param name="theirObject">object that has collided with ours</param>
        /// <param name="info"></param>
        /// <param name="resolve"></param>
        /// <param name="physicsMaterial"></param>
        public static void ApplyDamage5(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {
            gp_TakesDamage damageComp = theirObject.Components.FindComponent<gp_TakesDamage>();
            if (damageComp != null)
            {
                damageComp.DoDamage(5);
            }
        }

        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate DoDamage_10
        {
            get { return ApplyDamage10; }
        }

        public static void ApplyDamage10(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {
            gp_TakesDamage damageComp = theirObject.Components.FindComponent<gp_TakesDamage>();
            if (damageComp != null)
            {
                damageComp.DoDamage(10);
            }
        }

        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate DoDamage_15
        {
            get { return ApplyDamage15; }
        }

        public static void ApplyDamage15(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {
            gp_TakesDamage damageComp = theirObject.Components.FindComponent<gp_TakesDamage>();
            if (damageComp != null)
            {
                damageComp.DoDamage(15);
            }
        }
        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate DoDamage_20
        {
            get { return ApplyDamage20; }
        }

        public static void ApplyDamage20(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {
            gp_TakesDamage damageComp = theirObject.Components.FindComponent<gp_TakesDamage>();
            if (damageComp != null)
            {
                damageComp.DoDamage(20);
            }
        }

        /// <summary>
        /// Call back to add health.
        /// </summary>
        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate AddHealth
        {
            get { return ApplyHealth; }
        }

        /// <summary>
        /// I wanted to reach through and find the damage taker on the object that
        /// collided with me instead of going through a massive on Collision event.
        /// </summary>
        /// <param name="ourObject">object containing this callback</param>
        /// <param name="theirObject">object that has collided with ours</param>
        /// <param name="info"></param>
        /// <param name="resolve"></param>
        /// <param name="physicsMaterial"></param>
        public static void ApplyHealth(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {
            // Health always goes to the object named "hero", not to theirObject. That object must
            // exist and be registered under that name.
            gp_TakesDamage damageComp = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero").Components.FindComponent<gp_TakesDamage>();
            gp_HealthBonus healthComp = ourObject.Components.FindComponent<gp_HealthBonus>();
            if (damageComp != null)
            {
                // healthComp is not checked, so the pickup must carry gp_HealthBonus.
                damageComp.AddHealth(healthComp.HitPoints);
                if (healthComp.CollisionEffect != null)
                {
                    T2DSceneObject effect = healthComp.CollisionEffect.Clone() as T2DSceneObject;
                    // The effect is registered before it is mounted to the collider.
                    // InheritMountVisibility makes it hide and show along with that object.
                    TorqueObjectDatabase.Instance.Register(effect);
                    effect.Mount(theirObject, "", true);
                    effect.InheritMountVisibility = true;
                }
                if (healthComp.PickupSound != GameSounds.None)
                    PlaySFX(healthComp.PickupSound);
            }
        }

        /// <summary>
        /// Call back to set off a bomb effect at the camera position.
        /// </summary>
        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate BlowUp
        {
            get { return BombDaBase; }
        }

        /// <summary>
        /// I wanted to reach through and find the bomb bonus on the object that
        /// collided instead of going through a massive on Collision event.
        /// </summary>
        /// <param name="ourObject">object containing this callback</param>
        /// <param name="theirObject">object that has collided with ours</param>
        /// <param name="info"></param>
        /// <param name="resolve"></param>
        /// <param name="physicsMaterial"></param>
        public static void BombDaBase(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {
            gp_BombBonus bombComp = ourObject.Components.FindComponent<gp_BombBonus>();
            if (bombComp != null)
            {
                if (bombComp.CollisionEffect != null)
                {
                    T2DSceneObject effect = bombComp.CollisionEffect.Clone() as T2DSceneObject;
                    // The bomb effect appears at the camera position rather than at the pickup, so
                    // it is centred on the visible screen. A camera named "Camera" must be
                    // registered.
                    T2DSceneCamera cam = TorqueObjectDatabase.Instance.FindObject<T2DSceneCamera>("Camera");
                    effect.Position = cam.Position;
                    TorqueObjectDatabase.Instance.Register(effect);
                }
                if (bombComp.PickupSound != GameSounds.None)
                    PlaySFX(bombComp.PickupSound);

            }
        }


        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate StarUp
        {
            get { return DoStars; }
        }

        /// <summary>
        /// Call back to count a collected star and add its value to the star total.
        /// </summary>
        public static void DoStars(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {
            gp_StarBonus starComp = ourObject.Components.FindComponent<gp_StarBonus>();
            // stars holds one counter per colour and then a second set three slots further on, so
            // it needs at least six entries. Both counters go up on each pickup.
            Game.Instance.stars[(int)starComp.StarColor]++;
            Game.Instance.stars[(int)starComp.StarColor + 3]++;

            // The values added are Gold 10, Silver 5 and Bronze 1. Any other colour still updates
            // the per-colour counters but adds nothing to StarCount.
            switch (starComp.StarColor)
            {
                case gp_StarBonus.StarType.Gold:
                    {
                        Game.Instance.StarCount += 10;
                        break;
                    }
                case gp_StarBonus.StarType.Silver:
                    {
                        Game.Instance.StarCount += 5;
                        break;
                    }
                case gp_StarBonus.StarType.Bronze:
                    {
                        Game.Instance.StarCount += 1;
                        break;
                    }
            }

            if (starComp.PickupSound != GameSounds.None)
                PlaySFX(starComp.PickupSound);

            if (starComp.CollisionEffect != null)
            {
                T2DSceneObject effect = (T2DSceneObject)starComp.CollisionEffect.Clone();
                effect.Position = ourObject.Position;
                TorqueObjectDatabase.Instance.Register(effect);
            }
        }



        /// <summary>
        /// Call back to handle weapon power up being done to the base.  (Would work for any damagable object.)
        /// </summary>
        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate AddWeapons
        {
            get { return ApplyWeapons; }
        }

        /// <summary>
        /// I wanted to reach through and find the damage taker on the object that
        /// collided with me instead of going through a massive on Collision event.
        /// </summary>
        /// <param name="ourObject">object containing this callback</param>
        /// <param name="theirObject">object that has collided with ours</param>
        /// <param name="info"></param>
        /// <param name="resolve"></param>
        /// <param name="physicsMaterial"></param>
        public static void ApplyWeapons(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {
            gp_WeaponBonus weaponComp = ourObject.Components.FindComponent<gp_WeaponBonus>();
            if (weaponComp != null)
            {
                // The new weapon settings are written to the player_TimerShoots on the hero's
                // "gunmount" mounted object. The hero, that mount and that component must all be
                // present.
                T2DSceneObject hero = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero");
                T2DSceneObject gunmount = hero.GetMountedObject("gunmount");
                player_TimerShoots gunAI = gunmount.Components.FindComponent<player_TimerShoots>();
                gunAI.Projectile = weaponComp.Projectile;
                gunAI.ProjectileCount = weaponComp.ProjectileCount;
                gunAI.FireRate = weaponComp.FireRate;
                gunAI.ProjectileSpeed = weaponComp.ProjectileSpeed;
                
                if (weaponComp.CollisionEffect != null)
                {
                    T2DSceneObject effect = weaponComp.CollisionEffect.Clone() as T2DSceneObject;
                    effect.Position = ourObject.Position;
                    TorqueObjectDatabase.Instance.Register(effect);
                    effect.Mount(theirObject, "", true);
                    effect.InheritMountVisibility = true;
                }
                if (weaponComp.PickupSound != GameSounds.None)
                    PlaySFX(weaponComp.PickupSound);

            }
        }


        #region steering colliders

        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate SteerCollision
        {
            get { return _steerCollision; }
        }

        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate SteerParentCollision
        {
            get { return _steerParent; }
        }

        /// <summary>
        /// Call back to set the player's checkpoint to the trigger's position.
        /// </summary>
        [TorqueXmlSchemaType]
        public static T2DTriggerComponentOnEnterDelegate TriggerCollision
        {
            get { return _triggerCollision; }
        }

        /// <summary>
        /// Steers the object holding this callback away from the collision point.
        /// </summary>
        public static void _steerCollision(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {

            // The turn depends only on the sign of the wrapped angle difference, so each contact
            // rotates by a fixed 8 degrees. For example, a difference of -30 gives a turn of -8.
            float tmpAngle = T2DVectorUtil.AngleFromTarget(info.Position, ourObject.Position);
            float diff = angleDiff(ourObject.Rotation, tmpAngle);

            if (diff < 0)
            {
                diff = -8;
            }
            else
            {
                diff = 8;

            }
            ourObject.Rotation += diff;

        }

        /// <summary>
        /// Steers the object this one is mounted to, based on the collision point.
        /// </summary>
        public static void _steerParent(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {

            // This is the same rule as _steerCollision, but it uses a smaller 2-degree step and
            // rotates the parent instead. The object must be mounted, because MountedTo is used
            // without a check.
            float tmpAngle = T2DVectorUtil.AngleFromTarget(info.Position, ourObject.Position);
            float diff = angleDiff(ourObject.Rotation, tmpAngle);

            if (diff < 0)
            {
                diff = -2;
            }
            else
            {
                diff = 2;

            }



            ourObject.MountedTo.Rotation += diff;

        }

        /// <summary>
        /// Stores the trigger's position as the player's checkpoint.
        /// </summary>
        public static void _triggerCollision(T2DSceneObject ourObject, T2DSceneObject theirObject)
        {
            // The checkpoint is stored on the gp_PlayerComponent of "gamePlayHolder", not on the
            // object that entered the trigger.
            T2DSceneObject game = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("gamePlayHolder");
            gp_PlayerComponent player = game.Components.FindComponent<gp_PlayerComponent>();
            player.CheckPoint = ourObject.Position;

        }
        #endregion


        #region inclusivity CALLBACKS
        /// <summary>
        /// This is a callback for automatic component query - I hate typing.  Determines if a
        /// T2DSceneObject is within it's world limits.
        /// </summary>
        /// <value></value>
        public static bool IsInWorldLimits(ref T2DSceneObject obj)
        {
            // An object with no WorldLimit counts as inside. On a limit, a position exactly equal
            // to a bound counts as outside.
            T2DWorldLimitComponent limits = obj.WorldLimit;
            if (limits == null)
            {
                //No limits denotes a free range.
                return true;
            }
            if (
                obj.Position.X >= limits.MoveLimitMax.X ||	//Checks Max X limit
                obj.Position.Y >= limits.MoveLimitMax.Y ||	// Max Y limit
                    obj.Position.X <= limits.MoveLimitMin.X ||	// Min X
                    obj.Position.Y <= limits.MoveLimitMin.Y		//Min Y
                    )
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// This is a callback for automatic component querries - I hate typing.  Forces a
        /// T2DSceneObject's position to be within it's world limits.
        /// </summary>
        /// <param name="obj"></param>
        public static void KeepInWorldLimits(ref T2DSceneObject obj)
        {
            Vector2 tmpPos = obj.Position;
            // Each pass clamps every axis to 0.2 inside its bound, so a single pass brings the
            // object back inside whenever the limits are wider than 0.4 on each axis.
            while (!IsInWorldLimits(ref obj))
            {//While in loop is a little overkill because you should only ever have to run once

                T2DWorldLimitComponent limits = obj.WorldLimit;
                if (tmpPos.X >= limits.MoveLimitMax.X)
                {//check Max X limit
                    tmpPos.X = limits.MoveLimitMax.X - 0.2f;	//0.2f is a fudge factor to help move it out of the limits faster
                }
                if (tmpPos.Y >= limits.MoveLimitMax.Y)
                {
                    tmpPos.Y = limits.MoveLimitMax.Y - 0.2f;
                }
                if (tmpPos.X <= limits.MoveLimitMin.X)
                {
                    tmpPos.X = limits.MoveLimitMin.X + 0.2f;
                }
                if (tmpPos.Y <= limits.MoveLimitMin.Y)
                {
                    tmpPos.Y = limits.MoveLimitMin.Y + 0.2f;
                }
                obj.Position = tmpPos;
            }

            obj.Position = tmpPos;
        }
        #endregion

        #region Inherited Methods
		/// <inheritdoc/>
		public override void CopyTo(TorqueComponent obj)
		{
			base.CopyTo(obj);
		}

		/// <inheritdoc/>
		protected override bool _OnRegister(TorqueObject owner)
		{
			// Registration fails unless the owner is a T2DSceneObject, which is what the
			// SceneObject cast relies on.
			if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
			{
				return false;
			}

			return true;
		}

		/// <inheritdoc/>
		protected override void _OnUnregister()
		{
			base._OnUnregister();
		}

		/// <inheritdoc/>
		protected override void _RegisterInterfaces(TorqueObject owner)
		{
			base._RegisterInterfaces(owner);
		}
		#endregion

        /// <summary>
        /// Determines the difference between two angles keeping in mind circularity.
        /// </summary>
        /// <param name="firstAngle"></param>
        /// <param name="secondAngle"></param>
        /// <returns></returns>
        private static float angleDiff(float firstAngle, float secondAngle)
        {
            // The result is wrapped into the range -180 to 180. For example, going from 350 to 10
            // gives 20, not -340.
            float difference = secondAngle - firstAngle;
            while (difference < -180) difference += 360;
            while (difference > 180) difference -= 360;
            return difference;
        }

        
	}

    #endregion
}
