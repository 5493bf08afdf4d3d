/*
 * Swings a scene object's rotation back and forth between AngleRight and AngleLeft, measured
 * relative to the object it is mounted to. Registration captures the mount parent and subscribes
 * to ticks. Each tick rotates by RotateSpeed degrees per second in the current direction, then
 * checks the angle relative to the parent against the limit it is heading for, and reverses
 * direction when that limit is reached.
 */
using System;
using GarageGames.Torque.Core;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;

namespace StarterGame2D
{
	[TorqueXmlSchemaType]
	public class ai_SwingGun : TorqueComponent, ITickObject
	{
		private T2DSceneObject	_sceneObject;
		private float			_rotateOffset;
		private float			_rotateSpeed;
		private float			_angleRight;
		private float			_angleLeft;
		/// <summary>
		/// True while rotation is increasing toward AngleRight; false while it is decreasing toward
		/// AngleLeft.
		/// </summary>
		private bool			_swingPlus = true;
		private float			_ang;
		/// <summary>
		/// Captured once at registration. If it is null, _rotateOffset stays 0 and the swing limits
		/// are absolute angles.
		/// </summary>
		private T2DSceneObject	_mountedTo;


		public T2DSceneObject SceneObject
		{
			get
			{
				return Owner as T2DSceneObject;
			}
		}

		[TorqueXmlSchemaType(DefaultValue = "90")]
		public float RotateSpeed
		{
			get
			{
				return _rotateSpeed;
			}
			set
			{
				_rotateSpeed = value;
			}
		}

		[TorqueXmlSchemaType(DefaultValue = "90")]
		public float AngleRight
		{
			get
			{
				return _angleRight;
			}
			set
			{
				_angleRight = value;
			}
		}

		[TorqueXmlSchemaType(DefaultValue = "270")]
		public float AngleLeft
		{
			get
			{
				return _angleLeft;
			}
			set
			{
				_angleLeft = value;
			}
		}
		
		public virtual void ProcessTick(Move move, float dt)
		{
			if(_mountedTo != null)
			{
				// The parent's rotation is read every tick, so the swing follows the parent as it
				// turns.
				_rotateOffset = _mountedTo.Rotation;
			}

			if(_swingPlus)
			{

				_sceneObject.Rotation += _rotateSpeed * dt;

				float difference = 
					angleDiff( _angleRight, ( _sceneObject.Rotation - _rotateOffset ) );

				// The upward swing reverses only within 2 degrees on either side of AngleRight.
				if(difference < 2 && difference > -2 )
				{
					_swingPlus = false;
				}
				
			}
			else
			{
				_sceneObject.Rotation += -(_rotateSpeed * dt);

				float difference = 
					angleDiff( _angleLeft, ( _sceneObject.Rotation - _rotateOffset ) );

				// This check is one-sided: any wrapped difference under 2 reverses the swing. With
				// AngleLeft 270, a relative angle of 271 (difference 1) reverses it, and so does a
				// relative angle of 100 (difference -170).
				if(difference < 2 )
				{
					_swingPlus = true;
				}

			}
		}

		public virtual void InterpolateTick(float k)
		{
		}

		public override void CopyTo(TorqueComponent obj)
		{
			base.CopyTo(obj);
			ai_SwingGun thisObj = obj as ai_SwingGun;

			thisObj.RotateSpeed							= RotateSpeed;
			thisObj.AngleRight							= AngleRight;
			thisObj.AngleLeft							= AngleLeft;
		        
		}

		protected override bool _OnRegister(TorqueObject owner)
		{
			if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
			{
				return (false);
			}
			_sceneObject = (T2DSceneObject)owner;
			_ang = _angleRight;
			_mountedTo = _sceneObject.MountedTo;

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

		/// <summary>
		/// Returns secondAngle minus firstAngle, wrapped into [-180, 180].
		/// </summary>
		private float angleDiff( float firstAngle, float secondAngle)
		{
			float difference = secondAngle - firstAngle;
			while (difference < -180) difference += 360;
			while (difference > 180) difference -= 360;
			return difference;
		}
	}
}
