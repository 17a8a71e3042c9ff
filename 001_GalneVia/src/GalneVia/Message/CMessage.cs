/*
 * Relays page-begin, page-end and object-begin drawing notifications to the subscribers of three
 * events. Each notification carries the Graphics, an index and a print flag. Each Fire method
 * raises its event only when a handler is attached.
 */
namespace GalneVia.Message
{
    using System;
    using System.Drawing;

    public class CMessage
    {
        public CMessage()
        {
        }

        public void FireDrawPageBegin(Graphics g, int pageIndex, bool print)
        {
            if (this.DrawPageBegin != null)
            {
                this.DrawPageBegin(g, pageIndex, print);
            }
        }

        public void FireDrawPageEnd(Graphics g, int pageIndex, bool print)
        {
            if (this.DrawPageEnd != null)
            {
                this.DrawPageEnd(g, pageIndex, print);
            }
        }

        public bool FireDrawObjectBegin(Graphics g, int objectIndex, object obj, bool print)
        {
            if (this.DrawObjectBegin != null)
            {
                // retVal is passed by ref through the whole handler chain, so each handler sees
                // what earlier ones set and the last value written is returned; with no handler
                // attached the result is false.
                bool retVal = false;
                this.DrawObjectBegin(g, objectIndex, obj, print, ref retVal);
                return retVal;
            }

            return false;
        }

        public event DrawObjectBeginEvent DrawObjectBegin;

        public event DrawPageBeginEvent DrawPageBegin;

        public event DrawPageEndEvent DrawPageEnd;

        [Serializable]
        public delegate void DrawObjectBeginEvent(Graphics g, int objectIndex, object obj, bool print, ref bool cancel);

        [Serializable]
        public delegate void DrawPageBeginEvent(Graphics g, int pageIndex, bool print);

        [Serializable]
        public delegate void DrawPageEndEvent(Graphics g, int pageIndex, bool print);
    }
}
