/*
 * Adds a minimap to the GUI when registered on a scene object. It creates and registers its own
 * camera, then puts a 200 by 200 scene view in the canvas's top-right area that draws only objects
 * of the "minimap" type. Both are kept in fields so that unregistering can detach the view and
 * unregister the camera.
 */
using GarageGames.Torque.Core;
using GarageGames.Torque.Util;
using GarageGames.Torque.XNA;
using GarageGames.Torque.T2D;
using GarageGames.Torque.GUI;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace StarterGame2D
{
   [TorqueXmlSchemaType]
   public class MiniMapComponent : TorqueComponent
   {
      public T2DSceneObject SceneObject
      {
         get { return Owner as T2DSceneObject; }
      }

      // Kept so that unregistering takes the view and its camera away again.
      T2DSceneCamera _miniCamara;
      GUISceneview _view;
      public override void CopyTo(TorqueComponent obj)
      {
         base.CopyTo(obj);
      }

      protected override bool _OnRegister(TorqueObject owner)
      {
         if (!base._OnRegister(owner))
            return false;

         if (!(owner is T2DSceneObject))
            return false;

         // Objects appear in the minimap only if they carry this object type; everything else is
         // filtered out by the view's RenderMask.
         TorqueObjectType mask = TorqueObjectDatabase.Instance.GetObjectType("minimap");
         
         T2DSceneCamera miniCamara = new T2DSceneCamera();
         miniCamara.CenterPosition = new Vector2(0f, 0f);
         // Fixed at the world origin with a 1250 by 1250 extent, independent of the owner's
         // position.
         miniCamara.Extent = new Vector2(1250f, 1250f);

         TorqueObjectDatabase.Instance.Register(miniCamara);
         _miniCamara = miniCamara;

         GUIStyle style = new GUIStyle();
         GUISceneview view = new GUISceneview();
         view.Style = style;
         view.Camera = miniCamara;
         view.RenderMask = mask;
         view.Visible = true;
         view.Folder = GUICanvas.Instance.Folder;
         _view = view;
         view.Size = new Vector2(200, 200);

         // An x of 824 plus a width of 200 puts the view's right edge at 1024.
         view.Position = new Vector2(824, 0);

         return true;
      }

      protected override void _OnUnregister()
      {
         _view.Folder = null;
         TorqueObjectDatabase.Instance.Unregister(_miniCamara);
         base._OnUnregister();
      }

      protected override void _RegisterInterfaces(TorqueObject owner)
      {
         base._RegisterInterfaces(owner);
      }
   }
}
