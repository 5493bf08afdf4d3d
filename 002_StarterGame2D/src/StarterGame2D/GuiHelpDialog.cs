/*
 * Shows a sequence of five guide images, one at a time. Each image fades in over 1 s, stays fully
 * opaque for 3 s, then fades out over 1 s. After the last image, the dialog pops itself off the
 * canvas. The constructor builds the image name list and a single child bitmap, and the sequence
 * swaps that bitmap's path to move on. Timing runs from OnRender, which calls UpdateSequence on
 * every drawn frame, so the sequence only advances while the dialog is being rendered. _totalTime
 * and _current hold the progress between frames.
 */
using GarageGames;
using GarageGames.Torque;
using GarageGames.Torque.Core;
using GarageGames.Torque.Sim;
using GarageGames.Torque.Util;
using GarageGames.Torque;
using GarageGames.Torque.Platform;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.GUI;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Storage;
using Microsoft.Xna.Framework.GamerServices;
using GarageGames.Torque.XNA;




namespace StarterGame2D
{
    public class GuiHelpDialog : GUIControl, IGUIScreen
    {

        #region Private Members


        // Create our border and background objects
        GUIBitmapStyle popStyle;
        /// <summary>
        /// The one child bitmap reused for every guide image. Only its Bitmap path and Opacity
        /// change as the sequence runs.
        /// </summary>
        GUIBitmap popMap;

        #endregion

        #region Private Members

        GUITextStyle styleMain = new GUITextStyle();
        GUIBitmapStyle bitmapStyle = new GUIBitmapStyle();

        /// <summary>
        /// Seconds elapsed within the current image's fade cycle. Reset to 0 each time the sequence
        /// moves to the next image.
        /// </summary>
        float _totalTime;
        float _fadeInSec;
        float _fadeWaitSec;
        float _fadeOutSec;

        /// <summary>
        /// Index into _images of the image on show. When it reaches _images.Length, the sequence is
        /// over and the dialog is popped.
        /// </summary>
        int _current;
        string[] _images;

        #endregion

        public GuiHelpDialog()
            : base()
        {
            Name = "GuiHelpDialog";
            // The count of 5 here must match the loop bound below. UpdateSequence uses
            // _images.Length to decide when the sequence ends.
            _images = new string[5];
            for (int i = 0; i < 5; i++)
            {
                _images[i] = "guide_" + i;
            }

            _fadeInSec = 1.0f;
            _fadeWaitSec = 3.0f;
            _fadeOutSec = 1.0f;
            
            // Set our control style, our default dialog style
            GUIStyle style = new GUIStyle();
            Style = style;

            // Set up our background color and style
            popStyle = new GUIBitmapStyle();

            // Create our border
            popMap = new GUIBitmap();

            // Make our border and on-Opaque bitmap
            popStyle.IsOpaque = false;

            // Assign to our style

            popMap.Style = popStyle;
            // _current is still 0 here, so the first guide image is loaded.
            popMap.Bitmap = "data\\images\\gui\\"+_images[_current];

            popMap.Size = new Vector2(689, 240);

            // Turn it on
            popMap.Visible = true;
            // Starting fully transparent makes the first image fade in rather than appear at full
            // strength.
            popMap.Opacity = 0;//fading images 1 sec fade in, 3 sec stay, 1 second fade out


            // Add our background to the main dialog
            popMap.Position = new Vector2(300, 360);
            // Setting Folder to this dialog makes the bitmap a child, so it is drawn as part of
            // the dialog.
            popMap.Folder = this;

        }

        public void OnMainScreenWake(GUIControl mainGUI)
        {

        }

        public override void OnRender(Vector2 offset, RectangleF updateRect)
        {
            base.OnRender(offset, updateRect);
            // Timing advances once per render, after the base class has drawn the children.
            UpdateSequence();
        }

        public void UpdateSequence()
        {
            if(_current < _images.Length)
            {
                // The Milliseconds component is cast to float before dividing, so the division is
                // not integer. For example, a 16 ms frame adds 0.016 s.
                _totalTime += (float)TorqueEngineComponent.Instance.GameTime.ElapsedGameTime.Milliseconds / 1000;

                if(_totalTime < _fadeInSec)
                {
                    // Fade-in ramp. At 0.5 s with a 1 s fade-in, opacity is 0.5.
                    popMap.Opacity = _totalTime/_fadeInSec;
                }
                else if(_totalTime < _fadeInSec + _fadeWaitSec)
                {
                    popMap.Opacity = 1.0f;
                }
                else if (_totalTime < _fadeInSec + _fadeWaitSec + _fadeOutSec)
                {
                    float temp = _totalTime - (_fadeInSec + _fadeWaitSec);
                    // Fade-out ramp measured from the end of the hold. At 4.25 s, temp is 0.25 and
                    // opacity is 0.75.
                    popMap.Opacity = 1.0f - (temp / _fadeOutSec);
                }
                else
                {

                    // The full 5 s cycle is over. Move to the next image and restart the cycle
                    // timer.
                    _current ++;
                    _totalTime = 0;
                    if(_current < _images.Length)
                    {
                        popMap.Bitmap = "data\\images\\gui\\" + _images[_current];
                    }
                    else
                    {
                        _totalTime = 0;
                    }
                }

            }
            else
            {
                // Once every image has played, the dialog asks the canvas to pop the control by
                // the Name set in the constructor. This repeats on any later render that still
                // reaches this branch.
                GUICanvas.Instance.PopDialogControl("GuiHelpDialog");
            }
        }
    }
}
