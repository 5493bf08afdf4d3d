using GarageGames.Torque.Core;
using GarageGames.Torque.XNA;
using GarageGames.Torque.Util;
using GarageGames.Torque.Platform;
#if XBOX
using GarageGames.Torque.Xbox;
#endif
using GarageGames.Torque.Sim;
using GarageGames.Torque.GUI;

namespace StarterGame2D
{
    public class GUITutSplashStyle : GUIStyle
    {

        private float _waitTime = 2.0f;
        private float _fadeTimeIn = 1.0f;
        private float _fadeTimeOut = 1.0f;

        public float FadeInSec
        {
            get { return _fadeTimeIn; }
            set { _fadeTimeIn = value; }
        }

        public float FadeOutSec
        {
            get { return _fadeTimeOut; }
            set { _fadeTimeOut = value; }
        }

        public float FadeWaitSec
        {
            get { return _waitTime; }
            set { _waitTime = value; }
        }
    }
}
