/*
 * Gives a spawned object a back-reference to the SpawnPointComponent that created it. The
 * reference is set through the runtime constructor or the SpawnPoint property, and CopyTo carries
 * it over to clones.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using GarageGames.Torque.Core;
using GarageGames.Torque.T2D;

namespace StarterGame2D
{
    [TorqueXmlSchemaType]
    public class SpawnedObjectComponent : TorqueComponent
    {
        #region Construction

        /// <summary>
        /// Default constructor
        /// </summary>
        public SpawnedObjectComponent()
        {
        }

        /// <summary>
        /// This is used at runtime to set the Spawned object's SpawnPoint property.
        /// </summary>
        public SpawnedObjectComponent(SpawnPointComponent spawnPoint)
        {
            _spawnPoint = spawnPoint;
        }

        #endregion

        #region Properties

        SpawnPointComponent _spawnPoint;

        /// <summary>
        /// This property is excluded from XML serialization, so it only has a value when assigned
        /// at runtime.
        /// </summary>
        [XmlIgnore]
        public SpawnPointComponent SpawnPoint
        {
            get { return _spawnPoint; }
            set { _spawnPoint = value; }
        }

        #endregion

        #region Overrides

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            SpawnedObjectComponent soComp = obj as SpawnedObjectComponent;
            // Only the reference is copied, so a clone points at the same spawn point as its
            // source.
            soComp.SpawnPoint = this.SpawnPoint;
        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;
                
            return true;
        }

        #endregion Overrides
    }
}
