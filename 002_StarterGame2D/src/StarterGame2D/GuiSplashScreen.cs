using GarageGames.Torque.GUI;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.XNA;
using Microsoft.Xna.Framework;

namespace StarterGame2D
{
    /// <summary>
    /// A full-screen splash: its bitmap fades in, holds and fades out as GUITutSplashStyle sets
    /// out, then the game goes on from the studio splash to the GarageGames one, and from that to
    /// the start screen.
    /// </summary>
    public class GuiSplashScreen : GUIBitmap, IGUIScreen
    {
        GUITutSplashStyle _style = new GUITutSplashStyle();
        float _totalTime = 0;
        bool _finished = false;

        public GuiSplashScreen(string bitmap)
            : base()
        {
            Name = "GuiSplashScreen";
            Style = _style;
            Bitmap = bitmap;
            // Starts fully transparent so the image fades in.
            Opacity = 0;
        }

        public void OnMainScreenWake(GUIControl mainGUI)
        {
        }

        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            base.OnRender(offset, updateRect);
            if (_finished)
                return;

            _totalTime += (float)TorqueEngineComponent.Instance.GameTime.ElapsedGameTime.TotalSeconds;
            if (_totalTime < _style.FadeInSec)
                Opacity = _totalTime / _style.FadeInSec;
            else if (_totalTime < _style.FadeInSec + _style.FadeWaitSec)
                Opacity = 1.0f;
            else if (_totalTime < _style.FadeInSec + _style.FadeWaitSec + _style.FadeOutSec)
                Opacity = 1.0f - (_totalTime - _style.FadeInSec - _style.FadeWaitSec) / _style.FadeOutSec;
            else
            {
                _finished = true;
                Opacity = 0;
                // Game.BeginRun shows the studio splash; OnFinishedLoadSplashStudio shows SplashGG.
                if (Bitmap.EndsWith("splashStudio", System.StringComparison.OrdinalIgnoreCase))
                    Game.Instance.OnFinishedLoadSplashStudio();
                else
                    Game.Instance.OnFinishedLoadSplashGarageGames();
            }
        }
    }
}
