/*
 * Spawns clones of a template object around the owner's rectangle on a randomized timer, up to a
 * fixed count. ProcessTick advances a clock, and when it passes _fireTime, fireSpawn places one
 * clone according to SpawnLocation, registers it and draws the next interval. Once SpawnCount
 * clones exist, the next timer expiry marks the owner for deletion. _OnRegister must run first to
 * cache the owner and seed the timer.
 */
using System;
using System.Collections.Generic;
using GarageGames.Torque.Core;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.T2D;
using GarageGames.Torque.GUI;
using GarageGames.Torque.Sim;
using GarageGames.Torque.Util;
using GarageGames.Torque.XNA;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

namespace StarterGame2D
{
   [TorqueXmlSchemaType]
   public class ai_SpawnArea : TorqueComponent, ITickObject
   {
      public T2DSceneObject SceneObject
      {
         get { return Owner as T2DSceneObject; }
      }
      #region SpawnSide
      /// <summary>
      /// fireSpawn casts these to int and draws random ints for Edges and LeftTopRight, so the
      /// declared order of Top through Bottom matters.
      /// </summary>
      public enum SpawnSide
      {
         Area,
         Edges,
         Center,
         Top,
         Left,
         Right,
         Bottom,
         LeftTopRight

      }
      #endregion

      #region Properties

      #region SpawnObject
      T2DSceneObject _spawnObject;
      public T2DSceneObject SpawnObject
      {
         get { return _spawnObject; }
         set { _spawnObject = value;}
      }
      #endregion

      #region SpawnCount
      /// <summary>
      /// Total clones this component will make; _currentCount tracks progress and is not copied by
      /// CopyTo.
      /// </summary>
      int _spawnCount = 50;
      [TorqueXmlSchemaType(DefaultValue = "50")]
      public int SpawnCount
      {
         get { return _spawnCount; }
         set { _spawnCount = value; }
      }
      #endregion

      #region SpawnTime
      float _spawnTime = 2;
      [TorqueXmlSchemaType(DefaultValue = "2")]
      public float SpawnTime
      {
         get { return _spawnTime; }
         set { _spawnTime = value; }
      }
      #endregion

      #region SpawnVariance
      /// <summary>
      /// The interval is drawn from max(0, SpawnTime - SpawnVariance) over a width of 2 *
      /// SpawnVariance; defaults 2 and 1 give 1 to 3 seconds.
      /// </summary>
      float _spawnVariance = 1;
      [TorqueXmlSchemaType(DefaultValue = "1")]
      public float SpawnVariance
      {
         get { return _spawnVariance; }
         set { _spawnVariance = value; }
      }
      #endregion

      #region SpawnEnabled
      /// <summary>
      /// Checked at spawn time, not in ProcessTick, so the clock keeps running while spawning is
      /// disabled.
      /// </summary>
      bool _spawnEnabled = true;
      [TorqueXmlSchemaType(DefaultValue = "true")]
      public bool SpawnEnabled
      {
         get { return _spawnEnabled; }
         set { _spawnEnabled = value; }
      }
      #endregion

      #region SpawnLocation
      SpawnSide _spawnLocation = SpawnSide.Area;
      [TorqueXmlSchemaType(DefaultValue = "Area")]
      public SpawnSide SpawnLocation
      {
         get { return _spawnLocation; }
         set { _spawnLocation = value; }
      }
      #endregion

      #endregion
      
      T2DSceneObject _sceneObject;
      #region vars
      int _currentCount;
      float _currentTime = 0;
      float _minTime;
      float _fireTime;
      float _diffTime;
      int _mySide;

      #endregion

      #region Process and Interp Tick
      public virtual void ProcessTick(Move move, float dt)
      {
            _currentTime = _currentTime + dt;
            // The clock is reset only in fireSpawn after a spawn, so while spawning is disabled or
            // the template is null this branch runs on every tick.
            if (_currentTime > _fireTime)
            {
               fireSpawn();
            }
         }

      public virtual void InterpolateTick(float k)
      {

	   }
      #endregion

