using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Xna.Framework;
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Sim;
using GarageGames.Torque.Util;




namespace StarterGame2D
{
    /// <summary>
    /// Collision callback for the boss planet: when a ship touches it, the ship is stopped,
    /// enemies, bonus pickups and enemy bullets are removed, spawning stops and the score screen is
    /// pushed.
    /// </summary>
    [TorqueXmlSchemaType]
    public class BossCountComponent : TorqueComponent
    {
        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }


        [TorqueXmlSchemaType(DefaultValue = "0")]
        public int HitCount { get; set; }

        [TorqueXmlSchemaType]
        public static T2DOnCollisionDelegate PlanetJump
        {
            get
            {
                return _planetJump;
            }
        }

        /// <summary>
        /// Clears this object's OnCollision first, so later contacts in the same or following ticks
        /// do not run the level-end sequence again.
        /// </summary>
        public static void _planetJump(T2DSceneObject ourObject, T2DSceneObject theirObject,
            T2DCollisionInfo info, ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial)
        {
            T2DCollisionComponent us = ourObject.Components.FindComponent<T2DCollisionComponent>();
            us.OnCollision = null;

            // theirObject must carry an in_DualStickControls component, or this line throws; only
            // the player ship is expected to reach here.
            theirObject.Components.FindComponent<in_DualStickControls>().Acceleration = 0;
            theirObject.Physics.Velocity=Vector2.Zero;

            List<T2DSceneObject> objList = new List<T2DSceneObject>();
            // The "*" pattern takes every object mounted on the ship; they are only marked for
            // delete, so removal happens later in the engine's update.
            theirObject.GetMountedObjects("*",objList);

            for (int i = 0; i < objList.Count; i++)
            {
                objList[i].MarkForDelete = true;
            }


            // Builds one bit mask from the three object types so a single AND per registered
            // object selects everything to clear.
            ulong types = 0;
            List<T2DSceneObject> list = TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>();

            TorqueObjectType nmeType = TorqueObjectDatabase.Instance.GetObjectType("nme");
            types = nmeType.Bits;
            nmeType= TorqueObjectDatabase.Instance.GetObjectType("BonusPickup");
            types |= nmeType.Bits;
            nmeType = TorqueObjectDatabase.Instance.GetObjectType("nme_bullet");
            types |= nmeType.Bits;
            for (int i = 0; i < list.Count; ++i)
            {
                if ((list[i].ObjectType.Bits & types) != 0)
                    list[i].MarkForDelete = true;                
            }

            // Throws if no object named "nme_spawn" is registered or it lacks ai_SpawnSpace.
            TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("nme_spawn").Components.FindComponent<ai_SpawnSpace>().Enable=false;
            GuiSpaceScoreScreen sss = new GuiSpaceScoreScreen();
            GUICanvas.Instance.PushDialogControl(sss, 0);




        }

        // See Advanced Game Programming 2D, pg. 25 for details on component copying.
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            BossCountComponent copy = obj as BossCountComponent;
            copy.HitCount = HitCount;
        }

        /// <summary>
        /// Registers a component with a scene object.
        /// </summary>
        /// <param name="owner">Object this component is being registered with.</param>
        /// <returns>Returns true if registration succeeds.</returns>
        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
                return false;

            // Any initialization of your object's variables should be done here.

            return true;
        }

        /// <summary>
        /// Called on unregistering this component from its owner.
        /// </summary>
        protected override void _OnUnregister()
        {
            // Always call the base class after your start of _OnUnregister().
            base._OnUnregister();
           
        }


        /// <summary>
        /// Called when an object is being registered or unregistered, used to define a component's
        /// needed interfaces.
        /// </summary>
        /// <param name="owner">Object this component is registering interfaces with.</param>
        protected override void _RegisterInterfaces(TorqueObject owner)
        {
            base._RegisterInterfaces(owner);
        }
    }
}
