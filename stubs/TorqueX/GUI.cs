// Stand-in for the Torque X engine's GUI (GarageGames.Torque.GUI): controls, styles and the canvas,
// drawn by a plain text renderer that prints one line whenever what is shown changes.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using GarageGames.Torque.Core;
using GarageGames.Torque.MathUtil;
using GarageGames.Torque.Sim;
using GarageGames.Torque.T2D;
using Microsoft.Xna.Framework;

namespace GarageGames.Torque.GUI
{
    /// <summary>A screen the canvas shows; the game's screens declare OnMainScreenWake themselves.</summary>
    public interface IGUIScreen
    {
    }

    public enum CustomColor
    {
        ColorBase,
    }

    public enum TextAlignment
    {
        JustifyLeft,
        JustifyRight,
    }

    public enum HorizSizing
    {
        Right,
        Width,
        Left,
    }

    public class GUIControl : TorqueObject
    {
        readonly List<GUIControl> _controls = new List<GUIControl>();
        GUIControl _folder;
        InputMap _inputMap;

        public GUIStyle Style { get; set; }
        public Vector2 Size { get; set; }
        public Vector2 Position { get; set; }
        public bool Visible { get; set; } = true;
        public HorizSizing HorizSizing { get; set; }

        /// <summary>The parent; setting it adds this control after the parent's others, which is drawing order.</summary>
        public GUIControl Folder
        {
            get { return _folder; }
            set
            {
                if (_folder != null)
                    _folder._controls.Remove(this);
                _folder = value;
                if (value != null)
                    value._controls.Add(this);
            }
        }

        public IReadOnlyList<GUIControl> Controls
        {
            get { return _controls; }
        }

        /// <summary>Live without a push while this control is the canvas's content.</summary>
        public InputMap InputMap
        {
            get { return _inputMap ?? (_inputMap = new InputMap()); }
        }

        /// <summary>Called every frame while shown; renders the visible child controls.</summary>
        public virtual void OnRender(Vector2 offset, RectangleF updateRect)
        {
            foreach (GUIControl control in _controls.ToArray())
                if (control.Visible)
                    control.OnRender(offset + control.Position, updateRect);
        }
    }

    public class GUIBitmap : GUIControl
    {
        /// <summary>An image path without extension; the images are missing art, so only the name is shown.</summary>
        public string Bitmap { get; set; }
        public float Opacity { get; set; } = 1f;
    }

    public class GUIText : GUIControl
    {
        public string Text { get; set; }
    }

    public class GUISceneview : GUIControl
    {
        T2DSceneCamera _camera;

        /// <summary>The camera it looks through; without one set, the scene's camera (the object named "Camera").</summary>
        public T2DSceneCamera Camera
        {
            get { return _camera ?? TorqueObjectDatabase.Instance.FindObject<T2DSceneCamera>("Camera"); }
            set { _camera = value; }
        }

        /// <summary>The types it shows; null: every type.</summary>
        public TorqueObjectType RenderMask { get; set; }

        /// <summary>What it draws: the visible registered objects of its types inside its camera's view.</summary>
        public List<T2DSceneObject> ShownObjects
        {
            get
            {
                T2DSceneCamera camera = Camera;
                if (camera == null || !camera.IsRegistered)
                    return new List<T2DSceneObject>();
                return TorqueObjectDatabase.Instance.FindRegisteredObjects<T2DSceneObject>().FindAll(o =>
                    o != camera && o.Visible && (RenderMask == null || o.TestObjectType(RenderMask))
                    && o.Position.X >= camera.SceneMin.X && o.Position.Y >= camera.SceneMin.Y
                    && o.Position.X <= camera.SceneMax.X && o.Position.Y <= camera.SceneMax.Y);
            }
        }
    }

    public class GUIStyle
    {
        public bool PreserveAspectRatio { get; set; }
    }

    public class GUIBitmapStyle : GUIStyle
    {
        public bool SizeToBitmap { get; set; }
        public bool IsOpaque { get; set; }
    }

    public class GUITextStyle : GUIStyle
    {
        string _fontType;

        /// <summary>Setting it resolves Font at once: styles of one font type share its instance.</summary>
        public string FontType
        {
            get { return _fontType; }
            set
            {
                _fontType = value;
                Font = FontResource.Get(value);
            }
        }

        public FontResource Font { get; private set; }
        public ColorCollection TextColor { get; } = new ColorCollection();
        public bool SizeToText { get; set; }
        public TextAlignment Alignment { get; set; }
    }

    public class ColorCollection
    {
        readonly Color[] _colors = new Color[Enum.GetValues(typeof(CustomColor)).Length];

        public Color this[CustomColor which]
        {
            get { return _colors[(int)which]; }
            set { _colors[(int)which] = value; }
        }
    }

