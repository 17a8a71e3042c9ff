/*
 * Delegate signatures for rubber-band move, resize and select callbacks, each carrying a
 * rectangle.
 */
using System.Drawing;

namespace GalneVia.View
{
    public delegate void RubberBandMove( Rectangle rect );
	public delegate void RubberBandResize( int handle, Rectangle rect );
    public delegate void RubberBandSelect(Rectangle rect);
}
