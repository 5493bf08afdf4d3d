/*
 * Component that, when its owner is deleted, places clones of configured template objects around
 * the spot where the owner was. Registration only records the owner. The work happens in
 * _OnUnregister, and only when the owner is marked for delete. Count clones of SpawnObject are
 * scattered at random directions and distances up to Offset. Then a single clone of PrizePickup is
 * placed exactly at the owner's position. Either template may be null, and that part is skipped.
 */
namespace StarterGame2D
{
    using GarageGames.Torque.Core;
    using GarageGames.Torque.GUI;
    using GarageGames.Torque.T2D;
    using GarageGames.Torque.Util;

    [TorqueXmlSchemaType]
    public class ai_SpawnOnRemove : TorqueComponent
    {
        private T2DSceneObject _sceneObject;
        private T2DSceneObject _spawnObject;
        private T2DSceneObject _prize;

        private int _count;
        private float _offset;

        public T2DSceneObject SceneObject
        {
            get { return this.Owner as T2DSceneObject; }
        }

        public T2DSceneObject SpawnObject
        {
            get { return _spawnObject; }
            set { _spawnObject = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "1")]
        public int Count
        {
            get { return _count; }
            set { _count = value; }
        }

        [TorqueXmlSchemaType(DefaultValue = "1")]
        public float Offset
        {
            get { return _offset; }
            set { _offset = value; }
        }

        public T2DSceneObject PrizePickup
        {
            get { return _prize; }
            set { _prize = value; }
        }

        /// <summary>
        /// Only the references are copied, so every clone of a component points at the same
        /// template objects rather than at its own copies.
        /// </summary>
        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);

            ai_SpawnOnRemove component = obj as ai_SpawnOnRemove;

            component.SpawnObject = this.SpawnObject;
            component.Count = this.Count;
            component.Offset = this.Offset;
            component.PrizePickup = this.PrizePickup;

        }

        protected override bool _OnRegister(TorqueObject owner)
        {
            if (!base._OnRegister(owner))
                return false;

            if (owner is T2DSceneObject == false)
                return false;

            _sceneObject = owner as T2DSceneObject;
            return true;
        }

        protected override void _OnUnregister()
        {
            base._OnUnregister();

            // Spawning happens only when unregistration comes from deletion, not when the owner is
            // unregistered for any other reason.
            if (_sceneObject.MarkForDelete == true)
            {
                _spawnStuff();
            }
        }

        protected override void _RegisterInterfaces(TorqueObject owner)
        {
            base._RegisterInterfaces(owner);
        }

        private void _spawnStuff()
        {
            if (_spawnObject != null)
            {
                // A Count of zero or less runs the loop zero times and spawns nothing.
                for (int i = 0; i < _count; i++)
                {
                    // The template itself is never registered here. Each pass registers a fresh
                    // clone.
                    T2DSceneObject spawn = _spawnObject.Clone() as T2DSceneObject;

                    // find the random spawn position
                    int angle = TorqueUtil.GetFastRandomInt(360);
                    // The distance is Offset times a random fraction. For example, Offset 10 with
                    // a draw of 0.3 puts the clone 3 units from the owner. Since the distance is
                    // drawn uniformly rather than by area, clones gather more densely near the
                    // centre.
                    spawn.Position = _sceneObject.Position + (T2DVectorUtil.VectorFromAngle(angle) * (_offset * TorqueUtil.GetFastRandomFloat()));

                    // Registering the clone is what puts it into play. Without this call it would
                    // exist but never appear in the scene.
                    TorqueObjectDatabase.Instance.Register(spawn);
                }
            }

            if (_prize != null)
            {
                T2DSceneObject prize = _prize.Clone() as T2DSceneObject;
                // The prize gets no random offset and lands exactly where the owner was.
                prize.Position = _sceneObject.Position;
                TorqueObjectDatabase.Instance.Register(prize);
            }


        }
    }
}
