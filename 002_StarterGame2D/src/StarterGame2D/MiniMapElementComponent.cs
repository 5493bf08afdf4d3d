/*
 * Gives a scene object a second, simpler sprite that follows it. When the component registers with
 * a LowDetailMaterial set, it builds a static sprite with that material, the owner's layer and the
 * object type from MiniMapType, turns its collisions off, registers it and mounts it to the owner.
 * The size comes from the owner or from LowDetailSize. The tick methods are empty, and the
 * component never adds itself to the tick list.
 */
using System;
using System.Collections.Generic;

using GarageGames.Torque.Core;
using GarageGames.Torque.XNA;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Materials;
using GarageGames.Torque.GUI;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    [TorqueXmlSchemaType()]
    public class MiniMapElementComponent : TorqueComponent, ITickObject
    {
        private RenderMaterial _lowDetailMaterial;

        public RenderMaterial LowDetailMaterial
        {
            get { return _lowDetailMaterial; }
            set { _lowDetailMaterial = value; }
        }

        /// <summary>
        /// The object type given to the created sprite, so it can be told apart from the owner by
        /// type.
        /// </summary>
        TorqueObjectType _minimapType;
        public TorqueObjectType MiniMapType
        {
            get { return _minimapType; }
            set { _minimapType = value; }
        }

        /// <summary>
        /// When true, the sprite takes the owner's size at registration time. When false, it takes
        /// LowDetailSize.
        /// </summary>
        bool _useNormalSize;

        [TorqueXmlSchemaType(DefaultValue = "1")]
        public bool UseNormalSize
        {
            get { return _useNormalSize; }
            set { _useNormalSize = value; }
        }
        Vector2 _lowDetailSize;

        public Vector2 LowDetailSize
        {
            get { return _lowDetailSize; }
            set { _lowDetailSize = value; }
        }



        public T2DSceneObject SceneObject
        {
            get { return Owner as T2DSceneObject; }
        }

        /// <summary>
        /// Created in _OnRegister and never copied, so each clone builds its own sprite.
        /// </summary>
        T2DStaticSprite _miniSprite = null;

        public virtual void ProcessTick(GarageGames.Torque.Sim.Move move, float dt)
        {
        }

        public virtual void InterpolateTick(float k)
        {
        }

        /// <summary>
        /// Only the four settings are copied. A template clone then builds its own sprite when it
        /// registers.
        /// </summary>
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            MiniMapElementComponent copy = obj as MiniMapElementComponent;
            copy.LowDetailMaterial = LowDetailMaterial;
            copy.MiniMapType = MiniMapType;
            copy.UseNormalSize = this.UseNormalSize;
            copy.LowDetailSize = this.LowDetailSize;
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;

            // Owners that are not T2DSceneObject are refused, because the sprite is sized, layered
            // and mounted from SceneObject.
            if (!(owner is T2DSceneObject))
                return false;

            // With no material, registration still succeeds, but no sprite is created.
            if (_lowDetailMaterial != null)
            {
                _miniSprite = new T2DStaticSprite();
                _miniSprite.Material = _lowDetailMaterial;
                if (_useNormalSize)
                    _miniSprite.Size = SceneObject.Size;
                else
                    _miniSprite.Size = _lowDetailSize;

                _miniSprite.ObjectType = _minimapType;
                // The sprite takes the owner's layer as it is at registration, and later layer
                // changes are not followed.
                _miniSprite.Layer =SceneObject.Layer;
                _miniSprite.CollisionsEnabled = false;
                TorqueObjectDatabase.Instance.Register(_miniSprite);
                _miniSprite.Mount(SceneObject,"",true);
            }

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
