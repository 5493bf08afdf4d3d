/*
 * Records a respawn point: when an object of the configured hero type enters this directional
 * trigger, the trigger owner's current position is stored as the player component's CheckPoint.
 * Registration caches the owner and looks up gp_PlayerComponent on GamePlayContainer, so
 * GamePlayContainer must be assigned before the component registers.
 */
#region Using Directives

using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.SceneGraph;
using GarageGames.Torque.Util;

#endregion

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    class CheckPointComponent : DirectionalTriggerComponent
    {
        #region properties
        private TorqueObjectType _heroType;
        public TorqueObjectType HeroType
        {
            get { return _heroType; }
            set { _heroType = value; }
        }

        private T2DSceneObject _gp_container;
        public T2DSceneObject GamePlayContainer
        {
            get { return _gp_container; }
            set { _gp_container = value; }
        }


        #endregion
        
        protected override void _onEnter(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info)
        {
            // Any other object entering the trigger is ignored, so only the hero type can move the
            // checkpoint.
            if (!theirObject.TestObjectType(_heroType))
                return;

            _playerComp.CheckPoint = _sceneObject.Position;
        }

        T2DSceneObject _sceneObject;
        gp_PlayerComponent _playerComp;
        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;
            _sceneObject = owner as T2DSceneObject;
            _playerComp = _gp_container.Components.FindComponent<gp_PlayerComponent>();
            return true;
        }
    }
}
