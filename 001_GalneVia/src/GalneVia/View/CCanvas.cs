/*
 * Lets the user select, move, resize, align, delete, undo, copy and paste the drawn objects of a
 * viewer's document with the mouse on a canvas control. The constructor wires the canvas mouse and
 * key events and the tracker's select, resize and move callbacks. Mouse-down hit-tests document
 * objects and drives the rectangle tracker, and the tracker's callbacks write the new geometry
 * back into the objects and refresh the preview bitmap. Selection state lives in the tracker as
 * parallel rectangle and tag lists, where each tag is a boxed document object index. Drag-drop
 * mode, started through StartDragDrop, suspends normal mouse handling until the next mouse-up.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

using Generic.Util;
using SelvaNex.AceView;

namespace GalneVia.View
{
	/// <summary>
	/// Handle's Canvas object's behavier
	/// </summary>
	internal class CCanvas
	{
		//============= object reference =================
		private AceViewer m_viewer = null;
		/// <summary>
		/// Read from the viewer in the constructor and replaceable through SetDocument. Every
		/// selection tag is an index into this document, so the tags only stay meaningful while the
		/// same document is in use.
		/// </summary>
		private Document m_document = null;
		private CMessage m_clsMessage = null;
		//============== UI component reference ==========
		private GalneVia.Form.Canvas m_canvas = null;
		//=========== Member data ========================
		private bool m_bShiftKey = false;
		//special event handler
		private CRectTracker m_tracker = null;

		/// <summary>
		/// While true, mouse down and wheel events are swallowed and mouse move only reapplies the
		/// drag cursor. The next mouse-up ends the mode and reports a drop instead of driving the
		/// tracker.
		/// </summary>
		private bool m_bDragDropMode = false;
		private Cursor m_dragDropCursor = null;

		//for Undo/Copy and Paste
		private CCollection m_ccUndoBuffer = null;
		/// <summary>
		/// The undo buffer holds the objects removed by the last RemoveSelectedObjects, stored by
		/// reference. The copy buffer holds shallow clones from the last CopySelectedObjects. Each
		/// buffer is cleared only when it is refilled, and the undo buffer is also cleared after
		/// Undo.
		/// </summary>
		private CCollection m_ccCopyBuffer = null;
		
		//---------------------------------------------
		internal CCanvas() 
		{
		}
		//---------------------------------------------
		internal CCanvas(
			GalneVia.Form.Canvas canvas, AceViewer viewer, CMessage clsMessage) 
		{
			m_canvas = canvas;
			m_clsMessage = clsMessage;
			m_viewer = viewer;
			// The document is taken from the viewer here, so the viewer must already hold one when
			// the canvas is constructed.
			m_document = m_viewer.GetDocument();

			m_ccUndoBuffer = new CCollection();
			m_ccCopyBuffer = new CCollection();

			//create special event handler
			m_tracker = new CRectTracker(m_canvas);
			
			//override init settings
			m_tracker.KeepAspect = false;
			// All nine handle flags start on. GetObjectHandleMask narrows them for each object
			// when it is selected.
			m_tracker.HandleMask = m_tracker.MakeHandleMask(1,1,1,1,1,1,1,1,1);

			// These callbacks are how the tracker reports a finished rubber-band selection, resize
			// or move back to this class.
			m_tracker.rubberBandSelect += new RubberBandSelect(Tracker_RubberBandSelect);
			m_tracker.rubberBandResize += new RubberBandResize(Tracker_RubberBandResize);
			m_tracker.rubberBandMove += new RubberBandMove(Tracker_RubberBandMove);

			m_canvas.RectTracker = m_tracker;

			//Add event handler for mouse events
			m_canvas.Click += new System.EventHandler(this.Canvas_Click);
			m_canvas.MouseUp += new System.Windows.Forms.MouseEventHandler(this.Canvas_MouseUp);
			m_canvas.DoubleClick += new System.EventHandler(this.Canvas_DoubleClick);
			m_canvas.MouseMove += new System.Windows.Forms.MouseEventHandler(this.Canvas_MouseMove);
			m_canvas.MouseDown += new System.Windows.Forms.MouseEventHandler(this.Canvas_MouseDown);
			m_canvas.MouseWheel += new System.Windows.Forms.MouseEventHandler(this.Canvas_MouseWheel);
			
			// The key handlers only record the Shift state, which ProcessMouseDown uses to toggle
			// objects in and out of the selection.
			m_canvas.KeyDown += new KeyEventHandler(Canvas_KeyDown);
			m_canvas.KeyPress += new KeyPressEventHandler(Canvas_KeyPress);
			m_canvas.KeyUp += new KeyEventHandler(Canvas_KeyUp);
		}

		//---------------------------------------------
		//these method must be called from Viewer.cs
		//---------------------------------------------
		public void StartDragDrop(Cursor cursor)
		{
			// Drag-drop is ignored unless the viewer allows object editing. In that case the flag,
			// the capture and the cursor stay untouched.
			if (!m_viewer.ObjectEdit)
			{
				return;
			}

			// Capturing the mouse makes the closing mouse-up arrive here even when the button is
			// released outside the canvas. PointInCanvas then tells whether the drop landed on it.
			m_canvas.Capture = true;
			m_bDragDropMode = true;
			// A null cursor falls back to AppStarting. The chosen cursor is reapplied on every
			// mouse move until mouse-up.
			if (cursor == null)
			{
				m_dragDropCursor = Cursors.AppStarting;
			}
			else
			{
				m_dragDropCursor = cursor;
			}
			m_canvas.Cursor = m_dragDropCursor;
		}
		//---------------------------------------------
		public void EnableTracker(bool bEnable)
		{
			m_tracker.Enabled = bEnable;
		}
		//---------------------------------------------
		public void Repaint()
		{
			m_tracker.Repaint();
		}
		//---------------------------------------------
		public void SetDocument(Document document)
		{
			m_document = document;
		}
		//---------------------------------------------
		public void SelectObject (String name)
		{
			// An empty name clears the whole selection, and an unknown name leaves the selection
			// unchanged. A valid name is added to the existing selection rather than replacing it.
			if (name == "")
			{
				//Unselect all
				m_tracker.Reset();
				m_tracker.ClearTrackerDisplay();
				return;
			}
			//Is valid name?
			int index = m_document.GetObjectIndex(name);

			if (index < 0) 
			{
				return;
			}

			AddSelect(index);
			CObject obj = m_document.GetObject(index);
			
			// The handle mask follows the object selected last, as computed by
			// GetObjectHandleMask.
			m_tracker.HandleMask = GetObjectHandleMask(obj);
			m_tracker.Update();
		}
		//---------------------------------------------
		public void SelectAll ()
		{
			// The list is cleared first so indexes are not added twice. Every document index is
			// then added, and AddSelect skips null entries.
			m_tracker.ClearSelectList();
			
			int objCount = m_document.GetObjectCount();
			for (int i = 0; i < objCount; i++) 
			{
				AddSelect(i);
			}
			m_tracker.Update();
		}
		//---------------------------------------------
		public String[] GetSelectedObjects()
		{
			int index;
			// Tags are boxed int document indexes, and the names come back in tracker selection
			// order. An empty selection yields an empty array, not null.
			int selectCount = m_tracker.TagList.Count;
			
			String[] arrNames = new String[selectCount];

			for (int i = 0; i < selectCount; i++) 
			{
				index = (int)m_tracker.TagList[i];
				arrNames[i] = m_document.GetObjectName(index);
			}
			return arrNames;
		}
		//---------------------------------------------
		public void RemoveSelectedObjects()
		{
			//get selected object's name...
			String[] arrName = GetSelectedObjects();
			// The undo buffer is cleared only when there is something to delete, so an empty
			// selection keeps the previous undo content.
			if (arrName.Length == 0)
			{
				return;
			}
			m_ccUndoBuffer.Clear();
			//save history for Undo
			String name;
			CObject obj;
			for (int i = 0; i < arrName.Length; i++) 
			{
				name = arrName[i];
				// All objects are looked up and buffered before any removal takes place. Removal
				// then goes by name, not by index.
				obj = m_document.GetObject(name);
				m_ccUndoBuffer.Add(name, obj);
			}
			//...then remove it from the Document.
			for (int i = 0; i < arrName.Length; i++) 
			{
				name = arrName[i];
				m_document.RemoveObject(name);
			}
		}
		//---------------------------------------------
		public void Undo ()
		{
			int undoCount = m_ccUndoBuffer.Count;
			if (undoCount == 0)
			{
				return;
			}
			// Each restored object is given a freshly generated name rather than the one stored
			// with it, and is then re-added. The new names are collected so the restored objects
			// can be found and selected afterwards.
			Collection ccPasteName = new Collection();

			CObject obj;
			String name;
			for (int i = 0; i < undoCount; i++)
			{
				obj = (CObject)m_ccUndoBuffer.Item(i);
				name = GetUniqueName(m_document);
				obj.Name = name;
				m_document.AddObject (obj);
				ccPasteName.Add(name);
			}
			// The buffer is emptied, so a second Undo in a row does nothing.
			m_ccUndoBuffer.Clear();
			m_tracker.ClearSelectList();


			undoCount = ccPasteName.Count;
			String pasteName;
			int index;
			for (int i = 0; i < undoCount; i++)
			{
				pasteName = (String)ccPasteName.Item(i);
				// Indexes are looked up only after all objects have been added. The restored
				// objects then replace the previous selection.
				index = m_document.GetObjectIndex(pasteName);
				AddSelect(index);
			}
		}

		//---------------------------------------------
		private String GetUniqueName(Document doc)
		{
			// Starts at "obj" plus the current object count and counts upward until no object has
			// that name. For example, with objects obj0, obj1 and obj3 the count is 3, "obj3" is
			// taken, and "obj4" is returned.
			int objCount = doc.GetObjectCount();

			String name = "obj" + objCount.ToString();
			while (doc.GetObjectIndex(name) != -1) 
			{
				objCount++;

				name = "obj" + objCount.ToString();
			}
			return name;
		}
		//---------------------------------------------
		public void CopySelectedObjects()
		{
			//get selected names...
			String[] arrName = GetSelectedObjects();
			if (arrName.Length == 0)
			{
				return;
			}
			// As with delete, the copy buffer is replaced only when the selection is non-empty.
			m_ccCopyBuffer.Clear();
			//save history for Paste
			CObject obj, objClone;
			String name;
			for (int i = 0; i < arrName.Length; i++) 
			{
				name = arrName[i];
				obj = m_document.GetObject(name);
				// Only a shallow clone is buffered. For a bar code object that has a "Buffer" mem
				// property, that property is copied onto the clone explicitly.
				objClone = obj.ShallowClone();
				m_ccCopyBuffer.Add(name, objClone);
				//for Bar Code Object's buffer
				if (obj.Type == CObject.BarCode &&
					obj.MemPropertyExists("Buffer"))
				{
					objClone.SetMemProperty("Buffer", obj.GetMemProperty("Buffer"));
				}
			}
		}
		//---------------------------------------------
		//bouth of Undo and Copy/Paste are the same circumstance.
		public void Paste(double offset)
		{
			// The buffered objects themselves are shifted and renamed on every call, so the offset
			// accumulates across pastes. With an offset of 10, successive pastes land at +10, +20
			// and +30 from the copied position.
			int copyCount = m_ccCopyBuffer.Count;
			if (copyCount == 0)
			{
				return;
			}

			Collection ccPasteName = new Collection();

			CObject obj;
			String name;
			for (int i = 0; i < copyCount; i++)
			{				
				obj = (CObject)m_ccCopyBuffer.Item(i);
				name = GetUniqueName(m_document);
				obj.Name = name;
				obj.X += offset;
				obj.Y += offset;
				m_document.UpdateObject (obj);

				// A clone is what enters the document, so the buffered object stays available for
				// later pastes and each pasted copy is a separate object.
				m_document.AddObject (obj.Clone());

				ccPasteName.Add(name);
			}
			// The pasted objects then replace the current selection, looked up by their new names.
			m_tracker.ClearSelectList();


			copyCount = ccPasteName.Count;
			String pasteName;
			int index;
			for (int i = 0; i < copyCount; i++)
			{
				pasteName = (String)ccPasteName.Item(i);
				index = m_document.GetObjectIndex(pasteName);
				AddSelect(index);
			}
		}
						
		//---------------------------------------------
		public bool AlignLeft()
		{
			// Each alignment first lets the tracker rearrange its selected rectangles in screen
			// space. AlignObjects then writes the rectangles' top-left corners back into the
			// objects as page coordinates, and returns false when fewer than two objects are
			// selected.
			m_tracker.AlignRectList(CRectTracker.Align.left);
			return AlignObjects();
		}

		public bool AlignCenter()
		{
			m_tracker.AlignRectList(CRectTracker.Align.center);
			return AlignObjects();
		}

		public bool AlignRight()
		{
			m_tracker.AlignRectList(CRectTracker.Align.right);
			return AlignObjects();
		}

		public bool AlignTop()
		{
			m_tracker.AlignRectList(CRectTracker.Align.top);
			return AlignObjects();
		}

		public bool AlignMiddle()
		{
			m_tracker.AlignRectList(CRectTracker.Align.middle);
			return AlignObjects();
		}

		public bool AlignBottom()
		{
			m_tracker.AlignRectList(CRectTracker.Align.bottom);
			return AlignObjects();
		}
		//---------------------------------------------

		private void SelectObjectsByRect(Rectangle rectRubberBand, out ArrayList arrRectList, out ArrayList arrTagList)
		{
			// An object is picked when its screen rectangle merely intersects the band; partial
			// overlap is enough. Null entries and objects that have a "Layer" property are
			// skipped. The rectangle and tag lists are filled in parallel.
			int objCount = m_document.GetObjectCount();
			
			arrRectList = new ArrayList();
			arrTagList = new ArrayList();
			
			Rectangle rect;
			CObject obj;
			for (int i = 0; i < objCount; i++)
			{
				obj = m_document.GetObject(i);
				if (obj == null)
				{
					continue;
				}
				//don't select background object
				if (obj.PropertyExists("Layer"))
				{
					continue;
				}

				rect = ToScreenRect(obj);
				if (rectRubberBand.IntersectsWith(rect))
				{
					arrRectList.Add(rect);
					arrTagList.Add(i);
				}
			}
		}
		//---------------------------------------------
		private void UpdateSelectedObjectTrackers(ArrayList arrRectList, ArrayList arrTagList)
		{
			//rect count = 1
			if (arrRectList.Count == 1)
			{
				// A single hit makes the tracker's own rectangle that object's rectangle. A
				// horizontal line's rectangle collapses to zero height and a vertical line's to
				// zero width.
				Rectangle rect = (Rectangle)arrRectList[0];

				//refine rect
				CObject obj = GetObject((int)arrTagList[0]);
				if (obj != null)
				{
					if (obj.Type == CObject.HORZLINE)
					{
						rect.Height = 0;
					}
					if (obj.Type == CObject.VERTLINE)
					{
						rect.Width = 0;
					}
				}
				
				m_tracker.SetTracker(rect, arrTagList[0]);
				m_tracker.TrackerOn = true;
				m_tracker.Update();
			}
			//rect count > 1
			else if (arrRectList.Count > 1)
			{
				//will select at least two object.(multi selection)
				//real updating object is curresponding object
				m_tracker.RectList = arrRectList;
				// Two or more hits replace the tracker's lists wholesale. With no hit the tracker
				// is reset.
				m_tracker.TagList = arrTagList;

				m_tracker.TrackerOn = true;
				m_tracker.Update();
			}
			else
			{
				m_tracker.Reset();
			}
		}
		//---------------------------------------------
		private void ProcessMouseDown(int x, int y)
		{
			// Cases are checked in order: Shift toggles, a click outside a multi-selection clears
			// it, empty space clears and tracks, an idle tracker starts a new single selection, a
			// single selection retargets the tracker, and anything else is left to the tracker.
			int index = GetObjectIndexFromClientPos(x, y);

			int selectIndex;
			//Shift key pressed?
			if (m_bShiftKey && (index >= 0))
			{
				//Shift Down in true object area...

				selectIndex = GetSelectArrayIndex(index);
				//if the object is selected...
				if (selectIndex >= 0)
				{
					// Shift on an already selected object removes it, otherwise the object is
					// added. The tracker is not asked to track in this branch.
					RemoveSelect(selectIndex);
				}
				else
				{
					AddSelect(index);
				}
				m_tracker.Update();
				return;
			}

			int unSelectIndex;
			//if there is MultiSelection and shift key nopt downed...
			if (m_tracker.IsMultiSelection() && !m_bShiftKey && (index >= 0))
			{
				//but we don't select the object...
				unSelectIndex = GetSelectArrayIndex(index);
				// A click on an unselected object during a multi-selection only clears the
				// selection. That object is picked by the next click.
				if (unSelectIndex < 0)
				{
					m_tracker.Reset();
					m_tracker.Update();
					return;
				}
			}

			//Shift key not pressed or outside true object
			//--------------------------------------


			if (index < 0)
			{
				//clicked outside. then unselect all...
				if (m_tracker.TrackerOn)
				{
					// A click on empty space drops the current selection. The tracker then tracks
					// from that point, which is where its rubber-band select callback can come
					// from.
					m_tracker.Reset();
					m_tracker.ClearTrackerDisplay();
				}
				//Call drag selected.
				m_tracker.Track(x, y);
				return;
			}

			CObject obj = GetObject(index);
			if (!m_tracker.TrackerOn)
			{
				// Make new Tracker
				m_tracker.SetTracker(ToScreenRect(obj), index);
				
				// A fresh single selection gets its handle mask and starts tracking at once, so
				// the object can be dragged in the same press.
				m_tracker.TrackerOn = true;
				m_tracker.HandleMask = GetObjectHandleMask(obj);

				m_tracker.Update();
				m_tracker.Track(x, y);
				return;
			}
			
			//Lastly, call the rectTracker and passed Mousedown position
			if (!m_tracker.IsMultiSelection())
			{
				//single selected...
				if (CString.ToBoolean(obj.GetProperty("KeepAspectRatio", false)))
				{
					//for Bar code...
					m_tracker.KeepAspect = true;
				}
				//AspectRatio object clicked after Regural object was selected
				m_tracker.HandleMask = GetObjectHandleMask(obj);

				//tag is object then call the dragger...
				if ((int)(m_tracker.Tag) == index)
				{
					// If the clicked object is already the tracker's tag, the existing tracker
					// just drags. Otherwise the tracker is first moved onto the clicked object.
					m_tracker.Track(x, y);
				}
				else
				{
					m_tracker.SetTracker(ToScreenRect(obj), index);
					m_tracker.Update();
					m_tracker.Track(x, y);
				}
				return;
			}
			
			//....anyway continue to run tracker...
			//change cursor, hit tesk, modify tracker according to hit, and so on...
			m_tracker.Track(x, y);
		}
		//---------------------------------------------
		private CObject GetObject(int index)
		{
			return m_document.GetObject(index);
		}
		//---------------------------------------------
		private CObject GetObjectByTracker()
		{
			// Returns null when the tracker has no tag. Otherwise the tag is cast to a document
			// index.
			CObject obj = null;
			if (m_tracker.Tag != null)
			{
				obj = GetObject((int)(m_tracker.Tag));
			}
			return obj;
		}
		//---------------------------------------------
		private Rectangle ToScreenRect(CObject obj)
		{
			return ToScreenRect(obj.X, obj.Y, obj.W, obj.H);
		}
		//---------------------------------------------
		private const int enlarge = 0;
		private const int reduce = 0;
		private Rectangle ToScreenRect(
			double x, double y, double w, double h)
		{
			//represetn client Rectangle according to CObect...

			//Hexa means 'allow hidden area'
			double clientXHexa, clientYHexa, 
				clientXHexaPlusW, clientYHexaPlusH;

			// Both corners go through the viewer, and width and height are the difference of the
			// converted corners, so rounding applies to edge positions. For example, with page x
			// 10 and w 20 at scale 2 and offset 5, the left edge is 25, the right is 65 and the
			// width is 40. enlarge and reduce add nothing while they are zero.
			double hexaLeft = x;
			double hexaTop = y;
			double hexaRight = hexaLeft + w + enlarge;
			double hexaBottom = hexaTop + h + reduce;

			//do not convert width and height twice for accuracy

			m_viewer.PageToClient(hexaLeft, hexaTop, 					
				out clientXHexa, out clientYHexa);
			m_viewer.PageToClient(hexaRight, hexaBottom, 
				out clientXHexaPlusW, out clientYHexaPlusH);

			int clientX = CString.RoundToInteger(clientXHexa);
			int clientY = CString.RoundToInteger(clientYHexa);

			//width and height must be get as below...
			//though this is counter-mesure
			int width = CString.RoundToInteger(clientXHexaPlusW - clientXHexa);
			int height = CString.RoundToInteger(clientYHexaPlusH - clientYHexa);
			
			return new Rectangle(clientX, clientY, width, height);
		}
		//---------------------------------------------
		private void ToPageRect(Rectangle rect, 
			out double x, out double y, out double w, out double h)
		{
			//represetn client Rectangle according to CObect...
			//do not convert width and height twice for accuracy
			double pageXHexa, pageYHexa, 
				pageXHexaPlusW, pageYHexaPlusH;

			// Inverse of ToScreenRect. Both client corners are converted back, and width and
			// height are page-unit differences of the converted corners.
			double clientLeft = rect.X;
			double clientTop = rect.Y;
			double clientRight = clientLeft + rect.Width;
			double clientBottom = clientTop + rect.Height;
			m_viewer.ClientToPage(clientLeft, clientTop,
				out pageXHexa, out pageYHexa);
			m_viewer.ClientToPage(clientRight, clientBottom,  
				out pageXHexaPlusW, out pageYHexaPlusH);
			
			x = pageXHexa;
			y = pageYHexa;

			//width and height must be get as below...
			w = pageXHexaPlusW - pageXHexa;
			h = pageYHexaPlusH - pageYHexa;
		}
		//---------------------------------------------
		private void ToPageRect(Rectangle rect, out double x, out double y)
		{
			// This overload discards width and height. It is used where a move changes only the
			// position.
			double dummy1, dummy2;
			ToPageRect(rect, out x, out y, out dummy1, out dummy2);
		}
		//---------------------------------------------
		public int GetObjectIndexFromClientPos(int x, int y)
		{
			//we can directly calculate the object's XY from page XY...
			//but we have to know Object's width and heught in order to cal the target obj
			//so we change page to client, then make client to rect step by step...

			double pageX = 0.0;
			double pageY = 0.0;

			// Converts to page space and hit-tests there, returning -1 when no object is hit.
			m_viewer.ClientToPage(x, y, out pageX, out pageY);

			return GetObjectIndexFromPagePos(pageX, pageY);

		}
		//---------------------------------------------
		private const int HexaLen = 6;
		private int GetObjectIndexFromPagePos(double x, double y)
		{
			double rectLeft, rectTop, rectRight, rectBottom;
			int index;

			int objCount = m_document.GetObjectCount();
			if (objCount <= 0)
			{
				return -1;
			}

			//the object is put in increasing order..
			//but we search it from the last object...
			CObject obj;
			// The scan runs from the highest index down, so where boxes overlap the object added
			// last wins. With three objects, indexes 2, 1 and 0 are tried in that order.
			for (int i = 0; i < objCount; i++)
			{
				//from last object...
				index = objCount - 1 - i;
				obj = m_document.GetObject(index);
				if (obj == null)
				{
					continue;
				}
				//don't select background object
				if (obj.PropertyExists("Layer"))
				{
					continue;
				}

				rectLeft = obj.X - HexaLen;
				rectTop =  obj.Y - HexaLen;
				rectRight =  rectLeft + obj.W + 2 * HexaLen;
				rectBottom =  rectTop + obj.H + 2 * HexaLen;

				if (x >= rectLeft && x <= rectRight && 
					y >= rectTop && y <= rectBottom)
				{
					return index;
				}
			}
			//not match any object
			return -1;
		}
		//---------------------------------------------
		private void TranslateSelectedObjects(int dx, int dy)
		{
			//get the index...
			ArrayList tagList = m_tracker.TagList;

			int selectedObjIndex;
			CObject obj;

			double zeroX, zeroY, pageDx, pageDy;
			// Converting both (0,0) and (dx,dy) and subtracting removes the viewer's origin offset
			// and leaves a pure page-space delta. If client 0 maps to page 40 and client 10 to
			// page 45, a 10 pixel move shifts the objects by 5.
			m_viewer.ClientToPage(0, 0, out zeroX, out zeroY);
			m_viewer.ClientToPage(dx, dy, out pageDx, out pageDy);

			double pageX = pageDx - zeroX;
			double pageY = pageDy - zeroY;

			for (int i = 0; i < tagList.Count; i++)
			{
				selectedObjIndex = (int)(tagList[i]);
				obj = GetObject(selectedObjIndex);
				// Objects are changed in place and are not passed to UpdateObject here.
				obj.X = obj.X + pageX;
				obj.Y = obj.Y + pageY;
			}
		}
		//---------------------------------------------
		private bool AlignObjects()
		{
			ArrayList tagList = m_tracker.TagList;
			ArrayList rectList = m_tracker.RectList;

			int count = tagList.Count;
			// Alignment needs at least two selected objects.
			if (count < 2)
			{
				return false;
			}
			int index;
			CObject obj;
			Rectangle sourceRect;
			double desX, desY;
			for (int i = 0; i < count -1; i++)
			{
				index = (int)tagList[i];
				obj = GetObject(index);
				if (obj == null)
				{
					return false;
				}
				sourceRect = (Rectangle)rectList[i];
				// Only the top-left corner is written back; the object's size is left unchanged.
				m_viewer.ClientToPage(sourceRect.X, sourceRect.Y, out desX, out desY);
				obj.X = desX;
				obj.Y = desY;
			}
			return true;
		}
		//---------------------------------------------
		private int GetSelectArrayIndex(int tag)
		{
			// Returns a position in the tracker's selection lists, not a document index. It
			// returns -1 when the tracker is off or the tag is not selected.
			if (!m_tracker.TrackerOn)
			{
				return -1;
			}

			ArrayList tagList = m_tracker.TagList;

			for (int i = 0; i < tagList.Count; i++)
			{
				if (tag == (int)tagList[i])
				{
					return i;
				}
			}
			return -1;
		}
		//---------------------------------------------
		private void RemoveSelect(int index)
		{
			// The tracker's three lists are parallel and must be trimmed at the same position to
			// stay aligned.
			m_tracker.RectList.RemoveAt(index);
			m_tracker.TagList.RemoveAt(index);

			m_tracker.RubberBandList.RemoveAt(index);

			//repaint tracker according to selected object
			if (m_tracker.SelectCount == 1)
			{
				int tag = (int)m_tracker.TagList[0];
				CObject obj = GetObject(tag);
				m_tracker.SetTracker(ToScreenRect(obj), tag);
			}
			//all object unselected?
			else if(m_tracker.SelectCount == 0)
			{
				m_tracker.TrackerOn = false;
			}
		}
		//---------------------------------------------
		private void AddSelect(int index)
		{
			// A null object is ignored. The first object added also becomes the tracker's single
			// target and switches the tracker on.
			CObject obj = m_document.GetObject(index);
			if (obj == null)
			{
				return;
			}

			Rectangle rect = ToScreenRect(obj);

			//add object's tracker to the selected list.
			m_tracker.AddSelect(rect, index);

			//add property to the tracker's tag
			if (m_tracker.SelectCount == 1)
			{
				m_tracker.SetTracker(rect, index);
				m_tracker.TrackerOn = true;
			}
		}
		//---------------------------------------------
		private int GetObjectHandleMask(CObject obj)
		{
			//default...
			int handleMask = 
					m_tracker.MakeHandleMask(1,1,1,1,1,1, 1, 1,1);
			
			// KeepAspectRatio is tested first, so an image that keeps its aspect gets the reduced
			// mask, not the four-corner mask. A bar code that keeps its aspect keeps every handle.
			bool bKeepAspectRatio = CString.ToBoolean(obj.GetProperty("KeepAspectRatio", false));
			if (bKeepAspectRatio)
			{
				if (obj.Type == CObject.BarCode)
				{
					handleMask = m_tracker.MakeHandleMask(1,1,1,1,1,1,1,1,1);
				}
				else
				{
					handleMask = m_tracker.MakeHandleMask(0,0,0,0,0,1,0,1,1);
				}
			}
			else if (obj.Type == CObject.AbsolutePageNo ||
				obj.Type == CObject.Barcode2D ||
				obj.Type == CObject.IMAGE)
			{
				handleMask = CRectTracker.HANDLEMASK_4CORNERS;
			}
			else if (obj.Type == CObject.HORZLINE)
			{
				handleMask = m_tracker.MakeHandleMask(0,0,0,0,0,1, 0, 1,1);
			}
			else if (obj.Type == CObject.VERTLINE)
			{
				handleMask = m_tracker.MakeHandleMask(0,0,0,0,1,0, 1, 0,1);
			}

			return handleMask;
		}
		//---------------------------------------------
		private void Tracker_RubberBandSelect(Rectangle rect)
		{
			//Select object by rubberband...
			ArrayList rectList = null;
			ArrayList tagList = null;
			// The objects under the band replace the selection.
			SelectObjectsByRect(rect, out rectList, out tagList);
			UpdateSelectedObjectTrackers(rectList, tagList);
		}
		//---------------------------------------------
		private void Tracker_RubberBandResize(int handle, Rectangle rect)
		{
			// A resize is always applied to the tracker's single tag object, while a move
			// distinguishes single from multiple selection. Both then refresh the preview.
			UpdateObjects(rect, true);
			UpdateRepaint();
		}
		//---------------------------------------------
		private void Tracker_RubberBandMove(Rectangle rect)
		{
			UpdateObjects(rect, false);
			UpdateRepaint();
		}
		//---------------------------------------------
		private void UpdateObjects(Rectangle rect, bool bAlwaysSingleObject)
		{
			CObject singleObj = GetObjectByTracker();

			if (bAlwaysSingleObject)
			{
				if (singleObj != null)
				{
					if (singleObj.Type == CObject.HORZLINE) 
					{
						rect.Height = 0;
					}
					if (singleObj.Type == CObject.VERTLINE) 
					{
						rect.Width = 0;
					}
					// On resize all four page values are written and the object goes through
					// UpdateObject. The tracker rectangle is then snapped to the object's rounded
					// screen rectangle, so tracker and drawing match.
					ToPageRect(rect, out singleObj.X, out singleObj.Y, out singleObj.W, out singleObj.H);
					//for object's modification is perfomed...
					m_document.UpdateObject(singleObj);
					
					//correct tracker rect...
					m_tracker.TrackerRect = ToScreenRect(singleObj);
				}
			}
			else
			{
				// A single-selection move writes only the position. A multi-selection move passes
				// rect.X and rect.Y as a client-space delta that shifts every selected object.
				if (!m_tracker.IsMultiSelection())
				{
					//real single selection...
					//correct XY only...
					if (singleObj != null)
					{
						if (singleObj.Type == CObject.HORZLINE) 
						{
							rect.Height = 0;
						}
						if (singleObj.Type == CObject.VERTLINE) 
						{
							rect.Width = 0;
						}
						ToPageRect(rect, out singleObj.X, out singleObj.Y);
						
						//needless to redraw HLine and VLine
					}
				}
				else
				{
					TranslateSelectedObjects(rect.X, rect.Y);
				}
			}
		}
		//---------------------------------------------
		private void UpdateRepaint()
		{
			// The same bitmap feeds both the canvas and the tracker background before the tracker
			// updates.
			Bitmap bmp = m_viewer.GetPreviewBitmap();
			m_canvas.SetBitmap(bmp);

			//update tracker' backgrount bitmap
			m_tracker.SetBackgroundBitmap(bmp);

			//Update tracker rect according..
			m_tracker.Update();			
		}
		//---------------------------------------------
		//Hit test..
		private bool PointInCanvas(int x, int y)
		{
			// The bounds come from the canvas bitmap's size with the origin at 0,0, and the edges
			// are inclusive. A 200 pixel wide bitmap accepts x from 0 to 200.
			int canvasWidth = m_canvas.Bitmap.Width;
			int canvasHeight = m_canvas.Bitmap.Height;

			int canvasX = 0;
			int canvasY = 0;

			int canvasRight = canvasX + canvasWidth;
			int canvasBottom = canvasY + canvasHeight;

			if (x >= canvasX && x <= canvasRight && 
				y >= canvasY && y <= canvasBottom)
			{
				return true;
			}
			return false;
		}
		//---------------------------------------------
		//for caption
		//---------------------------------------------
		protected void Canvas_Click(object sender, System.EventArgs e)
		{			
			// Each mouse event is first forwarded to the parent, which must be a CanvasContainer
			// or the cast throws. The click arguments are passed with "as", so they become null
			// unless they are MouseEventArgs.
			GalneVia.Form.CanvasContainer container = (GalneVia.Form.CanvasContainer)m_canvas.Parent;
			container.MouseEvent(sender, CMessage.MouseEventType.Click, e as MouseEventArgs);
		}

		protected void Canvas_DoubleClick(object sender, System.EventArgs e)
		{
			GalneVia.Form.CanvasContainer container = (GalneVia.Form.CanvasContainer)m_canvas.Parent;
			// Double-click forwards null arguments.
			container.MouseEvent(sender, CMessage.MouseEventType.DoubleClick, null);
		}

		protected void Canvas_MouseDown (object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// In drag-drop mode mouse-down is swallowed entirely and not even forwarded to the
			// container.
			if (m_bDragDropMode)
			{
				return;
			}
			GalneVia.Form.CanvasContainer container = (GalneVia.Form.CanvasContainer)m_canvas.Parent;
			container.MouseEvent(sender, CMessage.MouseEventType.MouseDown, e);
			
			// With the tracker disabled, the container still receives the event but no selection
			// handling runs.
			if (!m_tracker.Enabled)
			{
				return;
			}
			//we use special event handler for MouseDown...
			ProcessMouseDown(e.X, e.Y);
		}

		protected void Canvas_MouseUp (object sender, System.Windows.Forms.MouseEventArgs e)
		{
			double pageX, pageY;
			// Mouse-up ends drag-drop. The cursor resets and the drop is reported in page and
			// client coordinates, together with whether it lies within the bitmap. The event is
			// not forwarded and the tracker is not touched.
			if (m_bDragDropMode)
			{
				m_canvas.Cursor = Cursors.Arrow;
				m_bDragDropMode = false;
				m_viewer.ClientToPage(e.X, e.Y, out pageX, out pageY);
				m_clsMessage.FireDragDropMouseUp(PointInCanvas(e.X, e.Y), pageX, pageY, e.X, e.Y);
				return;
			}
			GalneVia.Form.CanvasContainer container = (GalneVia.Form.CanvasContainer)m_canvas.Parent;
			container.MouseEvent(sender, CMessage.MouseEventType.MouseUp, e);

			//we use special event handler for MouseUp...
			m_tracker.ReleaseTrack(e.X, e.Y);
			m_tracker.ClearTrackerDisplay();
			m_tracker.Update();
		}

		protected void Canvas_MouseMove (object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (m_bDragDropMode)
			{
				// The drag cursor is reapplied on each move so that it persists until mouse-up.
				m_canvas.Cursor = m_dragDropCursor;
				return;
			}
			GalneVia.Form.CanvasContainer container = (GalneVia.Form.CanvasContainer)m_canvas.Parent;
			container.MouseEvent(sender, CMessage.MouseEventType.MouseMove, e);
			
			if (!m_tracker.Enabled)
			{
				return;
			}

			// The tracker sees every move first. The cursor logic below runs only while no tracker
			// is active.
			m_tracker.TrackMouseMove(e.X, e.Y);
			
			//change cursor position according location...
			int index = GetObjectIndexFromClientPos(e.X, e.Y);
			
			if (m_tracker.TrackerOn)
			{
				return;
			}

			//trackerOn = false..
			if (index >= 0)
			{
				int arrIndex = GetSelectArrayIndex(index);
				if (arrIndex < 0)
				{
					// Hovering an unselected object shows Hand, and a selected object with Shift
					// held shows Arrow. A selected object without Shift leaves the cursor as it
					// is.
					m_canvas.Cursor = Cursors.Hand;
					return;
				}
				else if(arrIndex >= 0 && (m_bShiftKey))
				{
					m_canvas.Cursor = Cursors.Arrow;
					return;
				}
			}
			else
			{
				m_canvas.Cursor = Cursors.Arrow;
			}
		}

		protected void Canvas_MouseWheel(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// The wheel is only forwarded to the container.
			if (m_bDragDropMode)
			{
				return;
			}
			GalneVia.Form.CanvasContainer container = (GalneVia.Form.CanvasContainer)m_canvas.Parent;
			container.MouseEvent(sender, CMessage.MouseEventType.MouseWheel, e);
		}

		protected void Canvas_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// The Shift state is recorded on every key down.
			m_bShiftKey = e.Shift;
		}

		protected void Canvas_KeyPress(object sender, KeyPressEventArgs e)
		{
			return;
		}

		protected void Canvas_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// Any key release clears the flag, not only the release of Shift.
			m_bShiftKey = false;
		}
	}
}
