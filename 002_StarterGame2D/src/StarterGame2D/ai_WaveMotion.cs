/*
 * Moves a scene object along a wave by setting its heading each tick from a precomputed sine
 * table, indexed by the object's horizontal position. Registration fills a 256-entry table with
 * Frequency cycles of a sine wave, with Frequency capped at 60, then subscribes to ticks. Each
 * tick maps the x position to a table entry and builds a direction whose x part is -1 or +1,
 * according to Left2Right, and whose y part is that entry. That direction sets both the rotation
 * and the velocity.
 */
using System;
using GarageGames.Torque.Core;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
	[TorqueXmlSchemaType]
	public class ai_WaveMotion : TorqueComponent, ITickObject
	{
		private T2DSceneObject	_sceneObject;
		private float[]			_sineTable;
		private float			_frequency;
		private float			_amplitude;
		private float			_speed;
		private bool			_pathMotion;
		private bool			_left2Right;
		private int				_currentIndex;

		public T2DSceneObject SceneObject
		{
			get
			{
				return Owner as T2DSceneObject;
			}
		}

		[TorqueXmlSchemaType(DefaultValue = "10")]
		public float Speed
		{
			get
			{
				return _speed;
			}
			set
			{
				_speed = value;
			}
		}

		[TorqueXmlSchemaType(DefaultValue = "10")]
		public float Frequency
		{
			get
			{
				return _frequency;
			}
			set
			{
				_frequency = value;
			}
		}

		[TorqueXmlSchemaType(DefaultValue = "100")]
		public float Amplitude
		{
			get
			{
				return _amplitude;
			}
			set
			{
				_amplitude = value;
			}
		}

		[TorqueXmlSchemaType(DefaultValue = "false")]
		public bool Left2Right
		{
			get
			{
				return _left2Right;
			}
			set
			{
				_left2Right = value;
			}
		}

		[TorqueXmlSchemaType(DefaultValue = "false")]
		public bool PathMotion
		{
			get
			{
				return _pathMotion;
			}
			set
			{
				_pathMotion = value;
			}
		}
		public virtual void ProcessTick(Move move, float dt)
		{

			// look up this object's position in table
			int x = (int)_sceneObject.Position.X + 64;
			// It truncates x, adds 64, doubles the result and clamps it to 0..255, so the table
			// covers x from -64 to about 64. For example, x = -10 gives (-10 + 64) * 2 = index
			// 108, and any x of 64 or more uses entry 255.
			int i = System.Math.Min(255, System.Math.Max( x * 2 , 0)); 
			_currentIndex = i;

			Vector2 _dir;

			if(_left2Right)
			{
				_dir = new Vector2(1,_sineTable[i]);
			}
			else
			{
				_dir = new Vector2(-1,_sineTable[i]);
			}

			_sceneObject.Rotation = T2DVectorUtil.AngleFromVector(_dir);

			// The direction isn't normalised: (±1, s) has a length between 1 and about 1.41, so
			// the actual speed varies from Speed to about 1.41 × Speed along the wave.
			_sceneObject.Physics.Velocity = _dir * _speed;

		}

		public virtual void InterpolateTick(float k)
		{
		}

		/// <summary>
		/// All five properties are copied; the clone builds its own sine table when it registers.
		/// </summary>
		public override void CopyTo(TorqueComponent obj)
		{
			base.CopyTo(obj);
			ai_WaveMotion thisObj = obj as ai_WaveMotion;

			thisObj.Speed								= Speed;
			thisObj.Frequency							= Frequency;
			thisObj.Amplitude							= Amplitude;
			thisObj.Left2Right							= Left2Right;
			thisObj.PathMotion							= PathMotion;
		        
		}

		protected override bool _OnRegister(TorqueObject owner)
		{
			if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
			{
				return (false);
			}
			_sceneObject = (T2DSceneObject)owner;
			_sineTable = new float[256];
			_fillSineTable();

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

		private void _fillSineTable()
		{
			int length = _sineTable.Length;

			// The field itself is overwritten, so Frequency reads back capped. At 60, each cycle
			// spans about 4.3 table entries.
			_frequency = System.Math.Min(_frequency,60);
			
			for( int i = 0; i < _sineTable.Length; i++ )
			{
				// Entry i is sin(2π·i·f/256), so the table holds f whole cycles. With the default
				// 10, one cycle covers 25.6 entries, which is 12.8 units of x.
				_sineTable[i] = (float)System.Math.Sin( 2*MathHelper.Pi * i * _frequency / length );
			}
		}
	}
}
