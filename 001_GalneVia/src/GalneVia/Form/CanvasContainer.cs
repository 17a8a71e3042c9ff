/*
 * Frames a Canvas control inside a scrollable panel. Scrolling never moves content inside the
 * canvas; it repositions the whole canvas through its Location, and optional ruler strips follow
 * it. SetCanvas must be called before Reset, ResetPosition or any scroll or mouse input, because
 * those paths read m_canvas without a null check; MessageClass must be set before MouseEvent.
 * Reset lays out the scroll bars from how far the canvas overflows the panel, then rebuilds the
 * ruler bitmaps through CRulerDraw. Scroll bar changes, wheel turns and left-button drags all end
 * in UpdateScrollPos, which stores the bar positions and moves the canvas and rulers together.
 */
namespace GalneVia.Form
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using SelvaNex.AceView;
	using GalneVia;
	using GalneVia.View;

	internal class CanvasContainer : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Multiplier on Maximum in the ValueChanged handlers; at 1.0 the Maximum branch is taken
		/// only when Value already equals Maximum.
		/// </summary>
		private const double SCROLL_FACTOR = 1.0;
		private System.Windows.Forms.PictureBox picCorner;
		private System.Windows.Forms.VScrollBar vscBar;
		private System.Windows.Forms.HScrollBar hscBar;
		private CMessage m_clsMessage;
		private Canvas m_canvas;
		/// <summary>
		/// Last bar positions applied by UpdateScrollPos; each ValueChanged handler passes the
		/// stored position for the axis it does not change.
		/// </summary>
		private int m_hCurrentPos;
		private int m_vCurrentPos;
		private System.Windows.Forms.PictureBox picHorzRuler;
		private System.Windows.Forms.PictureBox picVertRuler;
		private System.ComponentModel.Container components = null;

		private Bitmap m_bmpHorzRuler = null;
		private Bitmap m_bmpVertRuler = null;
		private bool m_bHorzRulerVisible = false;
		private bool m_bVertRulerVisible = false;
		private bool m_bInchUnitRuler = true;

		/// <summary>
		/// Screen-coordinate anchor of the last drag update; UpdateMouseScroll pans by the distance
		/// from here to the pointer.
		/// </summary>
		private int m_cursorPosX = 0;
		private int m_cursorPosY = 0;
		private bool m_mouseScroll = true;

		/// <summary>
		/// Gap kept between panel edge and canvas, read on every layout and scroll, so a change
		/// shows at the next Reset or scroll.
		/// </summary>
		private int m_ambientMarginHorz = VC.AMBIENTMARGIN_HORZ;
		private int m_ambientMarginVert = VC.AMBIENTMARGIN_VERT;

		private Color m_ambientColor = Color.DarkGray;

		public CanvasContainer()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		
			m_hCurrentPos = 0;
			m_vCurrentPos = 0;

			this.BackColor = m_ambientColor;

			picHorzRuler.Height = VC.RULER_WIDTH;
			picHorzRuler.Top = 0;
			picVertRuler.Width = VC.RULER_WIDTH;
			picVertRuler.Left = 0;
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
				if(m_bmpHorzRuler != null) m_bmpHorzRuler.Dispose();
				if(m_bmpVertRuler != null) m_bmpVertRuler.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.picHorzRuler = new System.Windows.Forms.PictureBox();
			this.picVertRuler = new System.Windows.Forms.PictureBox();
			this.picCorner = new System.Windows.Forms.PictureBox();
			this.hscBar = new System.Windows.Forms.HScrollBar();
			this.vscBar = new System.Windows.Forms.VScrollBar();
			this.SuspendLayout();
			// 
			// picCorner
			// 
			this.picCorner.Location = new System.Drawing.Point(136, 136);
			this.picCorner.Name = "picCorner";
			this.picCorner.Size = new System.Drawing.Size(16, 16);
			this.picCorner.TabIndex = 2;
			this.picCorner.TabStop = false;
			this.picCorner.Visible = false;
			this.picCorner.Click += new System.EventHandler(this.picCorner_Click);
			// 
			// hscBar
			// 
			this.hscBar.Location = new System.Drawing.Point(0, 128);
			this.hscBar.Name = "hscBar";
			this.hscBar.Size = new System.Drawing.Size(128, 16);
			this.hscBar.SmallChange = 5;
			this.hscBar.TabIndex = 1;
			this.hscBar.Visible = false;
			this.hscBar.ValueChanged += new System.EventHandler(this.hscBar_ValueChanged);
			this.hscBar.Scroll += new System.Windows.Forms.ScrollEventHandler(this.hscBar_Scroll);
			// 
			// vscBar
			// 
			this.vscBar.Location = new System.Drawing.Point(128, 8);
			this.vscBar.Name = "vscBar";
			this.vscBar.Size = new System.Drawing.Size(16, 120);
			this.vscBar.SmallChange = 10;
			this.vscBar.TabIndex = 0;
			this.vscBar.Visible = false;
			this.vscBar.ValueChanged += new System.EventHandler(this.vscBar_ValueChanged);
			this.vscBar.Scroll += new System.Windows.Forms.ScrollEventHandler(this.vscBar_Scroll);
			// 
			// picHorzRuler
			// 
			this.picHorzRuler.Location = new System.Drawing.Point(16, 40);
			this.picHorzRuler.Name = "picHorzRuler";
			this.picHorzRuler.Size = new System.Drawing.Size(8, 13);
			this.picHorzRuler.TabIndex = 3;
			this.picHorzRuler.TabStop = false;
			this.picHorzRuler.Visible = false;
			this.picHorzRuler.Paint += new System.Windows.Forms.PaintEventHandler(this.picHorzRuler_Paint);
			// 
			// picVertRuler
			// 
			this.picVertRuler.Location = new System.Drawing.Point(64, 16);
			this.picVertRuler.Name = "picVertRuler";
			this.picVertRuler.Size = new System.Drawing.Size(8, 13);
			this.picVertRuler.TabIndex = 4;
			this.picVertRuler.TabStop = false;
			this.picVertRuler.Visible = false;
			this.picVertRuler.Paint += new System.Windows.Forms.PaintEventHandler(this.picVertRuler_Paint);
			// 
			// CanvasContainer
			// 
			this.Controls.Add(this.picCorner);
			this.Controls.Add(this.hscBar);
			this.Controls.Add(this.vscBar);
			this.Controls.Add(this.picVertRuler);
			this.Controls.Add(this.picHorzRuler);
			this.Name = "CanvasContainer";
			this.Click += new System.EventHandler(this.CanvasContainer_Click);
			this.Load += new System.EventHandler(this.CanvasContainer_Load);
			this.ResumeLayout(false);

		}

		public CMessage MessageClass
		{
			set {m_clsMessage = value;}
			get { return m_clsMessage;}
		}

		public int AmbientMarginHorz
		{
			set { m_ambientMarginHorz = value; }
			get { return m_ambientMarginHorz; }
		}

		public int AmbientMarginVert
		{
			set { m_ambientMarginVert = value;}
			get { return m_ambientMarginVert; }
		}
			
		public bool MouseScroll
		{
			set { m_mouseScroll = value; }
			get { return m_mouseScroll; }
		}

		public Color AmbientColor
		{
			set 
			{ 
				m_ambientColor = value;
				this.BackColor = value;
				// The corner square is always light gray, whatever colour is set here.
				picCorner.BackColor = Color.LightGray;
			}

			get { return m_ambientColor; }
		}

		public bool HorzRulerVisible
		{
			// Setting the flag only records it; the ruler is shown, sized and redrawn at the next
			// Reset.
			set {m_bHorzRulerVisible = value;}
			get {return m_bHorzRulerVisible;}
		}

		public bool VertRulerVisible
		{
			set {m_bVertRulerVisible = value;}
			get {return m_bVertRulerVisible;}
		}

		public bool InchUnitRuler
		{
			set {m_bInchUnitRuler = value;}
			get {return m_bInchUnitRuler;}
		}

		public HScrollBar HScrollBar 
		{ 
			get {return hscBar;}
		}

		public VScrollBar VScrollBar
		{
			get {return vscBar;}
		}

		public PictureBox ScrollBarCorner
		{
			get {return picCorner;}
		}

		public object PreviewPage 
		{
			get { return m_canvas;}
		}

		protected void picCorner_Click(object sender, System.EventArgs e)
		{
		}

		protected void vscBar_Scroll(object sender, ScrollEventArgs e)
		{
		}

		private void hscBar_Scroll(object sender, ScrollEventArgs e)
		{
		}

		protected void hscBar_ValueChanged(object sender, System.EventArgs e)
		{
			if(hscBar.Value >= SCROLL_FACTOR*hscBar.Maximum)
			{
				UpdateScrollPos(hscBar.Maximum, m_vCurrentPos);
			}
			else
				UpdateScrollPos(hscBar.Value, m_vCurrentPos);
		}

		protected void vscBar_ValueChanged(object sender, System.EventArgs e)
		{
			if(vscBar.Value >= SCROLL_FACTOR*vscBar.Maximum)
			{
				UpdateScrollPos(m_hCurrentPos, vscBar.Maximum);
			}
			else
				UpdateScrollPos(m_hCurrentPos, vscBar.Value);
		}

		protected void CanvasContainer_Click(object sender, System.EventArgs e)
		{
		}

		protected override void OnPaint(PaintEventArgs e)
		{
		}

		/// <summary>
		/// Local handling (wheel scrolling, drag panning) runs before MessageClass subscribers are
		/// notified, so they see bar positions and canvas placement already updated.
		/// </summary>
		public void MouseEvent(object sender, int mouseEventType, MouseEventArgs  e)
		{
			HandleMouseEvent(sender, mouseEventType, e);
			m_clsMessage.FireMouseEvent(sender, mouseEventType, e);
		}

		private void HandleMouseEvent(object   sender, int    mouseEventType, MouseEventArgs  e)
		{
			if(mouseEventType == CanvasMouseEvents.CANVAS_MOUSE_ENTER)
				return;

			if(e == null)
				return;

			// Wheel forward (positive Delta) scrolls up by one LargeChange and backward scrolls
			// down, clamped to the bar range; assigning Value raises vscBar_ValueChanged, which
			// moves the canvas, and the return keeps the wheel from also starting a drag.
			if(mouseEventType == CanvasMouseEvents.CANVAS_MOUSE_WHEEL)
			{
				int pos = vscBar.Value;
				if(e.Delta > 0)
					pos += -vscBar.LargeChange;
				else
					pos += vscBar.LargeChange;

				if(pos > vscBar.Maximum)
					pos = vscBar.Maximum;

				if(pos < vscBar.Minimum)
					pos = vscBar.Minimum;

				vscBar.Value = pos;
				return;
			}

			if(m_mouseScroll)
			{
				int dx, dy;
				GetChildWndScrollRange(out dx, out dy);
				// Drag panning is skipped when the canvas fits the panel on both axes.
				if(dx <= 0 && dy <= 0)
					return ;

				if(mouseEventType == CanvasMouseEvents.CANVAS_MOUSE_DOWN)
				{
					// Control.MousePosition is in screen coordinates, so the anchor stays valid
					// however far the canvas moves under the pointer.
					Point pt = Control.MousePosition;
					m_cursorPosX = pt.X;
					m_cursorPosY = pt.Y;
				}
				else if (mouseEventType == CanvasMouseEvents.CANVAS_MOUSE_MOVE
					&& e.Button == MouseButtons.Left)
				{
					Point pt = Control.MousePosition;
					// The first move of a drag switches to the move cursor and re-anchors at the
					// current point, so pointer travel between the press and this move is not
					// applied.
					if(Cursor != Cursors.SizeAll)
					{
						Cursor = Cursors.SizeAll;
						m_cursorPosX = pt.X;
						m_cursorPosY = pt.Y;
					}
					UpdateMouseScroll(pt.X, pt.Y);
				}
				else if (mouseEventType == CanvasMouseEvents.CANVAS_MOUSE_UP)
				{
					// Release only restores the cursor; the anchor stays until the next press or
					// first drag move.
					if(Cursor != Cursors.Default)
						Cursor = Cursors.Default;
				}
			}
		}

		/// <summary>
		/// The horizontal ruler is as wide as the canvas and its Left tracks the canvas Left, so it
		/// scrolls sideways with the page while keeping the panel-top position set in the
		/// constructor.
		/// </summary>
		private void ResizeHorzRuler()
		{
			picHorzRuler.Width = m_canvas.Width;
		}

		private void ResizeVertRuler()
		{
			picVertRuler.Height = m_canvas.Height;
		}

		private void UpdateHorzRulerPos()
		{
			picHorzRuler.Left = m_canvas.Left;
		}

		private void UpdateVertRulerPos()
		{
			picVertRuler.Top = m_canvas.Top;
		}

		private void UpdateRulersPos()
		{
			if(m_bHorzRulerVisible)
				UpdateHorzRulerPos();
			
			if(m_bVertRulerVisible)
				UpdateVertRulerPos();
		}

		public void SetCanvas(Canvas canvas)
		{
			m_canvas = canvas;
		}

		/// <summary>
		/// Call after the canvas or panel size, the ruler flags or the document change. The scroll
		/// bars are laid out first so the canvas has its final Location before the rulers copy it;
		/// each old ruler bitmap is disposed before being replaced, and Invalidate makes the ruler
		/// paint the new one.
		/// </summary>
		public void Reset(Document document)
		{
			ResetCanvas();

			picHorzRuler.Visible = m_bHorzRulerVisible;
			picVertRuler.Visible = m_bVertRulerVisible;

			if(m_bHorzRulerVisible)
			{
				ResizeHorzRuler();
				UpdateHorzRulerPos();
				if(m_bmpHorzRuler != null) m_bmpHorzRuler.Dispose();
				m_bmpHorzRuler 
					= CRulerDraw.GetHorzRulerBitmap(document, m_canvas.Width, m_bInchUnitRuler);
				picHorzRuler.Invalidate();
			}

			if(m_bVertRulerVisible)
			{
				ResizeVertRuler();
				UpdateVertRulerPos();
				if(m_bmpVertRuler != null) m_bmpVertRuler.Dispose();
				m_bmpVertRuler
					= CRulerDraw.GetVertRulerBitmap(document, m_canvas.Height,  m_bInchUnitRuler);
				picVertRuler.Invalidate();
			}
		}

		private void ResetCanvas()
		{
			int dx, dy;
			
			GetChildWndScrollRange(out dx, out dy);
			
			int vscBarWidth = VC.SCROLLBAR_WIDTH;
			int hscBarHeight = VC.SCROLLBAR_WIDTH;
			
			// A bar is shown only on an axis where the canvas overflows; the horizontal bar is
			// shortened by the vertical bar's width only when that bar is visible, and the corner
			// square fills the gap only when both are. Re-applying the current bar values at the
			// end moves the canvas to match the new overflow.
			hscBar.Visible = (dx > 0) ? true : false;
			vscBar.Visible = (dy > 0) ? true : false;

			if(dx <= 0)
				hscBarHeight = 0;
			if(dy <= 0)
				vscBarWidth = 0;

			hscBar.Left = 0;
			hscBar.Top = Height - VC.SCROLLBAR_WIDTH;
			hscBar.Width = Width - vscBarWidth;

			vscBar.Left = Width - VC.SCROLLBAR_WIDTH;
			vscBar.Top = 0;
			vscBar.Height = Height - hscBarHeight;

			picCorner.Visible = (dx > 0 && dy > 0) ? true : false;
			picCorner.Left = Width - VC.SCROLLBAR_WIDTH;
			picCorner.Top =  Height - VC.SCROLLBAR_WIDTH;
			picCorner.Width = VC.SCROLLBAR_WIDTH;
			picCorner.Height = VC.SCROLLBAR_WIDTH;

			// Update scroll pos.
			UpdateScrollPos(hscBar.Value, vscBar.Value);
		}

		public void ResetPosition()
		{
			// Reset position to the corner.
			hscBar.Value = hscBar.Minimum;
			// Assigning Value may itself raise ValueChanged and scroll; the stored positions and
			// drag anchor are then cleared, and UpdateScrollPos(0, 0) places the canvas with 0
			// clamped into each bar's range.
			vscBar.Value = vscBar.Minimum;

			m_hCurrentPos = 0;
			m_vCurrentPos = 0;
			
			m_cursorPosX = 0;
			m_cursorPosY = 0;
			
			UpdateScrollPos(0, 0);
		}

		/// <summary>
		/// Example with margin 10, overflow dx 230 and a bar range of 0 to 100: position 0 puts the
		/// canvas Left at 10, position 50 gives 10 + (int)(-230 * 50 / 100) = -105, and position 85
		/// counts as 100, giving 10 - 230 = -220, which leaves two margins between the canvas's
		/// right edge and the panel edge.
		/// </summary>
		private void UpdateScrollPos(int hPos, int vPos)
		{
			int dx, dy;
			int hMin, vMin, hMax, vMax, left, top;

			GetChildWndScrollRange(out dx, out dy);

			// Get page range.
			int amargHorz = m_ambientMarginHorz;
			int amargVert = m_ambientMarginVert;

			// When the canvas does not overflow, lpage equals the margin, so the offset term is
			// zero and the canvas stays at the margin whatever the bar says.
			int lpage;
			if (dx <= 0)
				lpage = amargHorz;
			else
				lpage = amargHorz - dx;

			int tpage;
			if (dy <= 0)
				tpage = amargVert;
			else
				tpage = amargVert - dy;

			hMin = hscBar.Minimum;
			hMax = hscBar.Maximum;
			vMin = vscBar.Minimum;
			vMax = vscBar.Maximum;

			if(hPos <= hMin)
				hPos = hMin;

			if(hPos >= hMax)
				hPos = hMax;

			if(vPos <= vMin)
				vPos = vMin;

			if(vPos >= vMax)
				vPos = vMax;

			float realh, scrollh, realw, scroll;
			scrollh = vPos - vMin;
			realh = vMax - vMin;

			// Positions at or beyond 80% of the range count as the full range, so the far edge of
			// the canvas is reached before the thumb reaches Maximum.
			if(scrollh >= 0.8 * realh)
				scrollh = realh;

			scroll = hPos - hMin;
			realw = hMax - hMin;

			if(scroll >= 0.8 * realw)
				scroll = realw;
							 
			left = amargHorz + (int)((lpage - amargHorz)*scroll/realw);
			top = amargVert + (int)((tpage - amargVert)*scrollh/realh);

			// Scroll caches.
			m_canvas.Location = new Point(left, top);
			// Writing the clamped values back can raise the ValueChanged handlers, which call this
			// method again; ValueChanged fires only when Value actually changes, so the nesting
			// ends once both bars hold their final values.
			hscBar.Value = hPos;
			vscBar.Value = vPos;

			m_hCurrentPos = hPos;
			m_vCurrentPos = vPos;

			// Update rulers's position
			UpdateRulersPos();
		}

		/// <summary>
		/// Positive results are how far the canvas exceeds the panel less three margins: a canvas
		/// 800 wide in a 600-wide panel with margin 10 gives 800 - (600 - 30) = 230 pixels of
		/// horizontal scroll. Zero or negative means it fits, which hides that bar.
		/// </summary>
		private void GetChildWndScrollRange(out int dx_max, out int dy_max)
		{
			int cwidth = m_canvas.Width;
			int cheight = m_canvas.Height;

			int wwidth = Width;
			int wheight = Height;

			dx_max = cwidth -(wwidth - 3*m_ambientMarginHorz);
			dy_max =  cheight - (wheight - 3*m_ambientMarginVert);
		}

		private void UpdateMouseScroll(int x, int y)
		{
			// Anchor minus pointer: dragging right gives a negative delta, lowering the bar
			// position so the canvas moves right with the pointer; screen pixels are added
			// straight to bar positions.
			int deltaX = m_cursorPosX - x;
			int deltaY = m_cursorPosY - y;

			int xl = 5;
			int yl = 5;
			int sc_width = SystemInformation.WorkingArea.Width;
			xl = sc_width/128;
			yl = xl;

			if(deltaX < xl || deltaX > xl 
				|| deltaY < yl || deltaY > yl)
			{
				// The anchor moves to the pointer on each update, so every call applies only the
				// travel since the last one.
				m_cursorPosX = x;
				m_cursorPosY = y;

				UpdateScrollPos(m_hCurrentPos  + deltaX, 
					m_vCurrentPos + deltaY);
			}
		}

		private void CanvasContainer_Load(object sender, System.EventArgs e)
		{
		}

		private void picHorzRuler_Paint(object sender, PaintEventArgs e)
		{
			// A bitmap from an earlier Reset can remain while the ruler is switched off, so the
			// flag is checked too.
			if(m_bmpHorzRuler != null && m_bHorzRulerVisible)
				e.Graphics.DrawImage(m_bmpHorzRuler, 0, 0);
		}

		private void picVertRuler_Paint(object sender, PaintEventArgs e)
		{
			if(m_bmpVertRuler != null && m_bVertRulerVisible)
				e.Graphics.DrawImage(m_bmpVertRuler, 0, 0);
		}
	}

	/// <summary>
	/// Mouse event codes CanvasContainer.MouseEvent receives: the CMessage.MouseEventType numbers,
	/// and ENTER a number no other event has.
	/// </summary>
	internal static class CanvasMouseEvents
	{
		public const int CANVAS_MOUSE_MOVE = VC.MOUSE_MOVE;
		public const int CANVAS_MOUSE_DOWN = VC.MOUSE_DOWN;
		public const int CANVAS_MOUSE_UP = VC.MOUSE_UP;
		public const int CANVAS_MOUSE_WHEEL = VC.MOUSE_WHEEL;
		public const int CANVAS_MOUSE_ENTER = 7;
	}
}