    public class FontResource
    {
        static readonly Dictionary<string, FontResource> Loaded = new Dictionary<string, FontResource>();

        FontResource(string name)
        {
            Instance = new GUIFont { Name = name };
        }

        public GUIFont Instance { get; }

        internal static FontResource Get(string name)
        {
            FontResource font;
            if (!Loaded.TryGetValue(name, out font))
                Loaded.Add(name, font = new FontResource(name));
            return font;
        }
    }

    public class GUIFont
    {
        public string Name { get; internal set; }
        public int Spacing { get; set; }
    }

    public class GUICanvas : GUIControl
    {
        readonly List<GUIControl> _dialogs = new List<GUIControl>();

        public static GUICanvas Instance { get; internal set; }

        /// <summary>The canvas is the root folder: a control put in it is drawn over every screen.</summary>
        public new GUIControl Folder
        {
            get { return this; }
        }

        public GUIControl ContentControl { get; private set; }

        public IReadOnlyList<GUIControl> DialogControls
        {
            get { return _dialogs; }
        }

        public TextRenderer Renderer { get; } = new TextRenderer();

        /// <summary>Shows the control as the screen; the old one, also where it made itself a child of the canvas, and the dialogs over it go.</summary>
        public void SetContentControl(GUIControl control)
        {
            if (ContentControl != null && ContentControl != control && ContentControl.Folder == this)
                ContentControl.Folder = null;
            ContentControl = control;
            _dialogs.Clear();
        }

        public void PushDialogControl(GUIControl dialog, int layer)
        {
            _dialogs.Add(dialog);
        }

        public void PopDialogControl(string name)
        {
            int i = _dialogs.FindLastIndex(d => d.Name == name);
            if (i >= 0)
                _dialogs.RemoveAt(i);
        }

        /// <summary>One frame: OnRender on the content control, the dialogs and the canvas's own children, then the text renderer.</summary>
        public void RenderFrame()
        {
            RectangleF screen = new RectangleF(0, 0, 1280, 720);
            List<GUIControl> shown = new List<GUIControl>();
            if (ContentControl != null)
                shown.Add(ContentControl);
            shown.AddRange(_dialogs);
            foreach (GUIControl control in shown)
                control.OnRender(control.Position, screen);
            foreach (GUIControl control in Controls.ToArray())
                if (control.Visible && !shown.Contains(control))
                    control.OnRender(control.Position, screen);
            Renderer.Render(this);
        }
    }

    /// <summary>
    /// The renderer: a line naming the screen's class and its visible bitmaps and texts, then each
    /// dialog's, written to Output whenever it differs from the last line written.
    /// </summary>
    public class TextRenderer
    {
        public TextWriter Output { get; set; } = Console.Out;

        public string LastLine { get; private set; }

        public void Render(GUICanvas canvas)
        {
            string line = Describe(canvas);
            if (line == LastLine)
                return;
            LastLine = line;
            Output.WriteLine(line);
            Output.Flush();
        }

        public static string Describe(GUICanvas canvas)
        {
            List<string> parts = new List<string>();
            if (canvas.ContentControl != null)
                parts.Add(Describe(canvas.ContentControl));
            foreach (GUIControl dialog in canvas.DialogControls)
                parts.Add(Describe(dialog));
            foreach (GUIControl control in canvas.Controls)
                if (control.Visible && control != canvas.ContentControl && !canvas.DialogControls.Contains(control))
                    parts.Add(Describe(control));
            return string.Join(" | ", parts);
        }

        static string Describe(GUIControl screen)
        {
            StringBuilder line = new StringBuilder(screen.GetType().Name + ":");
            AddShown(screen, line);
            return line.ToString();
        }

        static void AddShown(GUIControl control, StringBuilder line)
        {
            GUIBitmap bitmap = control as GUIBitmap;
            if (bitmap != null && !string.IsNullOrEmpty(bitmap.Bitmap))
            {
                line.Append(' ').Append(bitmap.Bitmap.Substring(bitmap.Bitmap.LastIndexOfAny(new[] { '\\', '/' }) + 1));
                // A bitmap not sized to its image is drawn at the Size it was given (bars, icons): its width follows.
                GUIBitmapStyle style = bitmap.Style as GUIBitmapStyle;
                if (bitmap.Size.X > 0 && (style == null || !style.SizeToBitmap))
                    line.Append(':').Append((int)Math.Round(bitmap.Size.X));
            }
            GUIText text = control as GUIText;
            if (text != null && !string.IsNullOrEmpty(text.Text))
                line.Append(" \"").Append(text.Text).Append('"');
            foreach (GUIControl child in control.Controls)
                if (child.Visible)
                    AddShown(child, line);
        }
    }
}
