using System.Drawing;
using System.Windows.Forms;
using System.Collections;

namespace GalneVia.View
{
	internal partial class CRectTracker
	{
		#region 기본 Construction
		/// <summary>
		/// Sets up the handle arrays, cursors, pens, brushes, selection lists, minimum sizes and
		/// handle mask that the other methods read.
		/// </summary>
		private void Construct()
		{
			// Handles 0..7: four corners, then top, right, bottom and left edges.
			hx = new int[8];
			hy = new int[8];

			// Which borders of the rectangle each handle drags.
			m_handleInfo = new HandleInfo[8];
			SetHandleInfo(hitTopLeft, true, true, false, false);
			SetHandleInfo(hitTopRight, false, true, true, false);
			SetHandleInfo(hitBottomRight, false, false, true, true);
			SetHandleInfo(hitBottomLeft, true, false, false, true);
			SetHandleInfo(hitTop, false, true, false, false);
			SetHandleInfo(hitRight, false, false, true, false);
			SetHandleInfo(hitBottom, false, false, false, true);
			SetHandleInfo(hitLeft, true, false, false, false);

			// One cursor per hit code, hitMiddle included: SetCursor indexes it with any code
			// HitTestHandles returns.
			m_cursor = new Cursor[9];
			m_cursor[hitTopLeft] = Cursors.SizeNWSE;
			m_cursor[hitTopRight] = Cursors.SizeNESW;
			m_cursor[hitBottomRight] = Cursors.SizeNWSE;
			m_cursor[hitBottomLeft] = Cursors.SizeNESW;
			m_cursor[hitTop] = Cursors.SizeNS;
			m_cursor[hitRight] = Cursors.SizeWE;
			m_cursor[hitBottom] = Cursors.SizeNS;
			m_cursor[hitLeft] = Cursors.SizeWE;
			m_cursor[hitMiddle] = Cursors.SizeAll;

			m_penHandle = new Pen(CLR_HANDLE_REGULAR);
			m_penRubberBand = new Pen(CLR_HANDLE_REGULAR);
			m_brushHandle = new SolidBrush(CLR_HANDLE_REGULAR);
			m_brushHandleHighlight = new SolidBrush(CLR_HANDLE_HIGHLIGHT);

			m_arrRectList = new ArrayList();
			m_arrTagList = new ArrayList();
			m_arrRubberBandList = new ArrayList();

			m_minTrackerWidth = TRACKER_MIN_W;
			m_minTrackerHeight = TRACKER_MIN_H;

			// All eight handles and the middle.
			m_handleMask = MakeHandleMask(1, 1, 1, 1, 1, 1, 1, 1, 1);
		}

		private void SetHandleInfo(int handle, bool x1, bool y1, bool x2, bool y2)
		{
			m_handleInfo[handle].AdjustX1 = x1;
			m_handleInfo[handle].AdjustY1 = y1;
			m_handleInfo[handle].AdjustX2 = x2;
			m_handleInfo[handle].AdjustY2 = y2;
		}
		#endregion
	}
}
