/*
 * Spawns random enemy templates on a circle around a target while enabled, on a timer that
 * difficulty shortens. _OnRegister scales SpawnTime and SpawnVariance by Game.Instance.Difficulty,
 * stores the scaled values for ResetTimes, and seeds the first interval. ProcessTick advances the
 * clock only while Enable is true. On expiry fireSpawn spawns near a visible target, or zeroes the
 * clock through ResetTimes when the target is hidden.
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
   public class ai_SpawnSpace : TorqueComponent, ITickObject
   {
      public T2DSceneObject SceneObject
      {
         get { return Owner as T2DSceneObject; }
      }

      #region Properties

      #region SpawnTemplate
      /// <summary>
      /// Five slots exposed as SpawnTemplate0 to SpawnTemplate4; fireSpawn picks one at random, and
      /// how many can be picked depends on Game.Instance.PlanetDone.
      /// </summary>
      T2DSceneObject[] _spawnTemplate = new T2DSceneObject[5];
      public T2DSceneObject SpawnTemplate0
      {
         get { return _spawnTemplate[0]; }
         set { _spawnTemplate[0] = value; }
      }
      public T2DSceneObject SpawnTemplate1
      {
         get { return _spawnTemplate[1]; }
         set { _spawnTemplate[1] = value; }
      }
      public T2DSceneObject SpawnTemplate2
      {
         get { return _spawnTemplate[2]; }
         set { _spawnTemplate[2] = value; }
      }
      public T2DSceneObject SpawnTemplate3
      {
         get { return _spawnTemplate[3]; }
         set { _spawnTemplate[3] = value; }
      }
      public T2DSceneObject SpawnTemplate4
      {
         get { return _spawnTemplate[4]; }
         set { _spawnTemplate[4] = value; }
      }
      #endregion

      #region Target
      T2DSceneObject _target;
      public T2DSceneObject Target
      {
         get { return _target; }
         set { _target = value; }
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
      float _spawnVariance = 1;
      [TorqueXmlSchemaType(DefaultValue = "1")]
      public float SpawnVariance
      {
         get { return _spawnVariance; }
         set { _spawnVariance = value; }
      }
      #endregion

      #region Enable
      /// <summary>
      /// Off by default, so nothing spawns until something sets it true.
      /// </summary>
      bool _enable = false;
      [TorqueXmlSchemaType(DefaultValue = "false")]
      public bool Enable
      {
         get { return _enable; }
         set { _enable = value; }
      }
      #endregion

      #endregion
      T2DSceneObject _sceneObject;
      Vector2 _tmpVect;
      T2DSceneObject _theSpawn;
      #region vars
      float _currentTime = 0;
      float _fireTime;
      float _minTime;
      float _maxTime;
      float _diffTime;
      float _resetTime;
      float _resetVaraince;
      #endregion

      #region CopyTo
      public override void CopyTo(TorqueComponent obj)
      {
         base.CopyTo(obj);

         ai_SpawnSpace safeTarget = obj as ai_SpawnSpace;
         safeTarget.SpawnTemplate0 = this.SpawnTemplate0;
         safeTarget.SpawnTemplate1 = this.SpawnTemplate1;
         safeTarget.SpawnTemplate2 = this.SpawnTemplate2;
         safeTarget.SpawnTemplate3 = this.SpawnTemplate3;
         safeTarget.SpawnTemplate4 = this.SpawnTemplate4; 
         safeTarget.Target = this.Target;
         safeTarget.SpawnTime = this.SpawnTime;
         safeTarget.SpawnVariance = this.SpawnVariance;
         safeTarget.Enable = this.Enable;
      }
      #endregion

      #region Process and Interp Tick
      public virtual void ProcessTick(Move move, float dt)
      {
         // While disabled the clock stays frozen, so enabling resumes from the time already
         // accumulated.
         if (_enable)
         {
            _currentTime = _currentTime + dt;
            if (_currentTime > _fireTime)
            {
               fireSpawn();
            }
         }
      }

      public virtual void InterpolateTick(float k)
      {

      }
      #endregion

      #region ResetTimes
      /// <summary>
      /// Restores SpawnTime and SpawnVariance to the values captured at registration, after
      /// difficulty scaling, and zeroes the timer. _fireTime keeps its current value.
      /// </summary>
      public void ResetTimes()
      {
         SpawnTime = _resetTime;
         SpawnVariance = _resetVaraince;
         _currentTime = 0;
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

         // Difficulty 1 scales both values by 0.95 and 2 by 0.9; other values leave them
         // unchanged. Example: 2 and 1 at difficulty 2 become 1.8 and 0.9.
         if (Game.Instance.Difficulty == 1)
         {
            _spawnTime = _spawnTime * 0.95f;
            _spawnVariance = _spawnVariance * 0.95f;
         }
         if (Game.Instance.Difficulty == 2)
         {
            _spawnTime = _spawnTime * 0.9f;
            _spawnVariance = _spawnVariance * 0.9f;

         }
         // Captured after scaling, so ResetTimes restores the difficulty-adjusted values, not the
         // configured ones.
         _resetTime = _spawnTime;
         _resetVaraince = _spawnVariance;
         // The interval spans SpawnTime ± SpawnVariance with the lower end clamped at zero; 1.8
         // and 0.9 give 0.9 to 2.7 seconds.
         _minTime = MathHelper.Max(0.0f, _spawnTime - _spawnVariance);
         _maxTime = _spawnTime + _spawnVariance;
         _diffTime = _maxTime - _minTime;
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
         // Target is dereferenced without a null check, so it must be assigned before Enable is
         // turned on.
         if (Target.Visible)
         {
            // The template index range grows with PlanetDone: 2 plus the number of planets done is
            // passed to GetFastRandomInt.
            int rndMulti = 2 + Game.Instance.PlanetDone;
            // A whole-degree random angle turned into a direction vector for the spawn offset.
            _tmpVect = T2DVectorUtil.VectorFromAngle((float)TorqueUtil.GetFastRandomInt(0, 360));
            _theSpawn = (T2DSceneObject)_spawnTemplate[TorqueUtil.GetFastRandomInt(rndMulti)].Clone();
            // The clone lands 75 units from the target along that direction, on a circle around
            // the target.
            _theSpawn.Position = (75.0f * _tmpVect) + _target.Position;
            TorqueObjectDatabase.Instance.Register(_theSpawn);
            // Recomputed on every spawn, so changes to SpawnTime or SpawnVariance made since
            // registration take effect on the next interval.
            _minTime = MathHelper.Max(0.0f, _spawnTime - _spawnVariance);
            _maxTime = _spawnTime + _spawnVariance;
            _diffTime = _maxTime - _minTime;
            _fireTime = _minTime + (_diffTime * TorqueUtil.GetFastRandomFloat());
            _currentTime = 0;
         }
         else
            ResetTimes();

      }
   }
}
