// Stand-in for the camera SDK Elvimex_FactoryDotNET (not to be had here): the stand-in's own plain
// view window. It shows frames either as a child of a window handed over by the caller or in a
// small window of its own, with zoom, pan, stretch, mouse-wheel zoom and a cursor readout.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Threading;
using System.Windows.Forms;
using static Elvimex_FactoryDotNET.Elvimex_FactoryWrapper;

namespace Elvimex_FactoryDotNET
{
    internal class ImageView : Control
    {
        static readonly Dictionary<IntPtr, ImageView> views = new Dictionary<IntPtr, ImageView>();

        Bitmap image;
        Form ownForm;
        float zoom = 1f;
        PointF center = new PointF(float.NaN, float.NaN);
        Point cursor = new Point(-1, -1);
        int pending;

        public bool Stretch;
        public bool AutoShow = true;
        public bool EnableMouseZoom;
        public bool EnableMouseCursorDisplay;
        public int DisplayedFrames;

        ImageView()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            // Like a native view window it takes no keyboard focus from the form it sits in, so
            // the form's keys (the replay window's, for one) stay with the form.
            SetStyle(ControlStyles.Selectable, false);
            BackColor = Color.Black;
        }

        // A child of the control behind parentHandle, or a window of its own when there is none.
        internal static ImageView Open(IntPtr parentHandle, string title, RECT rect)
        {
            ImageView view = new ImageView();
            view.Bounds = new Rectangle(rect.Left, rect.Top, Math.Max(1, rect.Right - rect.Left), Math.Max(1, rect.Bottom - rect.Top));
            if (parentHandle != IntPtr.Zero)
            {
                Control parent = Control.FromHandle(parentHandle);
                if (parent == null) return null;
                parent.Controls.Add(view);
                view.BringToFront();
            }
            else
            {
                Form form = new Form();
                form.Text = title;
                form.ShowInTaskbar = true;
                form.ClientSize = new Size(Math.Min(view.Width, 1024), Math.Min(view.Height, 768));
                view.Dock = DockStyle.Fill;
                form.Controls.Add(view);
                view.ownForm = form;
                form.FormClosed += (s, e) => view.Unregister();
                form.Show();
            }
            view.CreateControl();
            lock (views) views[view.Handle] = view;
            return view;
        }

        internal static ImageView Find(IntPtr handle)
        {
            ImageView view;
            lock (views) return views.TryGetValue(handle, out view) ? view : null;
        }

        internal static bool ResizeView(IntPtr handle, RECT rect)
        {
            ImageView view = Find(handle);
            if (view == null) return false;
            if (view.ownForm != null) view.ownForm.ClientSize = new Size(Math.Max(1, rect.Right - rect.Left), Math.Max(1, rect.Bottom - rect.Top));
            else view.Bounds = new Rectangle(rect.Left, rect.Top, Math.Max(1, rect.Right - rect.Left), Math.Max(1, rect.Bottom - rect.Top));
            return true;
        }

        void Unregister()
        {
            lock (views)
            {
                foreach (KeyValuePair<IntPtr, ImageView> kv in new List<KeyValuePair<IntPtr, ImageView>>(views))
                    if (kv.Value == this) views.Remove(kv.Key);
            }
        }

        internal bool IsOpen { get { return !IsDisposed && IsHandleCreated; } }

        // Frames handed over that still wait to be drawn.
        internal int Pending { get { return Volatile.Read(ref pending); } }

        internal void CloseView()
        {
            Unregister();
            if (IsDisposed) return;
            if (InvokeRequired) { BeginInvoke((Action)CloseView); return; }
            if (ownForm != null) ownForm.Close();
            else Dispose();
            if (image != null) { image.Dispose(); image = null; }
        }

        // Takes ownership of the bitmap; safe to call from any thread.
        internal void SetImage(Bitmap bitmap)
        {
            if (!IsOpen) { bitmap.Dispose(); return; }
            if (InvokeRequired)
            {
                Interlocked.Increment(ref pending);
                try
                {
                    BeginInvoke((Action)(() => { Interlocked.Decrement(ref pending); SetImage(bitmap); }));
                }
                catch (InvalidOperationException) { Interlocked.Decrement(ref pending); bitmap.Dispose(); }
                return;
            }
            Bitmap old = image;
            image = bitmap;
            if (old != null) old.Dispose();
            if (AutoShow && !Visible) Visible = true;
            DisplayedFrames++;
            Invalidate();
        }

