/*
 * Steers the owning scene object toward a target and fires clones of a projectile template at
 * randomized intervals. Each tick, ProcessTick turns the object's rotation a fixed step toward the
 * target, sets its velocity along the new heading and advances a fire clock. When the clock passes
 * the current fire time, _fire spawns the projectile and draws the next interval. _OnRegister
 * caches the owner and main camera, seeds the first fire time and hooks the component into the
 * process list, so Target must be assigned before ticking starts.
 */
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using Microsoft.Xna.Framework;
using StarterGame2D;
using GarageGames.Torque.T2D;
using GarageGames.Torque.Util;
using GarageGames.Torque.Platform;

namespace StarterGame2D.GameKit.ai
{
   [TorqueXmlSchemaType]
   public class ai_Chase : TorqueComponent, ITickObject
   {
      /// <summary>
      /// Null when the owner is not a T2DSceneObject, because of the "as" cast.
      /// </summary>
      public T2DSceneObject SceneObject
      {
         get { return Owner as T2DSceneObject; }
      }

      #region Properties
      #region Target
      /// <summary>
      /// Read on every tick with no null check, so it must be set before the first ProcessTick.
      /// </summary>
      T2DSceneObject _target;
      public T2DSceneObject Target
      {
         get { return _target; }
         set { _target = value; }
      }
      #endregion

      #region Speed
      /// <summary>
      /// Length of the velocity vector written each tick; the direction comes from the current
      /// rotation.
      /// </summary>
      float _speed = 10;
      [TorqueXmlSchemaType(DefaultValue = "10")]
      public float Speed
      {
         get { return _speed; }
         set { _speed = value; }
      }
      #endregion

      #region Rotate Speed
      /// <summary>
      /// Turn per second, in the same degrees that angleDiff returns; at 90 and dt 0.5 the heading
      /// moves 45 per tick.
      /// </summary>
      float _rotateSpeed = 90;
      [TorqueXmlSchemaType(DefaultValue = "90")]
      public float RotateSpeed
      {
         get { return _rotateSpeed; }
         set { _rotateSpeed = value; }
      }
      #endregion

      #region Projectile
      T2DSceneObject _projectile;
      public T2DSceneObject Projectile
      {
         get { return _projectile; }
         set { _projectile = value; }
      }
      #endregion

      #region FireRate
      /// <summary>
      /// Upper end of the fire interval: _OnRegister and _fire draw it from FireRate - RateVariance
      /// up to FireRate, so defaults 2 and 1 give 1 to 2 seconds.
      /// </summary>
      float _fireRate = 2;
      [TorqueXmlSchemaType(DefaultValue = "2")]
      public float FireRate
      {
         get { return _fireRate; }
         set { _fireRate = value; }
      }
      #endregion

      #region RateVariance
      float _rateVariance = 1;
      [TorqueXmlSchemaType(DefaultValue = "1")]
      public float RateVariance
      {
         get { return _rateVariance; }
         set { _rateVariance = value; }
      }
      #endregion

      #region ProjectileSpeed
      float _projectileSpeed = 120;
      [TorqueXmlSchemaType(DefaultValue = "120")]
      public float ProjectileSpeed
      {
         get { return _projectileSpeed; }
         set { _projectileSpeed = value; }
      }
      #endregion

      #region FireSound
      GameJunkCompnent.GameSounds _fireSound;
      public GameJunkCompnent.GameSounds FireSound
      {
         get { return _fireSound; }
         set { _fireSound = value; }
      }
      #endregion

      /// <summary>
      /// Half-extent of the world-limit box given to each projectile: a 256 by 144 box centered on
      /// the chaser at the moment it fires.
      /// </summary>
      Vector2 newMax = new Vector2(128,72);
      #region OnCamera
      bool _camera = false;
      [TorqueXmlSchemaType(DefaultValue="false")]
      public bool OnCamera
      {
         get { return _camera; }
         set { _camera = value; }
      }
      #endregion

      #endregion

      #region CopyTo
      /// <summary>
      /// Copies only the configured properties; timers, the cached owner and the camera are filled
      /// in by _OnRegister on the copy.
      /// </summary>
      public override void CopyTo(TorqueComponent obj)
      {
         base.CopyTo(obj);

         ai_Chase safeTarget = obj as ai_Chase;
         safeTarget.Target = this.Target;
         safeTarget.Speed = this.Speed;
         safeTarget.RotateSpeed = this.RotateSpeed;
         safeTarget.Projectile = this.Projectile;
         safeTarget.FireRate = this.FireRate;
         safeTarget.RateVariance = this.RateVariance;
         safeTarget.ProjectileSpeed = this.ProjectileSpeed;
         safeTarget.FireSound = this.FireSound;
         safeTarget.OnCamera = this.OnCamera;
      }
      #endregion

