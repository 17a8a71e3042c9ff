namespace GalneVia.View
{
	using System.Windows.Forms;

	/// <summary>
	/// Relays canvas mouse and drag-drop events to subscribers; firing with no subscribers does
	/// nothing.
	/// </summary>
	internal class CMessage
	{
		public delegate void MouseEventHandler(object sender, int mouseEventType, MouseEventArgs e);
		public delegate void DragDropMouseUpEvent (bool insidePage,double xp, double yp, double xc, double yc);

		public event DragDropMouseUpEvent DragDropMouseUp;
		public event MouseEventHandler MouseEvent;

		public CMessage()
		{
		}

		public void FireDragDropMouseUp(bool insidePage, double xp, double yp, double xc, double yc)
		{
			// Checking for null before invoking avoids a NullReferenceException when nobody has
			// subscribed.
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
