/*
 * A user control that stacks a toolbar above a scrolling canvas container, which hosts a canvas
 * showing a Document as a zoomed preview bitmap. A message object from CAppView is shared by the
 * container and the CCanvas helper, and mouse and drag-drop events raised on it are re-raised as
 * this control's own events. Nothing is drawn until SetDocument supplies a document. After that,
 * UpdateView fetches the bitmap at the current zoom, sizes the canvas to it, lays out the children
 * and repaints. Most editing calls are passed straight to CCanvas or to the document.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using GalneVia.Form;

namespace SelvaNex.AceView
{
	public class AceViewer : System.Windows.Forms.UserControl
	{
		private GalneVia.Form.Canvas m_canvas;
		private GalneVia.Form.CanvasContainer m_canvasContainer;
		private GalneVia.Form.Toolbar m_toolbar;
		private GalneVia.View.CAppView m_clsApp;
		private GalneVia.View.CMessage m_clsMessage;
		private GalneVia.View.CCanvas m_clsCanvas;
		/// <summary>
		/// The bitmap from the last UpdateView; it is null when there is no document or the
		/// document returns none.
		/// </summary>
		private System.Drawing.Bitmap m_canvasBitmap;

		/// <summary>
		/// Null until SetDocument is called. UpdateView, Repaint, GetPreviewBitmap and the
		/// coordinate conversions do nothing or return defaults while it is null. SendToBack,
		/// BringToFront, CalcZoom and GetPageScreenSize need a document to be set.
		/// </summary>
		private Document m_document = null;
		/// <summary>
		/// Only applied to the toolbar in the constructor and in ResizeView, so a new value shows
		/// at the next layout.
		/// </summary>
		private bool m_toolbarVisible = false;
		/// <summary>
		/// Passed unchanged to the document for rendering and for page/client conversion; changing
		/// it only takes effect on the next Preview or UpdateRepaint.
		/// </summary>
		private double m_zoom = 100;
		private bool m_objectEdit = false;
        /// <summary>
        /// A fallback value that the constructor replaces with the measured DPI.
        /// </summary>
        private int m_screenResolution = GalneVia.View.VC.SCREEN_RESOLUTION; //96dpi

		private System.ComponentModel.Container components = null;

		public AceViewer()
		{
			m_document = null;

			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			// The control's own scrolling is turned off because the canvas container handles
			// scrolling.
			this.HScroll = false;
			this.VScroll = false;
			this.AutoScroll = false;
			this.AutoScrollMargin = new Size( 0, 0 );
			this.AutoScrollMinSize = new Size( 0, 0 );

            // A new bitmap's Graphics carries the screen's horizontal DPI (Mono leaves the bitmap's
            // own resolution at 0), which is rounded and later stored on each document as its
            // screen unit.
            using (Bitmap testBitmap = new Bitmap(100, 100))
            using (Graphics testGraphics = Graphics.FromImage(testBitmap))
                m_screenResolution = Generic.Util.CString.RoundToInteger(testGraphics.DpiX);

			// The message object is taken from the app view so the container and CCanvas below
			// share it and raise events through it.
			m_clsApp = new GalneVia.View.CAppView();
			m_clsMessage = m_clsApp.GetMessageClass();

			m_toolbar = new GalneVia.Form.Toolbar();
			int x = 0;
			int y = 0;
			// The size at construction is the default control size; ResizeView sets the real
			// layout on the first resize or update.
			int width = this.Width;
			int height = GalneVia.View.VC.TOOLBAR_HEIGHT;
            m_toolbar.Location = new System.Drawing.Point(x, y);
            m_toolbar.Size = new System.Drawing.Size(width, height);
			m_toolbar.Visible = m_toolbarVisible;
			this.Controls.Add( m_toolbar );

			m_canvasContainer = new GalneVia.Form.CanvasContainer();
            m_canvasContainer.MessageClass = m_clsMessage;
            m_canvasContainer.Parent = this;
			x = 0;
			// Places the container one pixel below the toolbar here; ResizeView later puts it
			// exactly at the toolbar height, or at 0 when the toolbar is hidden.
			y = height + 1;
			width = this.Width;
			height = this.Height-height;
            m_canvasContainer.Location = new System.Drawing.Point(x, y);
            m_canvasContainer.Size = new System.Drawing.Size(width, height);
            m_canvasContainer.Left = x;
            m_canvasContainer.Top = y;
            m_canvasContainer.Width = width;
            m_canvasContainer.Height = height;
            this.Controls.Add(m_canvasContainer);

			m_canvas = new GalneVia.Form.Canvas();
			// These margins are read from m_canvasContainer, so the container must be created
			// before this line.
			x = this.AmbientMarginHorz;
			y = this.AmbientMarginVert;
			// A placeholder size that UpdateView replaces with the preview bitmap's size.
			width = 100;
			height = 80;
            m_canvas.Location = new System.Drawing.Point(x, y);
            m_canvas.Size = new System.Drawing.Size(width, height);
            m_canvas.BackColor = m_canvasContainer.BackColor;
			m_canvasContainer.Controls.Add( m_canvas );
			m_canvasContainer.SetCanvas( m_canvas );

			m_clsCanvas = new GalneVia.View.CCanvas( m_canvas, this, m_clsMessage );
			// Subscribing to the shared message object lets the relay handlers in the event region
			// pass canvas events on to this control's subscribers.
			m_clsMessage.DragDropMouseUp += new GalneVia.View.CMessage.DragDropMouseUpEvent( Canvas_DragDropMouseUp );
			m_clsMessage.MouseEvent += new GalneVia.View.CMessage.MouseEventHandler( Canvas_MouseEvent );
		}


		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				if ( components != null )
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.Name = "AceViewer";
            this.Resize += new System.EventHandler(this.AceViewer_Resize);
            this.Load += new System.EventHandler(this.AceViewer_Load);
        }
		#endregion

		/// <summary>
		/// Fills the whole control with dark gray behind the toolbar and container instead of using
		/// the default background painting.
		/// </summary>
		protected override void OnPaint( PaintEventArgs e )
		{
			SolidBrush brush = new SolidBrush( Color.DarkGray );
			e.Graphics.FillRectangle( brush, 0, 0, this.Width, this.Height );
			brush.Dispose();
		}

		/// <summary>
		/// Only stores the flag; the toolbar appears or hides at the next ResizeView.
		/// </summary>
		internal bool ToolbarVisible
		{
			get { return m_toolbarVisible; }
			set { m_toolbarVisible = value; }
		}

		public int AmbientMarginHorz
		{
			get { return m_canvasContainer.AmbientMarginHorz; }
			set { m_canvasContainer.AmbientMarginHorz = value; }
		}
		public int AmbientMarginVert
		{
			get { return m_canvasContainer.AmbientMarginVert; }
			set { m_canvasContainer.AmbientMarginVert = value; }
		}
		public bool MouseScroll
		{
			get { return m_canvasContainer.MouseScroll; }
			set { m_canvasContainer.MouseScroll = value; }
		}
		public double Zoom
		{
			get { return m_zoom; }
			set { m_zoom = value; }
		}
		public Color AmbientColor
		{
			get { return m_canvasContainer.AmbientColor; }
			set
			{
				m_canvasContainer.AmbientColor = value;
			}
		}
		public bool HorzRulerVisible
		{
			get { return m_canvasContainer.HorzRulerVisible; }
			set { m_canvasContainer.HorzRulerVisible = value; }
		}
		public bool VertRulerVisible
		{
			get { return m_canvasContainer.VertRulerVisible; }
			set { m_canvasContainer.VertRulerVisible = value; }
		}
		public bool InchUnitRuler
		{
			get { return m_canvasContainer.InchUnitRuler; }
			set { m_canvasContainer.InchUnitRuler = value; }
		}

		/// <summary>
		/// Edit mode turns on the selection tracker and turns off mouse scrolling together; leaving
		/// it reverses both.
		/// </summary>
		public bool ObjectEdit
		{
			get{ return m_objectEdit;}
			set
			{
				m_objectEdit = value;
				m_clsCanvas.EnableTracker( m_objectEdit );
				m_canvasContainer.MouseScroll = !m_objectEdit;
			}
		}

		/// <summary>
		/// Keys are matched exactly and are case-sensitive; any other key returns null.
		/// </summary>
		public object GetObject( string key )
		{
			switch ( key )
			{
				case "HScrollBar":
					return m_canvasContainer.HScrollBar;
				case "VScrollBar":
					return m_canvasContainer.VScrollBar;
				case "ScrollBarCorner":
					return m_canvasContainer.ScrollBarCorner;
				case "PreviewPage":
					return m_canvasContainer.PreviewPage;
			}
			return null;
		}

		/// <summary>
		/// Rebuilds the view and resets the canvas tracker.
		/// </summary>
		public void Preview()
		{
			UpdateView( true );
		}

		/// <summary>
		/// The steps run in this order: fetch the bitmap at m_zoom, optionally reset the canvas,
		/// hand over the bitmap, size the canvas to it, lay out, then repaint. If the bitmap is
		/// null, the canvas keeps its previous size.
		/// </summary>
		private void UpdateView( bool bResetTracker )
		{
			if ( m_document == null )
				return;

			m_canvasBitmap = GetPreviewBitmap();
			if ( bResetTracker )
			{
				m_canvas.Reset();
			}
			m_canvas.SetBitmap( m_canvasBitmap );
			if ( m_canvasBitmap != null )
			{
                m_canvas.Width = m_canvasBitmap.Width;
                m_canvas.Height = m_canvasBitmap.Height;
			}

			ResizeView();

			m_clsCanvas.Repaint();
		}

		/// <summary>
		/// Example: on an 800x600 control with the toolbar visible, the container starts at
		/// TOOLBAR_HEIGHT and has a height of 600 minus TOOLBAR_HEIGHT. With the toolbar hidden, it
		/// fills all 600. The container is then reset with the current document, which may be null.
		/// </summary>
		private void ResizeView()
		{
			int width = this.Width;
			int height = this.Height;

            m_toolbar.Visible = m_toolbarVisible;
            int toolbarHeight;
            if (m_toolbarVisible)
                toolbarHeight = GalneVia.View.VC.TOOLBAR_HEIGHT;
            else
                toolbarHeight = 0;

            m_toolbar.Left = 0;
            m_toolbar.Top = 0;
            m_toolbar.Width = width;
            m_canvasContainer.Left = 0;
            m_canvasContainer.Top = toolbarHeight;
            m_canvasContainer.Width = width;
            m_canvasContainer.Height = height - toolbarHeight;

            m_canvasContainer.Reset(m_document);
        }

		/// <summary>
		/// Same as Preview but leaves the tracker and current selection state untouched.
		/// </summary>
		public void UpdateRepaint()
		{
			UpdateView( false );
		}

		public void Repaint()
		{
			if ( m_document == null )
				return;

			m_clsCanvas.Repaint();
		}

		/// <summary>
		/// Null is accepted and also clears CCanvas's document. A non-null document is given the
		/// DPI measured in the constructor as its screen unit.
		/// </summary>
		public void SetDocument( Document document )
		{
			m_document = document;
			m_clsCanvas.SetDocument( m_document );
			if ( m_document != null )
			{
                m_document.ScreenUnit = m_screenResolution;
			}
		}

		public Document GetDocument()
		{
			return m_document;
		}

		/// <summary>
		/// Renders at the current zoom; returns null when no document is set.
		/// </summary>
		public Bitmap GetPreviewBitmap()
		{
			if ( m_document == null )
				return null;
			return ( m_document.GetPreviewBitmap( m_zoom ) );
		}

		public void StartDragDrop( System.Windows.Forms.Cursor cursor )
		{
			m_clsCanvas.StartDragDrop( cursor );
		}

		public void SelectObject( string name )
		{
			m_clsCanvas.SelectObject( name );
		}

		public void SelectAll()
		{
			m_clsCanvas.SelectAll();
		}

		public string[] GetSelectedObjects()
		{
			return m_clsCanvas.GetSelectedObjects();
		}

		public void RemoveSelectedObjects()
		{
			m_clsCanvas.RemoveSelectedObjects();
		}

		public void Undo()
		{
			m_clsCanvas.Undo();
		}

		public void CopySelectedObjects()
		{
			m_clsCanvas.CopySelectedObjects();
		}

		public void Paste( double offset )
		{
			m_clsCanvas.Paste( offset );
		}

		/// <summary>
		/// Requires a document to be set; the view is not refreshed here.
		/// </summary>
		public void SendToBack( string name )
		{
			m_document.SendToBack( name );
		}

		public void BringToFront( string name )
		{
			m_document.BringToFront( name );
		}

		public bool AlignLeft()
		{
			return m_clsCanvas.AlignLeft();
		}

		public bool AlignCenter()
		{
			return m_clsCanvas.AlignCenter();
		}

		public bool AlignRight()
		{
			return m_clsCanvas.AlignRight();
		}

		public bool AlignTop()
		{
			return m_clsCanvas.AlignTop();
		}

		public bool AlignMiddle()
		{
			return m_clsCanvas.AlignMiddle();
		}

		public bool AlignBottom()
		{
			return m_clsCanvas.AlignBottom();
		}

		/// <summary>
		/// Both outputs stay 0 when no document is set; otherwise the document converts using the
		/// current zoom.
		/// </summary>
		public void PageToClient( double xp, double yp, out double xc, out double yc )
		{
			xc = yc = 0;
			if ( m_document != null )
			{
				m_document.PageToClient( m_zoom, xp, yp, out xc, out yc );
			}
		}

		public void ClientToPage( double xc, double yc, out double xp, out double yp )
		{
			xp = yp = 0;
			if ( m_document != null )
			{
				m_document.ClientToPage( m_zoom, xc, yc, out xp, out yp );
			}
		}

		public int GetObjectIndexFromPoint( int x, int y )
		{
			return m_clsCanvas.GetObjectIndexFromClientPos( x, y );
		}

		/// <summary>
		/// Requires a document to be set.
		/// </summary>
		public double CalcZoom( int pageScreenWidth, int orientation )
		{
			return m_document.CalcZoom( pageScreenWidth, orientation );
		}

		public System.Drawing.Size GetPageScreenSize()
		{
			return m_document.GetPageScreenSize();
		}

		#region Event Firing ############################################
		/// <summary>
		/// Values run from Move = 1 to DoubleClick = 6. The mouse event delegate passes the type as
		/// a plain int.
		/// </summary>
		public enum MouseEvents
		{
			Move = 1,
			Down,
			Up,
			Wheel,
			Click,
			DoubleClick
		}

		public delegate void DragDropMouseUpEvent(
			bool insidePage,
			double xp,
			double yp,
			double xc,
			double yc
			);

		public event DragDropMouseUpEvent DragDropMouseUp;

		public delegate void MouseEventHandler(
			object sender,
			int mouseEventType,
			System.Windows.Forms.MouseEventArgs e
			);

		public event MouseEventHandler MouseEvent;

		/// <summary>
		/// The null check skips the call when nothing has subscribed.
		/// </summary>
		private void FireDragDropMouseUp( bool insidePage, double xp, double yp, double xc, double yc )
		{
			if ( DragDropMouseUp != null )
			{
				DragDropMouseUp( insidePage, xp, yp, xc, yc );
			}
		}
		/// <summary>
		/// Receives drag-drop completion from the shared message object and re-raises it unchanged.
		/// </summary>
		private void Canvas_DragDropMouseUp( bool insidePage, double xp, double yp, double xc, double yc )
		{
			FireDragDropMouseUp( insidePage, xp, yp, xc, yc );
		}

		private void FireMouseEvent( object sender, int mouseEventType, MouseEventArgs e )
		{
			if ( MouseEvent != null )
			{
				MouseEvent( sender, mouseEventType, e );
			}
		}
		/// <summary>
		/// Receives canvas mouse events from the shared message object and re-raises them with the
		/// same sender.
		/// </summary>
		private void Canvas_MouseEvent( object sender, int mouseEventType, MouseEventArgs e )
		{
			FireMouseEvent( sender, mouseEventType, e );
		}
		#endregion Event Firing -----------------------------------------

		private void AceViewer_Load(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Every resize re-lays out the toolbar and container and resets the container with the
		/// current document.
		/// </summary>
		private void AceViewer_Resize(object sender, System.EventArgs e)
		{
			ResizeView();
		}
	}
}
