using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using GalneVia.View;
using Xunit;

namespace GalneVia.Tests
{
	public class TrackerTests
	{
		// The rectangle (100,100,40,20) puts its handles at: top-left 96..100/96..100,
		// top-right 140..144/96..100, bottom-right 140..144/120..124, top 118..122/96..100,
		// right 140..144/108..112 and left 96..100/108..112. Hit codes: 0..3 corners,
		// 4..7 top/right/bottom/left, 8 middle, -1 none.
		private static CRectTracker NewTracker(UserControl control, int handleMask)
		{
			CRectTracker t = new CRectTracker(control);
			t.Enabled = true;
			t.SetTracker(new Rectangle(100, 100, 40, 20), 0);
			t.TrackerOn = true;
			t.HandleMask = handleMask;
			return t;
		}

		[Fact]
		public void HitTestGivesHandleMiddleOrNothing()
		{
			CRectTracker t = NewTracker(new UserControl(), 511);
			Assert.Equal(0, t.HitTestHandles(98, 98));
			Assert.Equal(2, t.HitTestHandles(142, 122));
			Assert.Equal(4, t.HitTestHandles(120, 98));
			Assert.Equal(5, t.HitTestHandles(142, 110));
			Assert.Equal(7, t.HitTestHandles(98, 110));
			Assert.Equal(8, t.HitTestHandles(120, 110));
			Assert.Equal(-1, t.HitTestHandles(50, 50));

			// The corners-only mask (pictures, 2D bar codes) leaves only the move.
			t.HandleMask = CRectTracker.HANDLEMASK_4CORNERS;
			Assert.Equal(-1, t.HitTestHandles(98, 98));
			Assert.Equal(8, t.HitTestHandles(101, 101));
		}

		[Fact]
		public void CursorFollowsHandleAndMask()
		{
			UserControl c = new UserControl();
			CRectTracker t = NewTracker(c, 511);
			int[,] points = { { 98, 98 }, { 142, 98 }, { 120, 98 }, { 142, 110 }, { 120, 110 }, { 50, 50 } };
			Cursor[] expected = { Cursors.SizeNWSE, Cursors.SizeNESW, Cursors.SizeNS,
									Cursors.SizeWE, Cursors.SizeAll, Cursors.Arrow };
			for (int i = 0; i < expected.Length; i++)
			{
				t.TrackMouseMove(points[i, 0], points[i, 1]);
				Assert.Equal(expected[i], c.Cursor);
			}

			// A horizontal line: left, right and middle only.
			t.HandleMask = t.MakeHandleMask(0, 0, 0, 0, 0, 1, 0, 1, 1);
			t.TrackMouseMove(120, 98);
			Assert.Equal(Cursors.Arrow, c.Cursor);
			t.TrackMouseMove(142, 110);
			Assert.Equal(Cursors.SizeWE, c.Cursor);
		}

		[Fact]
		public void MaskedHandleIsNotGrabbed()
		{
			CRectTracker t = NewTracker(new UserControl(), 511);
			t.HandleMask = t.MakeHandleMask(0, 0, 0, 0, 0, 1, 0, 1, 1);
			int events = 0;
			t.rubberBandResize += delegate (int h, Rectangle r) { events++; };
			t.rubberBandMove += delegate (Rectangle r) { events++; };
			t.rubberBandSelect += delegate (Rectangle r) { events++; };

			Assert.False(t.Track(120, 98));	// top handle of a horizontal line
			t.ReleaseTrack(120, 80);
			Assert.Equal(0, events);
			Assert.Equal(new Rectangle(100, 100, 40, 20), t.TrackerRect);
		}

		[Fact]
		public void DraggingResizesOrMoves()
		{
			UserControl c = new UserControl();
			CRectTracker t = NewTracker(c, 511);
			int handle = -2;
			Rectangle got = Rectangle.Empty;
			t.rubberBandResize += delegate (int h, Rectangle r) { handle = h; got = r; };
			t.rubberBandMove += delegate (Rectangle r) { handle = 8; got = r; };

			// Bottom-right corner grows both ways.
			t.Track(142, 122);
			t.TrackMouseMove(162, 142);
			t.ReleaseTrack(162, 142);
			Assert.Equal(2, handle);
			Assert.Equal(new Rectangle(100, 100, 62, 42), got);

			// Left edge moves the left border only.
			t.Track(98, 120);
			t.TrackMouseMove(80, 130);
			t.ReleaseTrack(80, 130);
			Assert.Equal(7, handle);
			Assert.Equal(new Rectangle(80, 100, 82, 42), got);

			// The middle moves the rectangle.
			t.Track(120, 120);
			t.TrackMouseMove(130, 125);
			t.ReleaseTrack(130, 125);
			Assert.Equal(8, handle);
			Assert.Equal(new Rectangle(90, 105, 82, 42), got);

			// Keep-aspect (bar codes) scales the height with the width.
			t.KeepAspect = true;
			t.Track(172, 147);
			t.TrackMouseMove(213, 147);
			t.ReleaseTrack(213, 147);
			Assert.Equal(new Rectangle(90, 105, 123, 63), got);
		}

		[Fact]
		public void SelectionListsStayInStep()
		{
			CRectTracker t = new CRectTracker(new UserControl());
			t.AddSelect(new Rectangle(0, 0, 10, 10), 3);
			t.AddSelect(new Rectangle(50, 50, 10, 10), 5);
			Assert.Equal(2, t.SelectCount);
			Assert.True(t.IsMultiSelection());
			Assert.Equal(2, t.RubberBandList.Count);

			// In a multi-selection any selected rectangle is a move, the rest nothing.
			Assert.Equal(8, t.HitTestHandles(55, 55));
			Assert.Equal(-1, t.HitTestHandles(30, 30));

			// CCanvas.RemoveSelect removes the same index from all three lists.
			t.RectList.RemoveAt(0);
			t.TagList.RemoveAt(0);
			t.RubberBandList.RemoveAt(0);
			Assert.False(t.IsMultiSelection());
			Assert.Equal(5, (int)t.TagList[0]);

			// A rubber-band selection replaces the rectangles: one band each.
			t.RectList = new ArrayList { new Rectangle(0, 0, 5, 5), new Rectangle(9, 9, 5, 5), new Rectangle(20, 20, 5, 5) };
			Assert.Equal(3, t.RubberBandList.Count);

			t.TrackerOn = false;
			Assert.Equal(0, t.SelectCount);
			Assert.Empty(t.TagList);
			Assert.Empty(t.RubberBandList);
		}
	}
}
