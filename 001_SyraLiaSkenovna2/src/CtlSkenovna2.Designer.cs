using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using DevExpress.XtraEditors.Mask;
using DevExpress.XtraBars.Docking;
using DevExpress.Utils.Menu;
using DevExpress.XtraEditors;
using System.Linq.Expressions;


namespace SyraLia.Skenovna2
{
    /// <summary>
    /// Kontrol slouží pro zobrazení otevřených dokumentů, průvodce skenováním a přeskupování stránek v dokumentech.
    /// </summary>
    public partial class CtlSkenovna2 : System.Windows.Forms.UserControl {

        /// <summary>
        /// Builds the dock layout: structure tree and property grid share the left panel,
        /// thumbnails dock right and the preview fills the rest. Layout stays suspended until every
        /// control is configured.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            this.label1 = new System.Windows.Forms.Label();
            this.treeViewLayout = new System.Windows.Forms.TreeView();
            this.ieViewer1 = new HiComponents.IEvolution.IEViewer();
            this.lsvThumbs = new System.Windows.Forms.ListView();
            this.imglstThumbs = new System.Windows.Forms.ImageList(this.components);
            this.ieMulti1 = new HiComponents.IEvolution.IEMulti();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.gc_Struktura = new DevExpress.XtraEditors.GroupControl();
            this.btn_CloseDocumentTree = new DevExpress.XtraEditors.SimpleButton();
            this.gc_Miniatury = new DevExpress.XtraEditors.GroupControl();
            this.btn_CloseThumbnails = new DevExpress.XtraEditors.SimpleButton();
            this.gc_Pohled = new DevExpress.XtraEditors.GroupControl();
            this.ToolTipTreeView = new System.Windows.Forms.ToolTip(this.components);
            this.splitContainerControl1 = new DevExpress.XtraEditors.SplitContainerControl();
            this.splitContainerControl3 = new DevExpress.XtraEditors.SplitContainerControl();
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.simpleButton1 = new DevExpress.XtraEditors.SimpleButton();
            this.splitContainerControl2 = new DevExpress.XtraEditors.SplitContainerControl();
            this.dockPanelManager = new DevExpress.XtraBars.Docking.DockManager(this.components);
            this.dockingController = new DevExpress.XtraBars.BarAndDockingController(this.components);
            this.dockThumbnails = new DevExpress.XtraBars.Docking.DockPanel();
            this.dockThumbnails_Container = new DevExpress.XtraBars.Docking.ControlContainer();
            this.dpStrukturaVlastnostnosti = new DevExpress.XtraBars.Docking.DockPanel();
            this.dockStructure = new DevExpress.XtraBars.Docking.DockPanel();
            this.dockStructure_Container = new DevExpress.XtraBars.Docking.ControlContainer();
            this.dockProperties = new DevExpress.XtraBars.Docking.DockPanel();
            this.dockProperties_Container = new DevExpress.XtraBars.Docking.ControlContainer();
            this.dgvProperties = new System.Windows.Forms.DataGridView();
            this.PropertyNameColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.PropertyValueColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dockPreview = new DevExpress.XtraBars.Docking.DockPanel();
            this.dockPreview_Container = new DevExpress.XtraBars.Docking.ControlContainer();
            this.menuWindows = new DevExpress.XtraBars.PopupMenu(this.components);
            this.barSubItem1 = new DevExpress.XtraBars.BarSubItem();
            this.barSubItem2 = new DevExpress.XtraBars.BarSubItem();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gc_Struktura)).BeginInit();
            this.gc_Struktura.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gc_Miniatury)).BeginInit();
            this.gc_Miniatury.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gc_Pohled)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).BeginInit();
            this.splitContainerControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl3)).BeginInit();
            this.splitContainerControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl2)).BeginInit();
            this.splitContainerControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dockPanelManager)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockingController)).BeginInit();
            this.dockThumbnails.SuspendLayout();
            this.dockThumbnails_Container.SuspendLayout();
            this.dpStrukturaVlastnostnosti.SuspendLayout();
            this.dockStructure.SuspendLayout();
            this.dockStructure_Container.SuspendLayout();
            this.dockProperties.SuspendLayout();
            this.dockProperties_Container.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvProperties)).BeginInit();
            this.dockPreview.SuspendLayout();
            this.dockPreview_Container.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.menuWindows)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(439, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(71, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "Active profile:";
            // 
            // treeViewLayout
            // 
            this.treeViewLayout.AllowDrop = true;
            this.treeViewLayout.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeViewLayout.HideSelection = false;
            this.treeViewLayout.Location = new System.Drawing.Point(0, 0);
            this.treeViewLayout.Name = "treeViewLayout";
            this.treeViewLayout.Size = new System.Drawing.Size(194, 411);
            this.treeViewLayout.TabIndex = 0;
            this.treeViewLayout.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.treeViewLayout_AfterLabelEdit);
            this.treeViewLayout.AfterCollapse += new System.Windows.Forms.TreeViewEventHandler(this.treeViewLayout_AfterCollapse);
            this.treeViewLayout.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeViewLayout_BeforeExpand);
            this.treeViewLayout.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.treeViewLayout_ItemDrag);
            this.treeViewLayout.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewLayout_AfterSelect);
            this.treeViewLayout.DragDrop += new System.Windows.Forms.DragEventHandler(this.treeViewLayout_DragDrop);
            this.treeViewLayout.DragOver += new System.Windows.Forms.DragEventHandler(this.treeViewLayout_DragOver);
            this.treeViewLayout.KeyUp += new System.Windows.Forms.KeyEventHandler(this.treeViewLayout_KeyUp);
            this.treeViewLayout.MouseDown += new System.Windows.Forms.MouseEventHandler(this.treeViewLayout_MouseDown);
            this.treeViewLayout.MouseMove += new System.Windows.Forms.MouseEventHandler(this.treeViewLayout_MouseMove);
            this.treeViewLayout.MouseUp += new System.Windows.Forms.MouseEventHandler(this.treeViewLayout_MouseUp);
            // 
            // ieViewer1
            // 
            this.ieViewer1.AutoCursors = true;
            this.ieViewer1.BackColor = System.Drawing.SystemColors.Control;
            this.ieViewer1.CenterNewObjects = false;
            this.ieViewer1.DelayDisplaySelection = true;
            this.ieViewer1.DelayZoomFilter = false;
            this.ieViewer1.DisplayGrid = false;
            this.ieViewer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ieViewer1.EnableAnnotationsZoom = true;
            this.ieViewer1.EnableHandScroll = true;
            this.ieViewer1.EnableInteractionHints = true;
            this.ieViewer1.EnableSelectRectangle = false;
            this.ieViewer1.ForceALTkey = false;
            this.ieViewer1.LayersDrawBox = false;
            this.ieViewer1.Location = new System.Drawing.Point(0, 0);
            this.ieViewer1.Name = "ieViewer1";
            this.ieViewer1.ObjectsSelectOnMouseDown = true;
            this.ieViewer1.ObjectsUseCentralGrip = false;
            this.ieViewer1.ObjGripShape = HiComponents.IEvolution.IEGripShape.R0Square;
            this.ieViewer1.SelectionAspectRatio = -1;
            this.ieViewer1.Size = new System.Drawing.Size(397, 651);
            this.ieViewer1.TabIndex = 0;
            this.ieViewer1.TransitionTiming = HiComponents.IEvolution.IEViewer.IETransitionTiming.Linear;
            this.ieViewer1.VideoCaptureFitFreeze = true;
            this.ieViewer1.VideoCaptureShowVideo = false;
            this.ieViewer1.VideoCaptureSource = 0;
            this.ieViewer1.ViewX = 0;
            this.ieViewer1.ViewY = 0;
            this.ieViewer1.Zoom = 100;
            this.ieViewer1.ZoomSelectionAspectRatio = true;
            this.ieViewer1.ZoomX = 100;
            this.ieViewer1.ZoomY = 100;
            this.ieViewer1.Click += new System.EventHandler(this.ieViewer1_Click);
            // 
            // lsvThumbs
            // 
            this.lsvThumbs.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lsvThumbs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.lsvThumbs.LargeImageList = this.imglstThumbs;
            this.lsvThumbs.Location = new System.Drawing.Point(0, 0);
            this.lsvThumbs.Name = "lsvThumbs";
            this.lsvThumbs.Size = new System.Drawing.Size(194, 651);
            this.lsvThumbs.SmallImageList = this.imglstThumbs;
            this.lsvThumbs.TabIndex = 1;
            this.lsvThumbs.UseCompatibleStateImageBehavior = false;
            this.lsvThumbs.SelectedIndexChanged += new System.EventHandler(this.lsvThumbs_SelectedIndexChanged);
            this.lsvThumbs.KeyUp += new System.Windows.Forms.KeyEventHandler(this.lsvThumbs_KeyUp);
            this.lsvThumbs.MouseUp += new System.Windows.Forms.MouseEventHandler(this.lsvThumbs_MouseUp);
            // 
            // imglstThumbs
            // 
            this.imglstThumbs.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.imglstThumbs.ImageSize = new System.Drawing.Size(100, 100);
            this.imglstThumbs.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // ieMulti1
            // 
            this.ieMulti1.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.ieMulti1.DrawImageBackground = false;
            this.ieMulti1.EnableAlphaChannel = true;
            this.ieMulti1.FillThumbnail = true;
            this.ieMulti1.GridWidth = 1;
            this.ieMulti1.Location = new System.Drawing.Point(3, 131);
            this.ieMulti1.LookAhead = 0;
            this.ieMulti1.MultiSelecting = false;
            this.ieMulti1.Name = "ieMulti1";
            this.ieMulti1.Playing = false;
            this.ieMulti1.PlayLoop = true;
            this.ieMulti1.SelectedImage = -1;
            this.ieMulti1.SelectionAntialiased = true;
            this.ieMulti1.SelectionStyle = HiComponents.IEvolution.IEMulti.SelectionStyleType.rectangle;
            this.ieMulti1.SelectionWidth = 2;
            this.ieMulti1.Size = new System.Drawing.Size(177, 135);
            this.ieMulti1.TabIndex = 0;
            this.ieMulti1.ThumbnailDisplayFilter = HiComponents.IEvolution.IEResampleFilter.ThemeBest;
            this.ieMulti1.ThumbnailsBorderWidth = 0;
            this.ieMulti1.TransitionDuration = 1000;
            this.ieMulti1.TransitionEffect = HiComponents.IEvolution.IEMulti.Transition.None;
            this.ieMulti1.ViewX = 0;
            this.ieMulti1.ViewY = 0;
            this.ieMulti1.VisibleFrame = 0;
            this.ieMulti1.VisibleSelection = true;
            this.ieMulti1.WallPaperStyle = HiComponents.IEvolution.IEMulti.WallPaperStyleType.Center;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Location = new System.Drawing.Point(400, 610);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.splitContainer2);
            this.splitContainer1.Size = new System.Drawing.Size(93, 63);
            this.splitContainer1.SplitterDistance = 41;
            this.splitContainer1.TabIndex = 5;
            this.splitContainer1.Visible = false;
            // 
            // splitContainer2
            // 
            this.splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer2.IsSplitterFixed = true;
            this.splitContainer2.Location = new System.Drawing.Point(0, 0);
            this.splitContainer2.Name = "splitContainer2";
            this.splitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal;
            this.splitContainer2.Size = new System.Drawing.Size(41, 63);
            this.splitContainer2.SplitterDistance = 33;
            this.splitContainer2.TabIndex = 5;
            // 
            // gc_Struktura
            // 
            this.gc_Struktura.Controls.Add(this.btn_CloseDocumentTree);
            this.gc_Struktura.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gc_Struktura.Location = new System.Drawing.Point(0, 0);
            this.gc_Struktura.Name = "gc_Struktura";
            this.gc_Struktura.Size = new System.Drawing.Size(0, 0);
            this.gc_Struktura.TabIndex = 3;
            this.gc_Struktura.Text = "Struktura";
            // 
            // btn_CloseDocumentTree
            // 
            this.btn_CloseDocumentTree.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_CloseDocumentTree.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.btn_CloseDocumentTree.Appearance.ForeColor = System.Drawing.Color.Red;
            this.btn_CloseDocumentTree.Appearance.Options.UseFont = true;
            this.btn_CloseDocumentTree.Appearance.Options.UseForeColor = true;
            this.btn_CloseDocumentTree.Location = new System.Drawing.Point(76, -21);
            this.btn_CloseDocumentTree.Name = "btn_CloseDocumentTree";
            this.btn_CloseDocumentTree.Size = new System.Drawing.Size(22, 20);
            this.btn_CloseDocumentTree.TabIndex = 4;
            this.btn_CloseDocumentTree.Text = "x";
            this.btn_CloseDocumentTree.Visible = false;
            this.btn_CloseDocumentTree.Click += new System.EventHandler(this.btn_CloseDocumentTree_Click);
            // 
            // gc_Miniatury
            // 
            this.gc_Miniatury.Controls.Add(this.btn_CloseThumbnails);
            this.gc_Miniatury.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gc_Miniatury.Location = new System.Drawing.Point(0, 0);
            this.gc_Miniatury.Name = "gc_Miniatury";
            this.gc_Miniatury.Size = new System.Drawing.Size(84, 43);
            this.gc_Miniatury.TabIndex = 5;
            this.gc_Miniatury.Text = "Miniatury";
            // 
            // btn_CloseThumbnails
            // 
            this.btn_CloseThumbnails.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btn_CloseThumbnails.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.btn_CloseThumbnails.Appearance.ForeColor = System.Drawing.Color.Red;
            this.btn_CloseThumbnails.Appearance.Options.UseFont = true;
            this.btn_CloseThumbnails.Appearance.Options.UseForeColor = true;
            this.btn_CloseThumbnails.Location = new System.Drawing.Point(60, 1);
            this.btn_CloseThumbnails.Name = "btn_CloseThumbnails";
            this.btn_CloseThumbnails.Size = new System.Drawing.Size(22, 20);
            this.btn_CloseThumbnails.TabIndex = 3;
            this.btn_CloseThumbnails.Text = "x";
            this.btn_CloseThumbnails.Visible = false;
            this.btn_CloseThumbnails.Click += new System.EventHandler(this.btn_CloseThumbnails_Click);
            // 
            // gc_Pohled
            // 
            this.gc_Pohled.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gc_Pohled.Location = new System.Drawing.Point(0, 0);
            this.gc_Pohled.Name = "gc_Pohled";
            this.gc_Pohled.Size = new System.Drawing.Size(0, 0);
            this.gc_Pohled.TabIndex = 4;
            this.gc_Pohled.Text = "Pohled";
            // 
            // splitContainerControl1
            // 
            this.splitContainerControl1.Location = new System.Drawing.Point(206, 610);
            this.splitContainerControl1.Name = "splitContainerControl1";
            // 
            // splitContainerControl1.Panel1
            // 
            this.splitContainerControl1.Panel1.Controls.Add(this.splitContainerControl3);
            this.splitContainerControl1.Panel1.Text = "Panel1";
            // 
            // splitContainerControl1.Panel2
            // 
            this.splitContainerControl1.Panel2.Controls.Add(this.splitContainerControl2);
            this.splitContainerControl1.Panel2.Text = "Panel2";
            this.splitContainerControl1.Size = new System.Drawing.Size(174, 43);
            this.splitContainerControl1.SplitterPosition = 78;
            this.splitContainerControl1.TabIndex = 6;
            this.splitContainerControl1.Text = "splitContainerControl1";
            this.splitContainerControl1.Visible = false;
            // 
            // splitContainerControl3
            // 
            this.splitContainerControl3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainerControl3.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel2;
            this.splitContainerControl3.Horizontal = false;
            this.splitContainerControl3.Location = new System.Drawing.Point(0, 0);
            this.splitContainerControl3.Name = "splitContainerControl3";
            // 
            // splitContainerControl3.Panel1
            // 
            this.splitContainerControl3.Panel1.Controls.Add(this.gc_Struktura);
            this.splitContainerControl3.Panel1.Text = "Panel1";
            // 
            // splitContainerControl3.Panel2
            // 
            this.splitContainerControl3.Panel2.Controls.Add(this.groupControl1);
            this.splitContainerControl3.Panel2.Text = "Panel2";
            this.splitContainerControl3.Size = new System.Drawing.Size(78, 43);
            this.splitContainerControl3.SplitterPosition = 175;
            this.splitContainerControl3.TabIndex = 0;
            this.splitContainerControl3.Text = "splitContainerControl3";
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.simpleButton1);
            this.groupControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupControl1.Location = new System.Drawing.Point(0, 0);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(78, 37);
            this.groupControl1.TabIndex = 6;
            this.groupControl1.Text = "Vlastnosti";
            // 
            // simpleButton1
            // 
            this.simpleButton1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.simpleButton1.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.simpleButton1.Appearance.ForeColor = System.Drawing.Color.Red;
            this.simpleButton1.Appearance.Options.UseFont = true;
            this.simpleButton1.Appearance.Options.UseForeColor = true;
            this.simpleButton1.Location = new System.Drawing.Point(152, 1);
            this.simpleButton1.Name = "simpleButton1";
            this.simpleButton1.Size = new System.Drawing.Size(22, 20);
            this.simpleButton1.TabIndex = 3;
            this.simpleButton1.Text = "x";
            this.simpleButton1.Visible = false;
            // 
            // splitContainerControl2
            // 
            this.splitContainerControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainerControl2.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel2;
            this.splitContainerControl2.Location = new System.Drawing.Point(0, 0);
            this.splitContainerControl2.Name = "splitContainerControl2";
            // 
            // splitContainerControl2.Panel1
            // 
            this.splitContainerControl2.Panel1.Controls.Add(this.gc_Pohled);
            this.splitContainerControl2.Panel1.Text = "Panel1";
            // 
            // splitContainerControl2.Panel2
            // 
            this.splitContainerControl2.Panel2.Controls.Add(this.gc_Miniatury);
            this.splitContainerControl2.Panel2.Text = "Panel2";
            this.splitContainerControl2.Size = new System.Drawing.Size(90, 43);
            this.splitContainerControl2.SplitterPosition = 139;
            this.splitContainerControl2.TabIndex = 0;
            this.splitContainerControl2.Text = "splitContainerControl2";
            // 
            // dockPanelManager
            // 
            this.dockPanelManager.Controller = this.dockingController;
            this.dockPanelManager.Form = this;
            this.dockPanelManager.RootPanels.AddRange(new DevExpress.XtraBars.Docking.DockPanel[] {
            this.dockThumbnails,
            this.dpStrukturaVlastnostnosti,
            this.dockPreview});
            this.dockPanelManager.TopZIndexControls.AddRange(new string[] {
            "DevExpress.XtraBars.BarDockControl",
            "DevExpress.XtraBars.StandaloneBarDockControl",
            "System.Windows.Forms.StatusBar",
            "DevExpress.XtraBars.Ribbon.RibbonStatusBar",
            "DevExpress.XtraBars.Ribbon.RibbonControl"});
            // 
            // dockingController
            // 
            this.dockingController.AppearancesDocking.PanelCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.dockingController.AppearancesDocking.PanelCaption.Options.UseFont = true;
            this.dockingController.AppearancesDocking.PanelCaptionActive.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.dockingController.AppearancesDocking.PanelCaptionActive.Options.UseFont = true;
            this.dockingController.LookAndFeel.SkinName = "The Asphalt World";
            this.dockingController.LookAndFeel.UseDefaultLookAndFeel = false;
            this.dockingController.PaintStyleName = "Skin";
            this.dockingController.PropertiesBar.AllowLinkLighting = false;
            // 
            // dockThumbnails
            // 
            this.dockThumbnails.Appearance.BackColor = System.Drawing.SystemColors.Control;
            this.dockThumbnails.Appearance.Options.UseBackColor = true;
            this.dockThumbnails.Controls.Add(this.dockThumbnails_Container);
            this.dockThumbnails.Dock = DevExpress.XtraBars.Docking.DockingStyle.Right;
            this.dockThumbnails.ID = new System.Guid("9c416452-ca0f-43a0-be3e-4a134430434d");
            this.dockThumbnails.Location = new System.Drawing.Point(603, 0);
            this.dockThumbnails.Name = "dockThumbnails";
            this.dockThumbnails.OriginalSize = new System.Drawing.Size(200, 200);
            this.dockThumbnails.Size = new System.Drawing.Size(200, 679);
            this.dockThumbnails.Text = "Miniatury";
            this.dockThumbnails.ClosedPanel += new DevExpress.XtraBars.Docking.DockPanelEventHandler(this.dockPanel_ClosedPanel);
            // 
            // dockThumbnails_Container
            // 
            this.dockThumbnails_Container.Controls.Add(this.lsvThumbs);
            this.dockThumbnails_Container.Location = new System.Drawing.Point(3, 25);
            this.dockThumbnails_Container.Name = "dockThumbnails_Container";
            this.dockThumbnails_Container.Size = new System.Drawing.Size(194, 651);
            this.dockThumbnails_Container.TabIndex = 0;
            // 
            // dpStrukturaVlastnostnosti
            // 
            this.dpStrukturaVlastnostnosti.Controls.Add(this.dockStructure);
            this.dpStrukturaVlastnostnosti.Controls.Add(this.dockProperties);
            this.dpStrukturaVlastnostnosti.Dock = DevExpress.XtraBars.Docking.DockingStyle.Left;
            this.dpStrukturaVlastnostnosti.ID = new System.Guid("8505ed50-6e9a-4727-819b-4a374ceb1dba");
            this.dpStrukturaVlastnostnosti.Location = new System.Drawing.Point(0, 0);
            this.dpStrukturaVlastnostnosti.Name = "dpStrukturaVlastnostnosti";
            this.dpStrukturaVlastnostnosti.OriginalSize = new System.Drawing.Size(200, 200);
            this.dpStrukturaVlastnostnosti.Size = new System.Drawing.Size(200, 679);
            this.dpStrukturaVlastnostnosti.Text = "panelContainer1";
            // 
            // dockStructure
            // 
            this.dockStructure.Appearance.BackColor = System.Drawing.SystemColors.Control;
            this.dockStructure.Appearance.Options.UseBackColor = true;
            this.dockStructure.Controls.Add(this.dockStructure_Container);
            this.dockStructure.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
            this.dockStructure.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.dockStructure.ID = new System.Guid("7d934968-cb39-47f2-90bd-ae49155b3470");
            this.dockStructure.Location = new System.Drawing.Point(0, 0);
            this.dockStructure.Name = "dockStructure";
            this.dockStructure.OriginalSize = new System.Drawing.Size(200, 376);
            this.dockStructure.Size = new System.Drawing.Size(200, 439);
            this.dockStructure.Text = "Struktura";
            this.dockStructure.ClosedPanel += new DevExpress.XtraBars.Docking.DockPanelEventHandler(this.dockPanel_ClosedPanel);
            // 
            // dockStructure_Container
            // 
            this.dockStructure_Container.Controls.Add(this.treeViewLayout);
            this.dockStructure_Container.Location = new System.Drawing.Point(3, 25);
            this.dockStructure_Container.Name = "dockStructure_Container";
            this.dockStructure_Container.Size = new System.Drawing.Size(194, 411);
            this.dockStructure_Container.TabIndex = 0;
            // 
            // dockProperties
            // 
            this.dockProperties.Appearance.BackColor = System.Drawing.SystemColors.Control;
            this.dockProperties.Appearance.Options.UseBackColor = true;
            this.dockProperties.Controls.Add(this.dockProperties_Container);
            this.dockProperties.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill;
            this.dockProperties.ID = new System.Guid("b1679793-b96d-4b29-b3aa-f1a9e130d8e6");
            this.dockProperties.Location = new System.Drawing.Point(0, 439);
            this.dockProperties.Name = "dockProperties";
            this.dockProperties.OriginalSize = new System.Drawing.Size(200, 303);
            this.dockProperties.Size = new System.Drawing.Size(200, 240);
            this.dockProperties.Text = "Vlastnosti";
            this.dockProperties.ClosedPanel += new DevExpress.XtraBars.Docking.DockPanelEventHandler(this.dockPanel_ClosedPanel);
            // 
            // dockProperties_Container
            // 
            this.dockProperties_Container.Controls.Add(this.dgvProperties);
            this.dockProperties_Container.Location = new System.Drawing.Point(3, 25);
            this.dockProperties_Container.Name = "dockProperties_Container";
            this.dockProperties_Container.Size = new System.Drawing.Size(194, 212);
            this.dockProperties_Container.TabIndex = 0;
            // 
            // dgvProperties
            // 
            this.dgvProperties.AllowUserToAddRows = false;
            this.dgvProperties.BackgroundColor = System.Drawing.Color.White;
            this.dgvProperties.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.dgvProperties.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvProperties.ColumnHeadersVisible = false;
            this.dgvProperties.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.PropertyNameColumn,
            this.PropertyValueColumn});
            this.dgvProperties.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvProperties.Location = new System.Drawing.Point(0, 0);
            this.dgvProperties.Name = "dgvProperties";
            this.dgvProperties.RowHeadersVisible = false;
            this.dgvProperties.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvProperties.Size = new System.Drawing.Size(194, 212);
            this.dgvProperties.TabIndex = 0;
            // 
            // PropertyNameColumn
            // 
            this.PropertyNameColumn.Frozen = true;
            this.PropertyNameColumn.HeaderText = "Název";
            this.PropertyNameColumn.Name = "PropertyNameColumn";
            this.PropertyNameColumn.ReadOnly = true;
            this.PropertyNameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            this.PropertyNameColumn.Width = 110;
            // 
            // PropertyValueColumn
            // 
            this.PropertyValueColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.PropertyValueColumn.HeaderText = "Hodnota";
            this.PropertyValueColumn.Name = "PropertyValueColumn";
            this.PropertyValueColumn.ReadOnly = true;
            this.PropertyValueColumn.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            // 
            // dockPreview
            // 
            this.dockPreview.Appearance.BackColor = System.Drawing.SystemColors.Control;
            this.dockPreview.Appearance.Options.UseBackColor = true;
            this.dockPreview.Controls.Add(this.dockPreview_Container);
            this.dockPreview.Dock = DevExpress.XtraBars.Docking.DockingStyle.Top;
            this.dockPreview.FloatVertical = true;
            this.dockPreview.ID = new System.Guid("8dc81414-0b93-4995-ba6f-7edbc9bd3bf0");
            this.dockPreview.Location = new System.Drawing.Point(200, 0);
            this.dockPreview.Name = "dockPreview";
            this.dockPreview.OriginalSize = new System.Drawing.Size(200, 680);
            this.dockPreview.Size = new System.Drawing.Size(403, 679);
            this.dockPreview.Text = "Náhled";
            this.dockPreview.ClosedPanel += new DevExpress.XtraBars.Docking.DockPanelEventHandler(this.dockPanel_ClosedPanel);
            // 
            // dockPreview_Container
            // 
            this.dockPreview_Container.Controls.Add(this.ieViewer1);
            this.dockPreview_Container.Location = new System.Drawing.Point(3, 25);
            this.dockPreview_Container.Name = "dockPreview_Container";
            this.dockPreview_Container.Size = new System.Drawing.Size(397, 651);
            this.dockPreview_Container.TabIndex = 0;
            // 
            // menuWindows
            // 
            this.menuWindows.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItem1),
            new DevExpress.XtraBars.LinkPersistInfo(this.barSubItem2)});
            this.menuWindows.Name = "menuWindows";
            // 
            // barSubItem1
            // 
            this.barSubItem1.Id = -1;
            this.barSubItem1.Name = "barSubItem1";
            // 
            // barSubItem2
            // 
            this.barSubItem2.Id = -1;
            this.barSubItem2.Name = "barSubItem2";
            // 
            // CtlSkenovna2
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.splitContainerControl1);
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.dockPreview);
            this.Controls.Add(this.dpStrukturaVlastnostnosti);
            this.Controls.Add(this.dockThumbnails);
            this.Name = "CtlSkenovna2";
            this.Size = new System.Drawing.Size(803, 679);
            this.Load += new System.EventHandler(this.CtlSkenovna2_Load);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.CtlSkenovna2_Paint);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.splitContainer2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gc_Struktura)).EndInit();
            this.gc_Struktura.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gc_Miniatury)).EndInit();
            this.gc_Miniatury.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gc_Pohled)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).EndInit();
            this.splitContainerControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl3)).EndInit();
            this.splitContainerControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl2)).EndInit();
            this.splitContainerControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dockPanelManager)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockingController)).EndInit();
            this.dockThumbnails.ResumeLayout(false);
            this.dockThumbnails_Container.ResumeLayout(false);
            this.dpStrukturaVlastnostnosti.ResumeLayout(false);
            this.dockStructure.ResumeLayout(false);
            this.dockStructure_Container.ResumeLayout(false);
            this.dockProperties.ResumeLayout(false);
            this.dockProperties_Container.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvProperties)).EndInit();
            this.dockPreview.ResumeLayout(false);
            this.dockPreview_Container.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.menuWindows)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
