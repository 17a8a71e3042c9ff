namespace GalneVia.Form
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using GalneVia;

	internal class Toolbar : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.Container components = null;
		public Toolbar()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			// Turns off all built-in scrolling so the control always paints at its fixed size.
			HScroll = false;
			VScroll = false;
			AutoScroll = false;
			AutoScrollMargin = new Size(0,0);
			AutoScrollMinSize = new Size(0,0);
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
			}
			base.Dispose( disposing );
		}

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			// 
			// Toolbar
			// 
			this.Name = "Toolbar";
			this.Click += new System.EventHandler(this.Toolbar_Click);
			this.Load += new System.EventHandler(this.Toolbar_Load);

		}

		protected void Toolbar_Click(object sender, System.EventArgs e)
		{
		}

		protected  override void OnPaint(PaintEventArgs e)
		{
			// Fills the whole client area with one colour.
			SolidBrush brush = new SolidBrush(Color.Red);
			e.Graphics.FillRectangle(brush, 0, 0, Width, Height);
			brush.Dispose();
		}

		private void Toolbar_Load(object sender, System.EventArgs e)
		{
		}
	}
}
