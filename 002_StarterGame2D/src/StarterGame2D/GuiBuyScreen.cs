/*
 * Shows the trial-mode purchase screen and routes player 1's gamepad buttons: A returns to the
 * main menu, B exits the game, and X opens the marketplace or a Live sign-in prompt. Every render
 * checks whether the game is still a trial, and once it is not, the screen replaces itself with
 * the thank-you screen.
 */
using GarageGames.Torque.Core;
using GarageGames.Torque.GUI;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;


using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Storage;
using Microsoft.Xna.Framework.Content;
using GarageGames.Torque.XNA;

namespace StarterGame2D
{
    public class GuiBuyScreen : GUIBitmap, IGUIScreen
    {
        public GuiBuyScreen()
            : base()
        {
            Name = "GuiBuyScreen";

            GUIBitmapStyle style = new GUIBitmapStyle();
            style.SizeToBitmap = true;
            Style = style;
            Bitmap = "data\\images\\gui\\BuyScreen";

            SetupInputMap();
        }

        #region IGUIScreen Members

        public void OnMainScreenWake(GUIControl mainGUI)
        {
        }

        #endregion


        private void SetupInputMap()
        {
            InputMap.BindCommand( Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.A, null, On_A );
            InputMap.BindCommand( Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.B, null, On_B);
            InputMap.BindCommand( Game.Instance.Player1ControllerIndex, (int)XGamePadDevice.GamePadObjects.X, null, On_X);
        }
        #region OnRender
        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            // Because this check runs every frame, a purchase made from the marketplace switches
            // screens as soon as the trial flag clears.
            if ( !Guide.IsTrialMode ){
                GuiThankScreen newWorld = new GuiThankScreen();
                GUICanvas.Instance.SetContentControl(newWorld);
            }
            base.OnRender( offset, updateRect );
        }
        #endregion OnRender
        private void On_A()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            GuiMainMenu newWorld = new GuiMainMenu();
            GUICanvas.Instance.SetContentControl(newWorld);
        }

        private void On_B()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            TorqueEngineComponent.Instance.Exit();
        }

        private void On_X()
        {
            Game.Instance.SoundGroup.PlaySound("menuClick");
            PlayerIndex player = (PlayerIndex)Game.Instance.Player1ControllerIndex;

            // When the player cannot buy, the sign-in guide opens with one pane and online
            // accounts only, since purchasing needs a Live account.
            if ( CanBuyGame( player ) )
                Guide.ShowMarketplace( player );
            else
                Guide.ShowSignIn( 1, true );
        }

        public bool CanBuyGame( PlayerIndex player )
        {
            // A controller with no signed-in profile yields null here, which counts as unable to
            // buy.
            SignedInGamer gamer = Gamer.SignedInGamers[ player ];
            if ( gamer == null )
                return false;

            if ( !gamer.IsSignedInToLive )
                return false;

            // A profile signed in to Live can still lack purchase rights, so this privilege
            // decides the final answer.
            return gamer.Privileges.AllowPurchaseContent;
        } // CanBuyGame()
    }
}
