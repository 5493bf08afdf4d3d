// Stand-in for the Torque X engine's 2D scene (GarageGames.Torque.T2D): scene objects with
// mounts, cameras, sprites, the physics, collision, world-limit and trigger components, and the
// angle helpers. Angles are degrees, 0 = up (-Y), clockwise, with screen Y pointing down.
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.Materials;
using Microsoft.Xna.Framework;

namespace GarageGames.Torque.T2D
{
    public delegate void T2DOnCollisionDelegate(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info,
        ref T2DResolveCollisionDelegate resolve, ref T2DCollisionMaterial physicsMaterial);

    public delegate void T2DResolveCollisionDelegate(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info);

    public delegate void T2DTriggerComponentOnEnterDelegate(T2DSceneObject ourObject, T2DSceneObject theirObject);

    public class T2DSceneObject : TorqueObject
    {
        List<T2DSceneObject> _mounted = new List<T2DSceneObject>();

        public Vector2 Position { get; set; }
        public float Rotation { get; set; }
        public Vector2 Size { get; set; }
        public bool Visible { get; set; } = true;
        public int Layer { get; set; }
        public bool CollisionsEnabled { get; set; } = true;
        public TorqueObjectType ObjectType { get; set; } = TorqueObjectType.None;

        /// <summary>Named points that objects mount at: offsets from the centre at rotation 0, turning with the object.</summary>
        public Dictionary<string, Vector2> LinkPoints { get; private set; } = new Dictionary<string, Vector2>();

        public T2DPhysicsComponent Physics
        {
            get { return Components.FindComponent<T2DPhysicsComponent>(); }
        }

        public T2DCollisionComponent Collision
        {
            get { return Components.FindComponent<T2DCollisionComponent>(); }
        }

        public T2DWorldLimitComponent WorldLimit
        {
            get { return Components.FindComponent<T2DWorldLimitComponent>(); }
        }

        public bool TestObjectType(TorqueObjectType type)
        {
            return ObjectType != null && type != null && (ObjectType.Bits & type.Bits) != 0;
        }

        public T2DSceneObject MountedTo { get; private set; }
        public string MountedName { get; private set; }
        public bool OwnedByMount { get; private set; }
        public bool TrackMountRotation { get; set; } = true;
        public bool InheritMountVisibility { get; set; }

        public bool IsMounted
        {
            get { return MountedTo != null; }
        }

        /// <summary>
        /// Mounts this object on parent at the link point of that name ("", null or a name the
        /// parent lacks: its centre). From then on it rides on the parent; one owned by the
        /// parent is cloned, registered and deleted with it.
        /// </summary>
        public bool Mount(T2DSceneObject parent, string linkPoint, bool ownedByParent)
        {
            Dismount();
            MountedTo = parent;
            MountedName = linkPoint;
            OwnedByMount = ownedByParent;
            parent._mounted.Add(this);
            UpdateMount();
            return true;
        }

        public void Dismount()
        {
            if (MountedTo != null)
                MountedTo._mounted.Remove(this);
            MountedTo = null;
            MountedName = null;
        }

        /// <summary>The object mounted at that link point, or null.</summary>
        public T2DSceneObject GetMountedObject(string linkPoint)
        {
            return _mounted.Find(m => m.MountedName == linkPoint);
        }

        /// <summary>Adds the objects mounted at link points matching pattern ("*" matches all).</summary>
        public void GetMountedObjects(string pattern, List<T2DSceneObject> result)
        {
            foreach (T2DSceneObject mounted in _mounted)
                if (pattern == "*" || mounted.MountedName == pattern)
                    result.Add(mounted);
        }

