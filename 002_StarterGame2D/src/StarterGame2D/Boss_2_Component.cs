/*
 * Flies a boss scene object through a fixed, looping script of timed moves and turns, then runs a
 * shrinking crash once its hit count reaches GunCount. On registration, _fillList builds the
 * script and the component subscribes to ticks. Each ProcessTick advances a timer and fires the
 * current scripted step through _popEvent once that step's wait has passed. It then steers
 * rotation toward _rotateTo and position toward _moveTo. Script actions only set those targets or
 * teleport the boss, so all gradual motion happens in ProcessTick. When the crash starts, ticks go
 * to _doCrash instead, which does a one-time teardown, shrinks the boss each tick, and finally
 * removes it and shows the score screen.
 */
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
	[TorqueXmlSchemaType]
	public class Boss_2_Component : TorqueComponent, ITickObject
	{
		/// <summary>
		/// One script step: time is the number of seconds to wait after the previous step fired (or
		/// after registration, for the first step) before doAction runs.
		/// </summary>
		private struct _timeCommand
		{
			public float			time;
			public _actionDelegate	doAction;
		}

		private T2DSceneObject		_sceneObject;
		/// <summary>
		/// The looping script built by _fillList; _currentEvent is the index of the next step to
		/// fire and wraps back to 0 after the last one.
		/// </summary>
		private List<_timeCommand>	_actionQueue;
		private T2DSceneObject		_destructionEffect;
		private float				_speed;
		private float				_rotateSpeed;
		private float				_rotateTo;
		private Vector2				_moveTo;
		/// <summary>
		/// Seconds since the last step fired; _popEvent resets it to 0.
		/// </summary>
		private float				_currentTime;
		/// <summary>
		/// Set on the first crash tick so the teardown in _doCrash runs only once, while the
		/// shrinking repeats every tick.
		/// </summary>
		private bool				enginesOff;
		private int					_gunCount;
		private int					_currentEvent;
		/// <summary>
		/// Scratch value reused while filling the script; because it is a struct, each Add stores
		/// its own copy.
		/// </summary>
		private _timeCommand		_nextEvent;
		/// <summary>
		/// Found on the same owner at registration; ProcessTick compares its HitCount with
		/// _gunCount on every tick.
		/// </summary>
		private BossCountComponent	_countComp;
		private GameJunkCompnent.GameSounds	_destructionSound;

		private delegate void _actionDelegate();

		public T2DSceneObject SceneObject
		{
			get
			{
				return Owner as T2DSceneObject;
			}
		}

		public T2DSceneObject DestructionEffect
		{
			get
			{
				return _destructionEffect;
			}
			set
			{
				_destructionEffect = value;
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

		[TorqueXmlSchemaType(DefaultValue = "45")]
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

		public GameJunkCompnent.GameSounds DestructionSound
		{
			get
			{
				return _destructionSound;
			}
			set
			{
				_destructionSound = value;
			}
		}

		/// <summary>
		/// The HitCount value at which ProcessTick switches from the script to the crash sequence.
		/// </summary>
		public int GunCount
		{
			get
			{
				return _gunCount;
			}
			set
			{
				_gunCount = value;
			}
		}

		public virtual void ProcessTick(Move move, float dt)
		{
			_currentTime += dt;

			// From the tick this equality holds, the crash replaces the script, rotation and
			// movement for that tick.
			if(_countComp.HitCount == _gunCount)
			{
				_doCrash(dt);
				return;
			}
			
			// At most one step fires per tick, and any time beyond the wait is dropped: a 10 s
			// wait reached at 10.02 s fires the step and restarts the timer at 0.
			if(_currentTime >= _actionQueue[_currentEvent].time)
			{
				_popEvent();
			}

			if(_sceneObject.Rotation != _rotateTo)
			{
				// The difference is current minus target, wrapped to [-180, 180], so a positive
				// value means the boss should turn downward. For target 270 and current 10: 10 -
				// 270 = -260, wrapped to 100, so it turns down through 0 to 270, which is the
				// shorter 100-degree way.
				float difference = angleDiff(_rotateTo,_sceneObject.Rotation);

				// Within one degree the rotation snaps to the exact target, so the inequality
				// check above stops turning on later ticks.
				if(difference < 1 && difference > -1)
				{
					_sceneObject.Rotation = _rotateTo;
				}
				else
				{
					if(difference > 0)
					{
						_sceneObject.Rotation += -(_rotateSpeed * dt);
					}
					if(difference < 0)
					{
						_sceneObject.Rotation += _rotateSpeed * dt;
					}
				}
			}

			// Once _moveTo is within one tick's step the boss snaps to it; otherwise the velocity
			// is recomputed every tick toward _moveTo.
			if(Vector2.Distance(_sceneObject.Position,_moveTo) > _speed * dt)
			{
				_sceneObject.Physics.Velocity = 
					T2DVectorUtil.VelocityFromTarget(_sceneObject.Position,_moveTo,_speed);
			}
			else
			{
				_sceneObject.Position = _moveTo;
				_sceneObject.Physics.Velocity = Vector2.Zero;
			}
		}
		
		public virtual void InterpolateTick(float k)
		{
		}

		/// <summary>
		/// Only the configurable properties are copied; the clone builds its own script and timer
		/// in _OnRegister.
		/// </summary>
		public override void CopyTo(TorqueComponent obj)
		{
			base.CopyTo(obj);
			Boss_2_Component component = obj as Boss_2_Component;

			component.DestructionEffect					= DestructionEffect;
			component.Speed								= Speed;
			component.RotateSpeed						= RotateSpeed;
			component.DestructionSound					= DestructionSound;
			component.GunCount							= GunCount;
		        
		}

		/// <summary>
		/// The owner must be a T2DSceneObject. The script and the count component are both set up
		/// before the tick callback is added, and ProcessTick needs both.
		/// </summary>
		protected override bool _OnRegister(TorqueObject owner)
		{
			if (!base._OnRegister(owner) || !(owner is T2DSceneObject))
			{
				return (false);
			}
			_sceneObject = (T2DSceneObject)owner;

			_fillList();
			_countComp = _sceneObject.Components.FindComponent<BossCountComponent>();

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
		/// The first call stops the boss, deletes its engine, gun and launcher mounts, puts
		/// "Electric" clones on the engine mount points, removes "fortSpawn" if it exists, and
		/// clears enemies. Every call then shrinks the boss until its height is 25 or less.
		/// </summary>
		private void _doCrash(float t)
		{
			if(!enginesOff)
			{
				_sceneObject.Physics.Velocity = Vector2.Zero;

				_sceneObject.GetMountedObject("Engine1").MarkForDelete = true;
				_sceneObject.GetMountedObject("Engine2").MarkForDelete = true;
				_sceneObject.GetMountedObject("Engine3").MarkForDelete = true;
				_sceneObject.GetMountedObject("Engine4").MarkForDelete = true;

				_sceneObject.GetMountedObject("Gun4").MarkForDelete = true;
				_sceneObject.GetMountedObject("Gun5").MarkForDelete = true;
				_sceneObject.GetMountedObject("Launcher1").MarkForDelete = true;

				// Each engine mount point gets its own registered clone of the "Electric"
				// template.
				T2DSceneObject eltrical1 =
				TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
				TorqueObjectDatabase.Instance.Register(eltrical1);
				eltrical1.Mount(_sceneObject,"Engine1",true);

				T2DSceneObject eltrical2 =
				TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
				TorqueObjectDatabase.Instance.Register(eltrical2);
				eltrical2.Mount(_sceneObject,"Engine2",true);

				T2DSceneObject eltrical3 =
				TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
				TorqueObjectDatabase.Instance.Register(eltrical3);
				eltrical3.Mount(_sceneObject,"Engine3",true);

				T2DSceneObject eltrical4 =
				TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("Electric").Clone() as T2DSceneObject;
				TorqueObjectDatabase.Instance.Register(eltrical4);
				eltrical4.Mount(_sceneObject,"Engine4",true);

				enginesOff = true;

				T2DSceneObject portal = 
				TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("fortSpawn");
				if(portal != null)
					portal.MarkForDelete = true;

				_KillEmAll();
			}

			Vector2 newSize = _sceneObject.Size;
			// Shrinking is a fixed 0.5% per tick, regardless of dt. A height of 50 reaches 25
			// after 139 ticks, and on each of those ticks the shadow offset drops to 90%.
			if(newSize.Y > 25)
			{
				newSize *= 0.995f;
				_sceneObject.Size = newSize;
				float offset = _sceneObject.Components.FindComponent<gp_Shadow>().Offset;
				_sceneObject.Components.FindComponent<gp_Shadow>().Offset = offset*0.9f;
			}
			else
			{
				// The end of the crash: it plays the sound and places the explosion clone where
				// the boss is, if these are set, then deletes the boss, halts the hero and pushes
				// the score screen.
				if(_destructionSound != GameJunkCompnent.GameSounds.None)
				{
					GameJunkCompnent.PlaySFX(_destructionSound);
				}
				if(_destructionEffect != null)
				{

					T2DSceneObject explo = _destructionEffect.Clone() as T2DSceneObject;
					explo.Position = _sceneObject.Position;
					explo.Rotation = _sceneObject.Rotation;

					TorqueObjectDatabase.Instance.Register(explo);

				}

				_sceneObject.MarkForDelete = true;

				T2DSceneObject heroObj = 
				TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("hero");
				if(heroObj != null)
				{
					heroObj.Components.FindComponent<in_DualStickControls>().Acceleration = 0;
					heroObj.Physics.Velocity = Vector2.Zero;
				}

				GuiScoreScreen entry = new GuiScoreScreen();
				GUICanvas.Instance.PushDialogControl(entry,0);
			}

		}

		/// <summary>
		/// It builds one bitmask from the "nme", "BonusPickup", "nme_bullet" and "nme_spawner"
		/// object types, and marks every registered scene object whose type shares any bit with it.
		/// </summary>
		private void _KillEmAll()
		{
			ulong BitMask = 0;

			List<T2DSceneObject> _allSceneObjects = 
				TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>();

			TorqueObjectType objType;

			objType = TorqueObjectDatabase.Instance.GetObjectType("nme");
			BitMask = objType.Bits;

			objType = TorqueObjectDatabase.Instance.GetObjectType("BonusPickup");
			BitMask |= objType.Bits;

			objType = TorqueObjectDatabase.Instance.GetObjectType("nme_bullet");
			BitMask |= objType.Bits;

			objType = TorqueObjectDatabase.Instance.GetObjectType("nme_spawner");
			BitMask |= objType.Bits;

			for(int i = 0; i < _allSceneObjects.Count; i++)
			{
				if((_allSceneObjects[i].ObjectType.Bits & BitMask) != 0ul)
				{
					_allSceneObjects[i].MarkForDelete = true;
				}
			}

		}

		/// <summary>
		/// Step order is the script order, and it loops. The waits add up to 93 s per cycle. For
		/// example, the boss turns to 270 at 10 s, heads off left 5 s later, then re-enters from
		/// the right 8 s after that.
		/// </summary>
		private void _fillList()
		{
			_nextEvent = new _timeCommand();
			_actionQueue = new List<_timeCommand>();

			_nextEvent.time = 10;
			_nextEvent.doAction = new _actionDelegate(turn_2_270);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 5;
			_nextEvent.doAction = new _actionDelegate(exitStageLeft);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 8;
			_nextEvent.doAction = new _actionDelegate(enterStageRight);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 12;
			_nextEvent.doAction = new _actionDelegate(turn_2_0);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 3;
			_nextEvent.doAction = new _actionDelegate(exitStageTop);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 5;
			_nextEvent.doAction = new _actionDelegate(enterStageBottom);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 12;
			_nextEvent.doAction = new _actionDelegate(turn_2_90);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 3;
			_nextEvent.doAction = new _actionDelegate(exitStageRight);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 8;
			_nextEvent.doAction = new _actionDelegate(enterStageLeft);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 12;
			_nextEvent.doAction = new _actionDelegate(turn_2_180);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 3;
			_nextEvent.doAction = new _actionDelegate(exitStageBottom);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 3;
			_nextEvent.doAction = new _actionDelegate(_sineLeft);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 1;
			_nextEvent.doAction = new _actionDelegate(_sineRight);
			_actionQueue.Add(_nextEvent);

			_nextEvent.time = 8;
			_nextEvent.doAction = new _actionDelegate(enterStageTop);
			_actionQueue.Add(_nextEvent);

		}

		private void turn_2_90()
		{
			_rotateTo = 90f;
		}

		private void turn_2_180()
		{
			_rotateTo = 180f;
		}

		private void turn_2_270()
		{
			_rotateTo = 270f;
		}

		private void turn_2_0()
		{
			_rotateTo = 0;
		}

		private void goto_center()
		{
			_moveTo = Vector2.Zero;
		}

		/// <summary>
		/// Exit steps only set a target at a screen edge; ProcessTick then flies the boss there at
		/// _speed.
		/// </summary>
		private void exitStageLeft()
		{
			_moveTo = new Vector2(-90f,0);
		}

		private void exitStageRight()
		{
			_moveTo = new Vector2(90f,0);
		}

		private void exitStageTop()
		{
			_moveTo = new Vector2(0,-78f);
		}

		private void exitStageBottom()
		{
			_moveTo = new Vector2(0,78f);
		}

		/// <summary>
		/// Entry steps teleport the boss to an edge and set its rotation and target rotation
		/// together, so it does not turn, then send it to the centre.
		/// </summary>
		private void enterStageLeft()
		{
			_sceneObject.Position = new Vector2(-90f,0);
			_sceneObject.Rotation = 90f;
			_rotateTo = 90f;
			_moveTo = Vector2.Zero;
		}

		private void enterStageRight()
		{
			_sceneObject.Position = new Vector2(90f,0);
			_sceneObject.Rotation = 270f;
			_rotateTo = 270f;
			_moveTo = Vector2.Zero;
		}

		private void enterStageTop()
		{
			_sceneObject.Position = new Vector2(0,-78f);
			_sceneObject.Rotation = 180f;
			_rotateTo = 180f;
			_moveTo = Vector2.Zero;
		}

		private void enterStageBottom()
		{
			_sceneObject.Position = new Vector2(0,78f);
			_sceneObject.Rotation = 0;
			_rotateTo = 0;
			_moveTo = Vector2.Zero;
		}

		private void _sineLeft()
		{
			sineAttack(false);
		}

		private void _sineRight()
		{
			sineAttack(true);
		}

		/// <summary>
		/// It clones the "spawn_2R" or "spawn_2L" template at x = 67.5 or -67.5. If the template
		/// isn't found, it does nothing.
		/// </summary>
		private void sineAttack( bool _stageRight )
		{
			T2DSceneObject waveSpawn;
			Vector2 _pos;

			if(_stageRight)
			{
				waveSpawn = 
					TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("spawn_2R");
				_pos = new Vector2(67.5f,0);
			}
			else
			{
				waveSpawn = 
					TorqueObjectDatabase.Instance.FindObject<T2DSceneObject>("spawn_2L");
				_pos = new Vector2(-67.5f,0);
			}

			if(waveSpawn != null)
			{
				T2DSceneObject _spawn = 
					waveSpawn.Clone() as T2DSceneObject;

				_spawn.Position = _pos;

				TorqueObjectDatabase.Instance.Register(_spawn);
			}
		}

		/// <summary>
		/// It runs the current step, advances the index with wraparound, and restarts the wait
		/// timer.
		/// </summary>
		private void _popEvent()
		{
			_actionQueue[_currentEvent].doAction.Invoke();

			_currentEvent++;
			
			if(_currentEvent == _actionQueue.Count)
			{
				_currentEvent = 0;
			}
			
			_currentTime = 0;
		}

		/// <summary>
		/// Returns secondAngle minus firstAngle, wrapped into [-180, 180]; for example,
		/// angleDiff(270, 10) gives -260 + 360 = 100.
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