      #region vars
      T2DSceneObject _sceneObject;
      T2DSceneCamera _mainCamera;
      float _currentTime;
      float _minTime;
      float _fireTime;
      #endregion

      #region Process and Interp Tick
      public virtual void ProcessTick(Move move, float dt)
      {
         // newAngle is the heading toward the target; angleDiff gives the signed shortest turn
         // from it to the current rotation.
         float newAngle = T2DVectorUtil.AngleFromTarget(_sceneObject.Position, _target.Position);
         float rotateAngle = angleDiff(newAngle, _sceneObject.Rotation);

         // The full step is always taken, never clamped to the remaining angle. Example: target at
         // 350, rotation 10 gives diff 20, so rotation drops through 0 toward 350.
         if (rotateAngle > 0)
            _sceneObject.Rotation += -(_rotateSpeed * dt);
         if (rotateAngle < 0)
            _sceneObject.Rotation += (_rotateSpeed * dt);
         // Velocity follows the updated heading, not the target direction, so the chaser curves
         // toward the target instead of sliding straight at it.
         _sceneObject.Physics.Velocity = T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation) * _speed;

         // With OnCamera set, the fire clock runs only while the chaser is on screen.
         if (!_camera || _onCamera())
            _currentTime = _currentTime + dt;
         if (_currentTime > _fireTime)
         {
            _fire();
         }
      }

      public virtual void InterpolateTick(float k)
      {

      }
      #endregion

      #region OnRegister
      protected override bool _OnRegister(TorqueObject owner)
      {
         if (!base._OnRegister(owner))
            return false;

         if (!(owner is T2DSceneObject))
            return false;

         _sceneObject = (T2DSceneObject)owner;
         // Found by the name "Camera"; only _onCamera reads it, and only when OnCamera is set.
         _mainCamera = TorqueObjectDatabase.Instance.FindObject<T2DSceneCamera>("Camera");
         _currentTime = 0;
         // Seeds the first shot: with FireRate 2 and RateVariance 1, _minTime is 1 and _fireTime
         // falls between 1 and 2.
         _minTime = _fireRate - _rateVariance;
         _fireTime = _minTime + ((TorqueUtil.GetFastRandomFloat()) * _rateVariance);
         
         // Register with the process list for notifications.
         ProcessList.Instance.AddTickCallback(Owner, this);
         return true;
      }
      #endregion

      #region OnUnRegister
      protected override void _OnUnregister()
      {
         base._OnUnregister();
      }
      #endregion
        
      #region RegisterInterfaces
      protected override void _RegisterInterfaces(TorqueObject owner)
      {
         base._RegisterInterfaces(owner);
      }
      #endregion

      /// <summary>
      /// Returns secondAngle minus firstAngle, wrapped into -180..180. Example: 10 - 350 = -340,
      /// plus 360 gives 20.
      /// </summary>
      private float angleDiff(float firstAngle, float secondAngle)
      {
         float diff = secondAngle - firstAngle;

         while (diff < -180)
            diff += 360;
         while (diff > 180)
            diff -= 360;

         return diff;
      }

      private void _fire()
      {
         if (_projectile != null)
         {
				// The template stays unregistered; only the clone enters the world, and it needs a
				// T2DWorldLimitComponent for the limits below.
				T2DSceneObject proj = _projectile.Clone() as T2DSceneObject;
			
				T2DWorldLimitComponent limiter = proj.Components.FindComponent<T2DWorldLimitComponent>();

				proj.Rotation = _sceneObject.Rotation;
            proj.Position = _sceneObject.Position;
				// Limits are taken around the chaser's current position, so each projectile is
				// bounded near where it was fired.
				limiter.MoveLimitMin = SceneObject.Position - newMax;
				limiter.MoveLimitMax = SceneObject.Position + newMax;

				proj.Physics.Velocity = T2DVectorUtil.VectorFromAngle(_sceneObject.Rotation) * _projectileSpeed;
            TorqueObjectDatabase.Instance.Register(proj);

            if (_fireSound != GameJunkCompnent.GameSounds.None)
			       GameJunkCompnent.PlaySFX(_fireSound);

            // The clock and the next interval are reset only after a projectile is spawned.
            _currentTime = 0;
            _fireTime = _minTime + ((TorqueUtil.GetFastRandomFloat()) * _rateVariance);
         }

      }
      private bool _onCamera()
      {
         // Strict inequalities, so a chaser exactly on the camera's scene edge counts as off
         // screen.
         if (_sceneObject.Position.X > _mainCamera.SceneMin.X && _sceneObject.Position.X < _mainCamera.SceneMax.X &&
                _sceneObject.Position.Y > _mainCamera.SceneMin.Y && _sceneObject.Position.Y < _mainCamera.SceneMax.Y)
         {
            return true;
         }
         else
            return false;
      }
   }
}