      #region CopyTo
      public override void CopyTo(TorqueComponent obj)
      {
         base.CopyTo(obj);

         ai_SpawnArea safeTarget = obj as ai_SpawnArea;
         safeTarget.SpawnObject = this.SpawnObject;
         safeTarget.SpawnCount = this.SpawnCount;
         safeTarget.SpawnTime = this.SpawnTime;
         safeTarget.SpawnVariance = this.SpawnVariance;
         safeTarget.SpawnEnabled = this.SpawnEnabled;
         safeTarget.SpawnLocation = this.SpawnLocation;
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
         // Clamped at zero, so SpawnTime 0.5 and SpawnVariance 1 give a range of 0 to 2 rather
         // than -0.5 to 1.5.
         _minTime = MathHelper.Max(0.0f, _spawnTime - _spawnVariance);
         _diffTime = _spawnVariance * 2;
         _fireTime = _minTime + (_diffTime * TorqueUtil.GetFastRandomFloat());
        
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

      private void fireSpawn()
      {
         // Once the count is reached, the next expiry marks the owner for deletion instead of
         // spawning.
         if (_currentCount < _spawnCount)
         {   
            if (_spawnEnabled)
            {
               if (_spawnObject == null)
                  return;

               // A new interval is drawn before placement; _minTime and _diffTime are fixed at
               // registration, so later SpawnTime changes have no effect.
               _fireTime = _minTime + (_diffTime * TorqueUtil.GetFastRandomFloat());
               _currentTime = 0;
               T2DSceneObject tSpawn = _spawnObject.Clone() as T2DSceneObject;
            
               // Edges and LeftTopRight are replaced by random ints from GetFastRandomInt; any
               // result with no matching case leaves the clone at the template's copied position.
               _mySide = (int) _spawnLocation;
               if (_mySide == (int)SpawnSide.Edges)
                  _mySide = TorqueUtil.GetFastRandomInt(3, 7);
               if (_mySide == (int)SpawnSide.LeftTopRight)
                  _mySide = TorqueUtil.GetFastRandomInt(3, 6);

               switch (_mySide)
               {
                  case (int)SpawnSide.Area: //Area
                    
                     // Uniform over the owner's rectangle. Example: position (100, 0) and size
                     // (40, 20) give x in 80..120 and y in -10..10.
                     tSpawn.Position = new Vector2((TorqueUtil.GetFastRandomFloat() * _sceneObject.Size.X) + (_sceneObject.Position.X - (_sceneObject.Size.X / 2)), (TorqueUtil.GetFastRandomFloat() * _sceneObject.Size.Y) + (_sceneObject.Position.Y - (_sceneObject.Size.Y / 2)));
                     break;

                  case (int)SpawnSide.Center: //center
                     tSpawn.Position = _sceneObject.Position;
                     break;

                  case (int)SpawnSide.Top: //topEdge
                     // Random x across the width, y fixed at Position.Y - Size.Y / 2.
                     tSpawn.Position = new Vector2((TorqueUtil.GetFastRandomFloat() * _sceneObject.Size.X) + (_sceneObject.Position.X - (_sceneObject.Size.X / 2)), (_sceneObject.Position.Y - (_sceneObject.Size.Y / 2)));
                     break;

                  case (int)SpawnSide.Left: //LeftEdge
                     
                     // x fixed at the left side (Position.X - Size.X / 2), random y across the
                     // height.
                     tSpawn.Position = new Vector2((_sceneObject.Position.X - (_sceneObject.Size.X / 2)), (TorqueUtil.GetFastRandomFloat() * _sceneObject.Size.Y) + (_sceneObject.Position.Y - (_sceneObject.Size.Y / 2)));
                     break;

                  case (int)SpawnSide.Right: //RightEdge
                     tSpawn.Position = new Vector2((_sceneObject.Position.X + (_sceneObject.Size.X / 2)), (TorqueUtil.GetFastRandomFloat() * _sceneObject.Size.Y) + (_sceneObject.Position.Y - (_sceneObject.Size.Y / 2)));
                    
                     break;

                  case (int)SpawnSide.Bottom: //Bottom Edge
                     // Same random x as Top, with y at Position.Y + Size.Y / 2.
                     tSpawn.Position = new Vector2((TorqueUtil.GetFastRandomFloat() * _sceneObject.Size.X) + (_sceneObject.Position.X - (_sceneObject.Size.X / 2)), (_sceneObject.Position.Y + (_sceneObject.Size.Y / 2)));
                     break;
               }

               TorqueObjectDatabase.Instance.Register(tSpawn);
               // Counts spawns made, not clones still alive.
               _currentCount = _currentCount + 1;
            }
         }
         else
            _sceneObject.MarkForDelete = true;

      }
   }
}
