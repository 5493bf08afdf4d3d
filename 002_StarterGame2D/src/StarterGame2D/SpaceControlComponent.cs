/*
 * Sets up the space level from Game.Instance.PlanetDone and makes enemies spawn faster over time.
 * On registration it clears stars[3] to stars[4] and stars[5], moves the "PlanetGate" object onto
 * the next planet, and, after the first planet, moves the hero and its checkpoint onto the last
 * planet done. It then finds the "nme_spawn" object and adds itself to the tick list. Each tick
 * adds to a timer: on the first level it shows the help dialog once after two seconds, and every
 * fifteen seconds it scales the spawner's time and variance down by five percent.
 */
using System;
using System.Collections.Generic;

using GarageGames.Torque.Core;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;
using GarageGames.Torque.GUI;


namespace StarterGame2D
{
    [TorqueXmlSchemaType()]
    public class SpaceControlComponent : TorqueComponent, ITickObject
    {
        /// <summary>
        /// Found at the end of _OnRegister, before the tick callback is added, so ProcessTick
        /// always has it set.
        /// </summary>
        T2DSceneObject _spawner;

        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }
        /// <summary>
        /// Seconds since registration or since the last speed-up. Both the tutorial check and the
        /// speed-up read it.
        /// </summary>
        float whatTime;


        GuiHelpDialog gh;

        /// <summary>
        /// Only set for PlanetDone 0, and cleared after the dialog is pushed, so the help shows at
        /// most once per registration.
        /// </summary>
        bool _doTut = false;
        public virtual void ProcessTick(GarageGames.Torque.Sim.Move move, float dt)
        {
            whatTime += dt;
            // The dialog check runs before the timer can be reset, so it still fires at about two
            // seconds on the first level.
            if (whatTime > 2 && _doTut == true)
            {
                gh = new GuiHelpDialog();
                GUICanvas.Instance.PushDialogControl(gh, 0);
                _doTut = false;
            }

            if (whatTime > 15)
            {
                // For example, a SpawnTime of 4 becomes 3.8 after 15 seconds and 3.61 after 30.
                // The timer restarts from 0, which drops any time past 15.
                _spawner.Components.FindComponent<ai_SpawnSpace>().SpawnTime *= 0.95f;
                _spawner.Components.FindComponent<ai_SpawnSpace>().SpawnVariance *= 0.95f;
                whatTime = 0;
            }
        }

        public virtual void InterpolateTick(float k)
        {
        }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;

            if (!(owner is T2DSceneObject))
                return false;
            T2DSceneObject theHero = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero");
            Game.Instance.stars[3] = 0;
            Game.Instance.stars[4] = 0;
            Game.Instance.stars[5] = 0;

            T2DSceneObject PlanetGate = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("PlanetGate");
            // Looked up on the owner, so the owner is expected to carry gp_PlayerComponent when
            // PlanetDone is 1 to 3.
            gp_PlayerComponent pc = owner.Components.FindComponent<gp_PlayerComponent>();

            T2DSceneObject aPlanet;
            // For PlanetDone n, the gate is placed on the planet after the n-th in the order Ice,
            // Jungle, Desert, Terran. For n from 1 to 3, the hero and its checkpoint start on the
            // n-th planet itself.
            switch (Game.Instance.PlanetDone)
            {
                case (0):
                    aPlanet = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("IcePlanet");
                    PlanetGate.Position = aPlanet.Position;
                    _doTut =true;
                    break;
                case (1):
                    aPlanet = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("JunglePlanet");
                    PlanetGate.Position = aPlanet.Position;
                    aPlanet = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("IcePlanet");
                    pc.CheckPoint = aPlanet.Position;
                    theHero.Position = aPlanet.Position;
                    break;
                case (2):
                    aPlanet = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("DesertPlanet");
                    PlanetGate.Position = aPlanet.Position;
                    aPlanet = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("JunglePlanet");
                    pc.CheckPoint = aPlanet.Position;
                    theHero.Position = aPlanet.Position;
                    break;
                case (3):
                    aPlanet = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("TerranPlanet");
                    PlanetGate.Position = aPlanet.Position;
                    aPlanet = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("DesertPlanet");
                    pc.CheckPoint = aPlanet.Position;
                    theHero.Position = aPlanet.Position;
                    break;

            }
            _spawner = TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("nme_spawn");
            whatTime = 0;
            // The callback is added last, so ticks only run once everything above is set up.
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
