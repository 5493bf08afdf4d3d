/*
 * Shows a per-planet load picture with a "Press" prompt, then loads the space map once the player
 * presses A. The constructor unloads the previous scene and binds the controller. On_A sets a flag
 * and changes the text, and OnRender then counts frames before the blocking scene load and the
 * switch to a GuiPlay screen.
 */
using GarageGames.Torque.GUI;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Platform;
using GarageGames.Torque.Sim;
using GarageGames.Torque.XNA;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using StarterGame2D;
using Microsoft.Xna.Framework.Graphics;
using GarageGames.Torque.Core;

namespace StarterGame2D
{
	public class GuiLoadScreen : GUIBitmap, IGUIScreen
	{
      GUIText _loadText;
	   GUITextStyle styleMain = new GUITextStyle();
	   bool doneOnce = false;
      int countDown=10;

      public GuiLoadScreen()
		{
			this.Name = "GuiLoadScreen";
         GUIBitmapStyle bStyle = new GUIBitmapStyle();
         bStyle.SizeToBitmap = true;

         this.Style = bStyle;
         
         // The image name ends with Game.Instance.PlanetDone, so a value of 2 selects SpaceLoad_2.
         Bitmap = "data\\images\\gui\\SpaceLoad_" + Game.Instance.PlanetDone;

         styleMain = new GUITextStyle();
         styleMain.FontType = "data\\images\\fonts\\jim_38";
         styleMain.TextColor[CustomColor.ColorBase] = Color.White;
         styleMain.SizeToText = true;
         styleMain.Alignment = TextAlignment.JustifyLeft;
         styleMain.PreserveAspectRatio = true;
         
   
         styleMain.Font.Instance.Spacing = -10;


         _loadText = new GUIText();
         _loadText.Style = styleMain;
         _loadText.Position = new Vector2(800, 560);
         _loadText.Visible = true;
         _loadText.Folder = this;

         _loadText.Text = "Press @  when ready.";
         // Initial Actions Made
         Game.Instance.SceneLoader.UnloadLastScene();

         SetupInputMap();

      }



      #region IGUIScreen Members

      public void OnMainScreenWake(GUIControl mainGUI)
      {

      }

      #endregion

      private void SetupInputMap()
      {
         // On_A is passed as the break delegate with no make delegate.
         InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, new InputMap.BreakDelegate(On_A));
         // B is bound with no delegates, so pressing it does nothing here.
         InputMap.BindCommand(Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.B, null, null);
      }

      private void On_A()
      {
	      doneOnce = true;
         _loadText.Text = "Loading:";
         Game.Instance.SoundGroup.PlaySound("menuClick");
      }

      private void On_B()
      {
         doneOnce = true;
         _loadText.Text = "Loading:";
         Game.Instance.SoundGroup.PlaySound("menuClick");
      }
		public override void OnRender(Vector2 offset, RectangleF updateRect)
      {
			 // After A, ten rendered frames pass before loading, so "Loading:" is drawn first.
			 // Clearing doneOnce at zero makes the load and screen switch happen once.
			 if(doneOnce)
          {   
		    	countDown --;
		     	 if(countDown == 0)
			       {
				   doneOnce = false;
                        Game.Instance.SceneLoader.Load("data\\levels\\Space_Map.txscene");

                        GuiPlay g = new GuiPlay();
                        GUICanvas.Instance.SetContentControl(g);
               }
            }
			 base.OnRender(offset, updateRect);
      }
	}
}