        /// <summary>Puts a mounted object at its link point, turned and shown as the parent is where it follows it.</summary>
        internal void UpdateMount()
        {
            if (MountedTo == null)
                return;
            Vector2 offset;
            if (MountedName == null || !MountedTo.LinkPoints.TryGetValue(MountedName, out offset))
                offset = Vector2.Zero;
            float r = MathHelper.ToRadians(MountedTo.Rotation);
            float cos = (float)Math.Cos(r), sin = (float)Math.Sin(r);
            Position = MountedTo.Position + new Vector2(offset.X * cos - offset.Y * sin, offset.X * sin + offset.Y * cos);
            if (TrackMountRotation)
                Rotation = MountedTo.Rotation;
            if (InheritMountVisibility)
                Visible = MountedTo.Visible;
        }

        /// <summary>The copy gets its own copies of the objects this one owns through mounts.</summary>
        protected override void _OnCloned()
        {
            List<T2DSceneObject> owned = _mounted.FindAll(m => m.OwnedByMount);
            _mounted = new List<T2DSceneObject>();
            MountedTo = null;
            MountedName = null;
            foreach (T2DSceneObject child in owned)
            {
                T2DSceneObject copy = (T2DSceneObject)child.Clone();
                copy.Mount(this, child.MountedName, true);
            }
        }

        internal override void _OnRegistered()
        {
            foreach (T2DSceneObject child in _mounted.ToArray())
                if (child.OwnedByMount && !child.IsRegistered)
                    TorqueObjectDatabase.Instance.Register(child);
        }

        /// <summary>Its owned mounts go with it; the others are let go.</summary>
        internal override void _OnUnregistered()
        {
            foreach (T2DSceneObject child in _mounted.ToArray())
            {
                if (child.OwnedByMount)
                    child.MarkForDelete = true;
                else
                    child.Dismount();
            }
            Dismount();
        }

        internal bool Overlaps(T2DSceneObject other, out Vector2 contact)
        {
            Vector2 min = Vector2.Max(Position - Size / 2, other.Position - other.Size / 2);
            Vector2 max = Vector2.Min(Position + Size / 2, other.Position + other.Size / 2);
            contact = (min + max) / 2;
            return min.X <= max.X && min.Y <= max.Y;
        }
    }

    public class T2DSceneCamera : T2DSceneObject
    {
        /// <summary>The point the camera looks at: its position.</summary>
        public Vector2 CenterPosition
        {
            get { return Position; }
            set { Position = value; }
        }

        /// <summary>The width and height of the world it shows.</summary>
        public Vector2 Extent { get; set; } = new Vector2(1280, 720);
        public float FarDistance { get; set; }

        public void SetPosition(Vector2 position, bool resetInterpolation)
        {
            Position = position;
        }

        public Vector2 SceneMin
        {
            get { return Position - Extent / 2; }
        }

        public Vector2 SceneMax
        {
            get { return Position + Extent / 2; }
        }
    }

    public class T2DStaticSprite : T2DSceneObject
    {
        public RenderMaterial Material { get; set; }
    }

    public class T2DCollisionInfo
    {
        public Vector2 Position { get; set; }
    }

    public class T2DCollisionMaterial
    {
    }

    public class T2DPhysicsComponent : TorqueComponent
    {
        /// <summary>World units per second; the scene moves the object by it each tick.</summary>
        public Vector2 Velocity { get; set; }

        public float VelocityX
        {
            get { return Velocity.X; }
            set { Velocity = new Vector2(value, Velocity.Y); }
        }

        public float VelocityY
        {
            get { return Velocity.Y; }
            set { Velocity = new Vector2(Velocity.X, value); }
        }

        /// <summary>Degrees per second, clockwise.</summary>
        public float AngularVelocity { get; set; }

