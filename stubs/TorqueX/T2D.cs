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
        public TorqueObjectType ObjectType { get; set; }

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

        /// <summary>Mounts this object on parent at the link point of that name ("" or null: its centre).</summary>
        public bool Mount(T2DSceneObject parent, string linkPoint, bool ownedByParent)
        {
            Dismount();
            MountedTo = parent;
            MountedName = linkPoint;
            OwnedByMount = ownedByParent;
            parent._mounted.Add(this);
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

        protected override void _OnCloned()
        {
            _mounted = new List<T2DSceneObject>();
            MountedTo = null;
            MountedName = null;
        }
    }

    public class T2DSceneCamera : T2DSceneObject
    {
        public Vector2 CenterPosition { get; set; }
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

        /// <summary>Degrees per second.</summary>
        public float AngularVelocity { get; set; }

        /// <summary>Collision response that deletes the object it belongs to.</summary>
        public static void KillCollision(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info)
        {
            ourObject.MarkForDelete = true;
        }
    }

    public class T2DCollisionComponent : TorqueComponent
    {
        public T2DOnCollisionDelegate OnCollision { get; set; }
        public T2DResolveCollisionDelegate ResolveCollision { get; set; }
    }

    public class T2DWorldLimitComponent : TorqueComponent
    {
        public Vector2 MoveLimitMin { get; set; }
        public Vector2 MoveLimitMax { get; set; }
    }

    /// <summary>A trigger area: _onEnter runs when an object enters it.</summary>
    public class DirectionalTriggerComponent : TorqueComponent
    {
        protected virtual void _onEnter(T2DSceneObject ourObject, T2DSceneObject theirObject, T2DCollisionInfo info)
        {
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