        // ---- zoom and pan ------------------------------------------------------------------

        void Ui(Action a)
        {
            if (!IsOpen) return;
            if (InvokeRequired) BeginInvoke(a); else a();
        }

        // Each step zooms by 5 %.
        internal void Zoom(int steps)
        {
            Ui(() =>
            {
                zoom = Math.Max(0.05f, Math.Min(32f, zoom * (float)Math.Pow(1.05, steps)));
                Invalidate();
            });
        }

        internal void ZoomReset()
        {
            Ui(() => { zoom = 1f; center = new PointF(float.NaN, float.NaN); Invalidate(); });
        }

        // Each step moves the view 8 screen pixels; dx/dy are -1, 0 or 1.
        internal void Navigate(int dx, int dy, int step)
        {
            Ui(() =>
            {
                if (image == null) return;
                SizeF scale = ViewScale();
                PointF c = Center();
                center = new PointF(c.X + dx * step * 8 / scale.Width, c.Y + dy * step * 8 / scale.Height);
                Invalidate();
            });
        }

        internal void NavigateCenter()
        {
            Ui(() => { center = new PointF(float.NaN, float.NaN); Invalidate(); });
        }

        SizeF ViewScale()
        {
            if (image == null) return new SizeF(zoom, zoom);
            if (Stretch) return new SizeF(zoom * ClientSize.Width / image.Width, zoom * ClientSize.Height / image.Height);
            return new SizeF(zoom, zoom);
        }

        PointF Center()
        {
            return float.IsNaN(center.X) ? new PointF(image.Width / 2f, image.Height / 2f) : center;
        }

        // Image point shown at the client's top-left corner; the image keeps to the top-left
        // when it is smaller than the window.
        PointF TopLeft(SizeF scale)
        {
            PointF c = Center();
            float visW = ClientSize.Width / scale.Width, visH = ClientSize.Height / scale.Height;
            float x = Math.Max(0, Math.Min(c.X - visW / 2, image.Width - visW));
            float y = Math.Max(0, Math.Min(c.Y - visH / 2, image.Height - visH));
            return new PointF(x, y);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (image == null) return;
            SizeF scale = ViewScale();
            PointF tl = TopLeft(scale);
            Graphics g = e.Graphics;
            g.InterpolationMode = InterpolationMode.NearestNeighbor;
            g.PixelOffsetMode = PixelOffsetMode.Half;
            GraphicsState state = g.Save();
            g.ScaleTransform(scale.Width, scale.Height);
            g.TranslateTransform(-tl.X, -tl.Y);
            g.DrawImage(image, 0, 0, image.Width, image.Height);
            g.Restore(state);
            string text = EnableMouseCursorDisplay ? CursorText() : null;
            if (text != null)
            {
                g.FillRectangle(Brushes.Black, 0, ClientSize.Height - 16, ClientSize.Width, 16);
                g.DrawString(text, Font, Brushes.White, 2, ClientSize.Height - 15);
            }
        }

        // Position, colour and zoom of the image point under the cursor; null when it is off the image.
        string CursorText()
        {
            if (image == null || cursor.X < 0) return null;
            SizeF scale = ViewScale();
            PointF tl = TopLeft(scale);
            int ix = (int)(tl.X + cursor.X / scale.Width), iy = (int)(tl.Y + cursor.Y / scale.Height);
            if (ix >= image.Width || iy >= image.Height) return null;
            Color c = image.GetPixel(ix, iy);
            return "X=" + ix + " Y=" + iy + "  R=" + c.R + " G=" + c.G + " B=" + c.B + "  Zoom=" + (zoom * 100).ToString("0") + "%";
        }

        // Told the cursor text when the cursor moves over the image with the cursor display on.
        internal Action<string> CursorMoved;

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            cursor = e.Location;
            if (!EnableMouseCursorDisplay) return;
            Invalidate();
            string text = CursorText();
            if (text != null && CursorMoved != null) CursorMoved(text);
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            base.OnMouseEnter(e);
            if (EnableMouseZoom) Focus();
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            if (EnableMouseZoom) Zoom(e.Delta > 0 ? 2 : -2);
        }

        protected override void Dispose(bool disposing)
        {
            Unregister();
            if (disposing && image != null) { image.Dispose(); image = null; }
            base.Dispose(disposing);
        }
    }
}