        /// <summary>Collision response that deletes the object it belongs to.</summary>
        public static void KillCollision(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info)
        {
            ourObject.MarkForDelete = true;
        }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            T2DPhysicsComponent copy = (T2DPhysicsComponent)obj;
            copy.Velocity = Velocity;
            copy.AngularVelocity = AngularVelocity;
        }
    }

    /// <summary>
    /// Each tick its object overlaps another with a collision component (of the CollidesWith
    /// type, when set), OnCollision runs, then the response it leaves in resolve.
    /// </summary>
    public class T2DCollisionComponent : TorqueComponent
    {
        public T2DOnCollisionDelegate OnCollision { get; set; }
        public T2DResolveCollisionDelegate ResolveCollision { get; set; }

        /// <summary>The type of objects it reacts to; null: every type.</summary>
        public TorqueObjectType CollidesWith { get; set; }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            T2DCollisionComponent copy = (T2DCollisionComponent)obj;
            copy.OnCollision = OnCollision;
            copy.ResolveCollision = ResolveCollision;
            copy.CollidesWith = CollidesWith;
        }
    }

    public enum T2DWorldLimitMode
    {
        /// <summary>Only OnWorldLimit runs.</summary>
        Null,
        /// <summary>The object is deleted.</summary>
        Kill,
    }

    /// <summary>When its object's bounds pass a limit, OnWorldLimit runs, then LimitMode acts.</summary>
    public class T2DWorldLimitComponent : TorqueComponent
    {
        public Vector2 MoveLimitMin { get; set; }
        public Vector2 MoveLimitMax { get; set; }
        public T2DWorldLimitMode LimitMode { get; set; }
        public T2DOnCollisionDelegate OnWorldLimit { get; set; }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            T2DWorldLimitComponent copy = (T2DWorldLimitComponent)obj;
            copy.MoveLimitMin = MoveLimitMin;
            copy.MoveLimitMax = MoveLimitMax;
            copy.LimitMode = LimitMode;
            copy.OnWorldLimit = OnWorldLimit;
        }

        internal void Check(T2DSceneObject obj)
        {
            Vector2 half = obj.Size / 2;
            Vector2 min = MoveLimitMin + half, max = MoveLimitMax - half;
            if (obj.Position.X >= min.X && obj.Position.Y >= min.Y && obj.Position.X <= max.X && obj.Position.Y <= max.Y)
                return;
            if (OnWorldLimit != null)
            {
                T2DResolveCollisionDelegate resolve = null;
                T2DCollisionMaterial material = null;
                OnWorldLimit(obj, null, new T2DCollisionInfo { Position = obj.Position }, ref resolve, ref material);
            }
            if (LimitMode == T2DWorldLimitMode.Kill)
                obj.MarkForDelete = true;
        }
    }

    /// <summary>A trigger area: _onEnter runs when an object comes to overlap its object; by default it calls OnEnter.</summary>
    public class DirectionalTriggerComponent : TorqueComponent
    {
        readonly HashSet<T2DSceneObject> _inside = new HashSet<T2DSceneObject>();

        public T2DTriggerComponentOnEnterDelegate OnEnter { get; set; }

        protected virtual void _onEnter(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info)
        {
            if (OnEnter != null)
                OnEnter(ourObject, theirObject);
        }

        public override void CopyTo(TorqueComponent obj)
        {
            base.CopyTo(obj);
            ((DirectionalTriggerComponent)obj).OnEnter = OnEnter;
        }

        internal void Check(T2DSceneObject ourObject, List<T2DSceneObject> objects)
        {
            foreach (T2DSceneObject their in objects)
            {
                Vector2 contact;
                if (their == ourObject || !their.Overlaps(ourObject, out contact))
                    _inside.Remove(their);
                else if (_inside.Add(their))
                    _onEnter(ourObject, their, new T2DCollisionInfo { Position = contact });
            }
        }
    }

    /// <summary>
    /// The scene's step, after the process list's tick: physics moves free objects, mounted ones
    /// follow their link points, world limits, triggers and collisions act.
    /// </summary>
    public static class T2DSceneGraph
    {
        public static void Tick(float dt)
        {
            List<T2DSceneObject> objects = TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>();
            foreach (T2DSceneObject obj in objects)
            {
                T2DPhysicsComponent physics = obj.Physics;
                if (physics != null && !obj.IsMounted)
                {
                    obj.Position += physics.Velocity * dt;
                    obj.Rotation += physics.AngularVelocity * dt;
                }
            }
            foreach (T2DSceneObject obj in objects)
                UpdateMounts(obj);
            foreach (T2DSceneObject obj in objects)
            {
                T2DWorldLimitComponent limit = obj.WorldLimit;
                if (limit != null && !obj.IsMounted)
                    limit.Check(obj);
            }
            objects.RemoveAll(o => o.MarkForDelete);
            foreach (T2DSceneObject obj in objects)
            {
                DirectionalTriggerComponent trigger = obj.Components.FindComponent<DirectionalTriggerComponent>();
                if (trigger != null)
                    trigger.Check(obj, objects);
            }
            List<KeyValuePair<T2DSceneObject, T2DCollisionComponent>> colliders = new List<KeyValuePair<T2DSceneObject, T2DCollisionComponent>>();
            foreach (T2DSceneObject obj in objects)
                if (obj.CollisionsEnabled && obj.Collision != null)
                    colliders.Add(new KeyValuePair<T2DSceneObject, T2DCollisionComponent>(obj, obj.Collision));
            foreach (KeyValuePair<T2DSceneObject, T2DCollisionComponent> ours in colliders)
                if (ours.Value.OnCollision != null || ours.Value.ResolveCollision != null)
                    foreach (KeyValuePair<T2DSceneObject, T2DCollisionComponent> theirs in colliders)
                        Collide(ours.Key, ours.Value, theirs.Key);
        }

        static void UpdateMounts(T2DSceneObject obj)
        {
            if (obj.IsMounted && obj.MountedTo.IsMounted)
                UpdateMounts(obj.MountedTo);
            obj.UpdateMount();
        }

        static void Collide(T2DSceneObject ours, T2DCollisionComponent collision, T2DSceneObject theirs)
        {
            Vector2 contact;
            if (ours == theirs || ours.MarkForDelete || theirs.MarkForDelete || ours.MountedTo == theirs || theirs.MountedTo == ours
                || (collision.CollidesWith != null && !theirs.TestObjectType(collision.CollidesWith)) || !ours.Overlaps(theirs, out contact))
                return;
            T2DCollisionInfo info = new T2DCollisionInfo { Position = contact };
            T2DResolveCollisionDelegate resolve = collision.ResolveCollision;
            T2DCollisionMaterial material = null;
            if (collision.OnCollision != null)
                collision.OnCollision(ours, theirs, info, ref resolve, ref material);
            if (resolve != null)
                resolve(ours, theirs, info);
        }
    }

    /// <summary>The spawn point a spawned object links back to.</summary>
    public class SpawnPointComponent : TorqueComponent
    {
    }

    public static class T2DVectorUtil
    {
        /// <summary>The unit vector of a heading: 0 is (0,-1), 90 is (1,0).</summary>
        public static Vector2 VectorFromAngle(float degrees)
        {
            double r = MathHelper.ToRadians(degrees);
            return new Vector2((float)Math.Sin(r), (float)-Math.Cos(r));
        }

        /// <summary>The heading of a world-space direction, 0 to 360.</summary>
        public static float AngleFromVector(Vector2 direction)
        {
            float degrees = MathHelper.ToDegrees((float)Math.Atan2(direction.X, -direction.Y));
            return degrees < 0 ? degrees + 360 : degrees;
        }

        public static float AngleFromTarget(Vector2 from, Vector2 to)
        {
            return AngleFromVector(to - from);
        }

        /// <summary>The heading a stick points at; a stick's +Y is up.</summary>
        public static float AngleFromInput(Vector2 stick)
        {
            return AngleFromVector(new Vector2(stick.X, -stick.Y));
        }

        public static Vector2 VelocityFromTarget(Vector2 from, Vector2 to, float speed)
        {
            Vector2 direction = to - from;
            if (direction == Vector2.Zero)
                return Vector2.Zero;
            direction.Normalize();
            return direction * speed;
        }
    }
}
