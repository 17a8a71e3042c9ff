using System;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;
using SelvaNex.AceView;
using Xunit;

namespace GalneVia.Tests
{
	/// <summary>
	/// Editing a page with the mouse, as the designers leave it to the viewer: the canvas gets
	/// the window system's mouse and key events, and the tracker's callbacks change the objects.
	/// </summary>
	public class ViewerTests
	{
		/// <summary>
		/// A shown viewer with ObjectEdit on and one empty page, on its own STA thread.
		/// </summary>
		private static void WithViewer(Action<AceViewer, Document> body)
		{
			Exception err = null;
			Thread th = new Thread(() =>
			{
				System.Windows.Forms.Form f = new System.Windows.Forms.Form { Width = 1000, Height = 1000 };
				AceViewer v = new AceViewer { Dock = DockStyle.Fill };
				f.Controls.Add(v);
				try
				{
					f.Show();
					Document doc = new Document();
					v.SetDocument(doc);
					v.ObjectEdit = true;
					doc.PageIndex = 0;
					doc.StorePage();
					doc.AddObject("a", (int)CObject.Types.Rectangle, 100, 100, 100, 100, "", "", "");
					doc.AddObject("b", (int)CObject.Types.Rectangle, 300, 100, 100, 100, "", "", "");
					doc.AddObject("c", (int)CObject.Types.Rectangle, 100, 400, 100, 100, "", "", "");
					v.Preview();
					body(v, doc);
				}
				catch (Exception e) { err = e; }
				finally { f.Close(); f.Dispose(); }
			});
			th.SetApartmentState(ApartmentState.STA);
			th.Start();
			th.Join();
			if (err != null) ExceptionDispatchInfo.Capture(err).Throw();
		}

		/// <summary>
		/// Raises On{name} on the page canvas at page point x, y, moved by dx, dy pixels.
		/// </summary>
		private static void Raise(AceViewer v, string name, double x, double y, int dx = 0, int dy = 0)
		{
			double xc, yc;
			v.PageToClient(x, y, out xc, out yc);
			object e = name.StartsWith("Key") ? (object)new KeyEventArgs(Keys.ShiftKey | Keys.Shift)
				: new MouseEventArgs(MouseButtons.Left, 1, (int)Math.Round(xc) + dx, (int)Math.Round(yc) + dy, 0);
			typeof(Control).GetMethod("On" + name, BindingFlags.NonPublic | BindingFlags.Instance)
				.Invoke(v.GetObject("PreviewPage"), new object[] { e });
		}

		/// <summary>
		/// Presses at page point 1 (moved by dx, dy pixels), moves to page point 2 and releases.
		/// </summary>
		private static void Drag(AceViewer v, double x1, double y1, double x2, double y2, int dx = 0, int dy = 0)
		{
			Raise(v, "MouseDown", x1, y1, dx, dy);
			Raise(v, "MouseMove", x2, y2);
			Raise(v, "MouseUp", x2, y2);
		}

		[Fact]
		public void ClickShiftClickAndRubberBandSelect()
		{
			WithViewer((v, doc) =>
			{
				Drag(v, 150, 150, 150, 150);
				Assert.Equal(new[] { "a" }, v.GetSelectedObjects());
				Raise(v, "KeyDown", 0, 0);
				Drag(v, 350, 150, 350, 150);
				Assert.Equal(new[] { "a", "b" }, v.GetSelectedObjects());
				Drag(v, 150, 150, 150, 150);
				Assert.Equal(new[] { "b" }, v.GetSelectedObjects());
				Raise(v, "KeyUp", 0, 0);

				// A click on the empty page drops the selection; a band takes what it touches.
				Drag(v, 600, 800, 600, 800);
				Assert.Empty(v.GetSelectedObjects());
				Drag(v, 50, 50, 160, 450);
				Assert.Equal(new[] { "a", "c" }, v.GetSelectedObjects());
			});
		}

		[Fact]
		public void DraggingMovesTheSelectionAndAHandleResizes()
		{
			WithViewer((v, doc) =>
			{
				CObject a = doc.GetObject("a"), b = doc.GetObject("b");
				Drag(v, 150, 150, 175, 200);
				Assert.Equal(new[] { 125.0, 150.0, 100.0, 100.0 }, new[] { a.X, a.Y, a.W, a.H });

				// The bottom-right handle lies just outside the corner; the corner follows the pointer.
				Drag(v, 225, 250, 250, 300, 2, 2);
				Assert.Equal(new[] { 125.0, 150.0, 125.0, 150.0 }, new[] { a.X, a.Y, a.W, a.H });

				// Two selected move together.
				v.SelectObject("b");
				Drag(v, 350, 150, 375, 175);
				Assert.Equal(new[] { 150.0, 175.0, 325.0, 125.0 }, new[] { a.X, a.Y, b.X, b.Y });
			});
		}
	}
}
