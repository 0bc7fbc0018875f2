// Stand-in for ImageEn .NET's viewer controls (HiComponents.IEvolution.IEViewer, IEMulti): a WinForms
// control that shows its IEImage at a zoom (percent), fits it to height or width, zooms with the mouse
// wheel and scrolls by dragging (hand scroll). IEMulti only keeps the designer's settings (the project
// never shows it). Only the members SyraLia's scanning module calls.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace HiComponents.IEvolution
{
    public enum IEGripShape { R0Square }

    public enum IEResampleFilter { ThemeBest }

    public class IEViewer : Control
    {
        public enum IETransitionTiming { Linear }

        readonly IEImage image = new IEImage();
        double zoom = 100;
        int viewX, viewY;
        Point dragStart;
        Point dragView;
        bool dragging;

        public IEViewer()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            image.Changed += (s, e) => { ClampView(); Invalidate(); };
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IEImage Image { get { return image; } }

        /// <summary>Zoom in percent (100 = one image pixel per screen pixel).</summary>
        public double Zoom
        {
            get { return zoom; }
            set
            {
                if (value < 1) value = 1;
                zoom = value;
                ZoomX = ZoomY = value;
                ClampView();
                Invalidate();
            }
        }

        /// <summary>
        /// Setting ZoomX or ZoomY here only stores the number, and drawing always uses Zoom; in
        /// ImageEn these two set separate horizontal and vertical zoom factors, so the image would
        /// be stretched.
        /// </summary>
        public double ZoomX { get; set; }
        public double ZoomY { get; set; }

        /// <summary>Horizontal scroll position in screen pixels.</summary>
        public int ViewX { get { return viewX; } set { viewX = value; ClampView(); Invalidate(); } }
        public int ViewY { get { return viewY; } set { viewY = value; ClampView(); Invalidate(); } }

        public void FitToHeight()
        {
            if (image.Height > 0 && ClientSize.Height > 0) Zoom = ClientSize.Height * 100.0 / image.Height;
        }

        public void FitToWidth()
        {
            if (image.Width > 0 && ClientSize.Width > 0) Zoom = ClientSize.Width * 100.0 / image.Width;
        }

        Size Scaled
        {
            get { return new Size((int)Math.Round(image.Width * zoom / 100), (int)Math.Round(image.Height * zoom / 100)); }
        }

        void ClampView()
        {
            Size s = Scaled;
            viewX = Math.Max(0, Math.Min(viewX, Math.Max(0, s.Width - ClientSize.Width)));
            viewY = Math.Max(0, Math.Min(viewY, Math.Max(0, s.Height - ClientSize.Height)));
        }

        protected override void OnResize(EventArgs e)
        {
            ClampView();
            base.OnResize(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            e.Graphics.Clear(BackColor);
            Bitmap bmp = image.Bitmap;
            if (bmp == null) return;
            Size s = Scaled;
            int x = s.Width < ClientSize.Width ? (ClientSize.Width - s.Width) / 2 : -viewX;
            int y = s.Height < ClientSize.Height ? (ClientSize.Height - s.Height) / 2 : -viewY;
            e.Graphics.InterpolationMode = zoom < 100 ? InterpolationMode.HighQualityBilinear : InterpolationMode.NearestNeighbor;
            e.Graphics.DrawImage(bmp, new Rectangle(x, y, s.Width, s.Height));
            base.OnPaint(e);
        }

        /// <summary>The wheel zooms by 10 % a notch; the MouseWheel event follows the change.</summary>
        protected override void OnMouseWheel(MouseEventArgs e)
        {
            double notches = e.Delta / 120.0;
            if (notches != 0) Zoom = zoom * Math.Pow(1.1, notches);
            base.OnMouseWheel(e);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (EnableHandScroll && e.Button == MouseButtons.Left)
            {
                dragging = true;
                dragStart = e.Location;
                dragView = new Point(viewX, viewY);
                if (AutoCursors) Cursor = Cursors.Hand;
            }
            Focus();
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (dragging)
            {
                viewX = dragView.X - (e.X - dragStart.X);
                viewY = dragView.Y - (e.Y - dragStart.Y);
                ClampView();
                Invalidate();
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (dragging)
            {
                dragging = false;
                if (AutoCursors) Cursor = Cursors.Default;
            }
            base.OnMouseUp(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) image.Dispose();
            base.Dispose(disposing);
        }

        // Designer settings: kept as set.
        public bool AutoCursors { get; set; }
        /// <summary>
        /// Apart from AutoCursors and EnableHandScroll, nothing in this stub reads these settings,
        /// while in ImageEn they change how the viewer draws and responds, for example DisplayGrid,
        /// which draws a grid over the pixels at high zoom.
        /// </summary>
        public bool CenterNewObjects { get; set; }
        public bool DelayDisplaySelection { get; set; }
        public bool DelayZoomFilter { get; set; }
        public bool DisplayGrid { get; set; }
        public bool EnableAnnotationsZoom { get; set; }
        public bool EnableHandScroll { get; set; } = true;
        public bool EnableInteractionHints { get; set; }
        public bool EnableSelectRectangle { get; set; }
        public bool ForceALTkey { get; set; }
        public bool LayersDrawBox { get; set; }
        public bool ObjectsSelectOnMouseDown { get; set; }
        public bool ObjectsUseCentralGrip { get; set; }
        public IEGripShape ObjGripShape { get; set; }
        public double SelectionAspectRatio { get; set; }
        public IETransitionTiming TransitionTiming { get; set; }
        public bool VideoCaptureFitFreeze { get; set; }
        public bool VideoCaptureShowVideo { get; set; }
        public int VideoCaptureSource { get; set; }
        public bool ZoomSelectionAspectRatio { get; set; }
    }

    /// <summary>Multi-image thumbnail control: the project only sets its designer properties.</summary>
    public class IEMulti : Control
    {
        public enum SelectionStyleType { rectangle }
        public enum Transition { None }
        public enum WallPaperStyleType { Center }

        public bool DrawImageBackground { get; set; }
        public bool EnableAlphaChannel { get; set; }
        public bool FillThumbnail { get; set; }
        public int GridWidth { get; set; }
        public int LookAhead { get; set; }
        public bool MultiSelecting { get; set; }
        public bool Playing { get; set; }
        public bool PlayLoop { get; set; }
        public int SelectedImage { get; set; }
        public bool SelectionAntialiased { get; set; }
        public SelectionStyleType SelectionStyle { get; set; }
        public int SelectionWidth { get; set; }
        public IEResampleFilter ThumbnailDisplayFilter { get; set; }
        public int ThumbnailsBorderWidth { get; set; }
        public int TransitionDuration { get; set; }
        public Transition TransitionEffect { get; set; }
        public int ViewX { get; set; }
        public int ViewY { get; set; }
        public int VisibleFrame { get; set; }
        public bool VisibleSelection { get; set; }
        public WallPaperStyleType WallPaperStyle { get; set; }
    }
}
