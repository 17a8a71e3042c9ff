/*
 * Relays canvas mouse events and drag-and-drop mouse-up notifications to subscribers.
 * CanvasContainer.MouseEvent calls FireMouseEvent after its own handling.
 */
namespace GalneVia.View
{
	using System.Windows.Forms;

	internal class CMessage
	{
		public delegate void MouseEventHandler(object sender, int mouseEventType, MouseEventArgs e);
		public delegate void DragDropMouseUpEvent (bool insidePage,double xp, double yp, double xc, double yc);

		/// <summary>
		/// Mouse event codes passed as int to CanvasContainer.MouseEvent; they equal
		/// AceViewer.MouseEvents, which the handlers compare them with.
		/// </summary>
		public static class MouseEventType
		{
			public const int MouseMove = VC.MOUSE_MOVE;
			public const int MouseDown = VC.MOUSE_DOWN;
			public const int MouseUp = VC.MOUSE_UP;
			public const int MouseWheel = VC.MOUSE_WHEEL;
			public const int Click = VC.MOUSE_CLICK;
			public const int DoubleClick = VC.MOUSE_DOUBLECLICK;
		}

		/// <summary>
		/// Both events are raised only through the Fire methods below, which pass their arguments
		/// on unchanged.
		/// </summary>
		public event DragDropMouseUpEvent DragDropMouseUp;
		public event MouseEventHandler MouseEvent;

		public CMessage()
		{
		}

		public void FireDragDropMouseUp(bool insidePage, double xp, double yp, double xc, double yc)
		{
			// With no subscriber attached the Fire methods do nothing instead of invoking a null
			// delegate.
			if(DragDropMouseUp != null)
				DragDropMouseUp(insidePage, xp, yp, xc, yc);
		}

		public void FireMouseEvent(object sender, int mouseEventType, MouseEventArgs e)
		{
			if(MouseEvent != null)
				MouseEvent(sender, mouseEventType, e);
		}
	}
}
