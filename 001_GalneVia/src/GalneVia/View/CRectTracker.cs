using System;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using System.Collections;


namespace GalneVia.View
{
	/// <summary>
	/// 화면에 사각형을 그리고, 그 사각형에 핸들을 그리고, 
	/// 그 사각형을 마우스로 핸들을 이용해서 크기저정, 드래그해서 이동할 수 있는 클래스입니다.
	///	
	///	유의사항 : 마우스 DOWN/UP/MOVE 함수를 강제로 아래 코드추가하셔어 합니다.
    ///	CRectTracker m_tracker;
	///	
	///	private void Form1_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
	///	{
	///		m_tracker.Track(e.X, e.Y);
	///	}
	///	
	///	private void Form1_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
	///	{
	///		m_tracker.ReleaseTrack(e.X, e.Y);
	///	}
	///	
	///	private void Form1_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
	///	{
	///		m_tracker.TrackMouseMove(e.X, e.Y);
	///	}
	/// </summary>
	internal partial class CRectTracker
	{
		#region HitTest 값들
		/// <summary>
		/// Hit codes 0..7 index the handle arrays hx/hy, m_cursor and m_handleInfo, and bit i of a
		/// handle mask. hitNothing and hitMiddle fall outside the eight drawn handles.
		/// </summary>
		private const int hitNothing = -1;
		private const int hitTopLeft = 0;
		private const int hitTopRight = 1;
		private const int hitBottomRight = 2;
		private const int hitBottomLeft = 3;
		private const int hitTop = 4;
		private const int hitRight = 5;
		private const int hitBottom = 6;
		private const int hitLeft = 7;
		private const int hitMiddle = 8;	
		#endregion

		#region 핸들에 대한 상수값
		/// <summary>
		/// Bits 0..3 and bit 8 are set: the four corners plus the middle. HitTestHandles treats
		/// this exact value as "no resize handles", so corner handles are drawn but cannot be
		/// grabbed.
		/// </summary>
		public const int HANDLEMASK_4CORNERS = 271;	// 1 0001 0000 1111
		private const int HANDLE_W = 4;				// 핸들의 폭
		private const int HANDLE_H = 4;				// 핸들의 높이			
		private const int TRACKER_MIN_W = 10;		// 트래커의 최소폭
		private const int TRACKER_MIN_H = 10;		// 트래커의 최소높이			
		#endregion

		#region Private 변수

		#region DrawObject 필드
		private Bitmap m_bitmapBackground = null;		// 현재 화면의 비트맵. Drawing 에 사용됨

		private HandleInfo[] m_handleInfo;				

		/// <summary>
		/// Changed during a drag while m_rect stays put. Aspect scaling and the single-rectangle
		/// move both work from m_rect, so m_rect must not change until ReleaseTrack.
		/// </summary>
		private Rectangle m_rectLast;					// 트래킹(마우스 드래그) 중에 유지되는 임시 사각형의 좌표값
		private Rectangle m_rect;						// 트래커 사각형의 좌표값

		private Point m_pointLast;						// 사각형 이동 전처리를 위한 좌표값
		/// <summary>
		/// This is the mouse-down point. m_pointLast follows the cursor, and their difference is
		/// the drag offset. For example, init (100,50) and last (130,40) give a move of (30,-10).
		/// </summary>
		private Point m_pointInit;						// 사각형 이동 전처리를 위한 좌표값
		
		private Color CLR_HANDLE_REGULAR = Color.Black;		// 핸들의 레귤러 색상
		private Color CLR_HANDLE_HIGHLIGHT = Color.LightGray;	// 핸들의 하이라이트 색상
		private	Pen m_penHandle;								// 핸들을 그릴 펜
		private Pen m_penRubberBand;						// 고무틀을 그릴 펜
		private	Brush m_brushHandle;							// 핸들 내부를 칠할 브러쉬

		private	Brush m_brushHandleHighlight;				// 핸들 내부를 칠할 브러쉬
		
		private	int m_nStyle;							// 사용하지 않음 - 트랙커의 모양 스타일

		private int m_minTrackerWidth;					// 트래커의 폭 최소값
		private int m_minTrackerHeight;					// 트래커의 높이 최소값
		
		// 핸들의 좌표값들.
		// 핸들들의 좌표는 트래커가 경계에 걸리면 상대경로로 계산되는데 이를 위해
		// 로컬 변수화 시켜 memory locatioin 을 계산하도록 하였음
		private	int[] hx;	
		private	int[] hy;
		/// <summary>
		/// These are shared scratch values, overwritten by every UpdateTrackerCoords call. After
		/// DrawTracker they hold the last rectangle drawn, so HitTestHandles recomputes them from
		/// m_rect first.
		/// </summary>
		private	int hx1, hy1, hx2, hy2;

		private int m_handleMask;			// 트래커가 핸들을 그릴지 안그릴지에 대한 비트값
		private Cursor[] m_cursor;			// 커서값 배열

		private ArrayList m_arrRectList;	// RubberBand 를 위해 선택된 Rectangle 들의 List
		private ArrayList m_arrTagList;		// List 의 각 Rectangle 에 대한 Tag 값들의 리스트
		private ArrayList m_arrRubberBandList;	// 고무틀 생성을 위해 선택된 RubberBand 들의 List
		private object m_tag;				// 태그 오브젝트

		private UserControl m_control;		// 이 컨트롤을 갖고 있는 UserControl
		#endregion

		#region bool Flag 필드
		private bool m_bTrack = false;		// 마우스가 눌렸음
		private bool m_bTrackerOn = false;	// 트래커 핸들을 보일 것인지 아닌지
		private bool m_bEnabled = false;	// 트래커 사용 여부
		private bool m_bAutoTrack = false;	// 자동으로 마우스 이벤트 감지

		private bool m_bKeepAspect = false;	// 가로/세로 Keep Size Ratio
		#endregion

		#region 트래킹 중일때 아주 중요한 성격의 필드
		
		/// <summary>
		/// This stays as set by the mouse-down until ReleaseTrack. Every mouse move reuses it
		/// rather than hit-testing again.
		/// </summary>
		private int m_trackedHandle = hitNothing;	// 현재 트랙킹 되고 있는 핸들
		#endregion

		// 고무틀(RubberBand) 클래스에 대한 인스턴스
		private CRubberBand m_rubberBand;
		#endregion

		#region 트래커에 대한 BitmapBackground 값
		/// <summary>
		/// 트래커에 대해 BitmapBackground 를 세팅한다
		/// </summary>
		/// <param name="bitmap">Bitmap</param>
		public void SetBackgroundBitmap(Bitmap bitmap)
		{
			m_bitmapBackground = bitmap;
		}
		#endregion

		#region 트래커에 대한 생성자
		/// <summary>
		/// 트래커에 대한 생성자
		/// </summary>
		/// <param name="control">트래커가 생성된 곳의 컨트롤 core</param>
		public CRectTracker(Object control)
		{
			m_control = (UserControl)control;				// 컨트롤 설정

			m_rubberBand = new CRubberBand(m_control);		// 고무틀 클래스 생성

			Construct();									// 기본 Construction
		}
		#endregion

		#region 트래커의 스타일 속성
		/// <summary>
		/// 트래커의 스타일 속성 - 현재 사용하지 않음
		/// </summary>
		public int Style
		{
			get { return m_nStyle; }
			set { m_nStyle = value; }
		}
		#endregion
		
		#region 트랙커의 최소폭 속성
		/// <summary>
		/// 트래커의 최소폭
		/// </summary>
		public int MinTrackerWidth
		{
			get { return m_minTrackerWidth; }
			set { m_minTrackerWidth = value; }
		}
		#endregion

		#region 트랙커의 최소높이 속성
		/// <summary>
		/// 트래커의 최소높이
		/// </summary>
		public int MinTrackerHeight
		{
			get { return m_minTrackerHeight; }
			set { m_minTrackerHeight = value; }
		}
		#endregion

		#region 트랙커 핸들 표시 여부
		/// <summary>
		/// 트래커 핸들 표시 여부
		/// </summary>
		public bool TrackerOn
		{
			get
			{
					return m_bTrackerOn;
			}
			set
			{

				m_bTrackerOn = value;
				// Hiding the handles also drops the whole selection, both the rectangles and their
				// tags.
				if(m_bTrackerOn == false)
				{
					ClearSelectList();	// 선택 리스트 초기화 - 트래커를 보이지 않을때
				}
			}

		}
		#endregion

		#region 트래커의 사각형 영역 속성
		/// <summary>
		/// 트래커의 사각형 영역 속성
		/// </summary>
		public Rectangle TrackerRect
		{
			get
			{
				return m_rect;
			}
			set
			{

				SetTrackerRect(value);
			}

		}
		#endregion

		#region 핸들 마스크
		/// <summary>
		/// 핸들 마스크
		/// </summary>
		public int HandleMask 
		{ 
			get { return m_handleMask; }
			set { m_handleMask = value; }
		}
		#endregion

		#region 선택 사각형 리스트
		/// <summary>
		/// 선택 사각형 리스트 - 복수 선택시에 트래커가 각 사각형에 그려지도록 하기 위함
		/// </summary>
		public ArrayList RectList 
		{ 
			get { return m_arrRectList; }
			// Only the rubber band list is rebuilt to match the count. The tag list keeps its old
			// contents, so the tags can fall out of step with the rectangles.
			set { 
					m_arrRectList = value;
					SyncRubberBandList(m_arrRectList);
				}
		}
		#endregion

		#region 고무틀 리스트 동기화
		/// <summary>
		/// 고무틀 리스트 동기화
		/// </summary>
		/// <param name="rectList">ArrayList</param>
		private void SyncRubberBandList(ArrayList rectList)
		{
			// There must be one CRubberBand per selected rectangle. ClearSelectListRubberBand and
			// DrawRubberBand index this list by the position in the rectangle list.
			m_arrRubberBandList.Clear();
			for (int i = 0; i < rectList.Count; i++)
			{
				m_arrRubberBandList.Add(new CRubberBand(m_control));
			}
		}
		#endregion

		#region 고무틀 리스트
		/// <summary>
		/// 고무틀 리스트 속성
		/// </summary>
		public ArrayList RubberBandList 
		{ 
			get	{ return m_arrRubberBandList; }
			set { m_arrRubberBandList = value; }
		}
		#endregion

		#region 태그 리스트
		/// <summary>
		/// 태그에 대한 ArrayList
		/// Syncing 하지 않음.
		/// </summary>
		public ArrayList TagList 
		{ 
			get { return m_arrTagList; }
			set { m_arrTagList = value; }
		}
		#endregion

		#region 트래커의 KeepRatio 에 대한 속성
		/// <summary>
		/// 트래커의 KeepRatio 에 대한 속성
		/// </summary>
		public bool KeepAspect
		{
			get
			{
				return m_bKeepAspect;
			}
			set
			{
				m_bKeepAspect = value;
			}
		}
		#endregion

		#region 태그
		/// <summary>
		/// 태그
		/// </summary>
		public object Tag
		{
			get
			{
				return m_tag;
			}
			set
			{
				m_tag = value;
			}
		}
		#endregion

		#region 선택된 사각형들의 갯수
		/// <summary>
		/// 선택된 사각형들의 갯수
		/// </summary>
		public int SelectCount
		{
			get
			{
				// 0 means nothing is selected, 1 is a single selection, and anything above 1
				// switches drawing, hit testing and release to the multi-selection paths.
				return m_arrRectList.Count;
			}
		}
		#endregion

		#region 트래커 사용 여부에 대한 속성
		/// <summary>
		/// 트래커 사용 여부에 대한 속성
		/// </summary>
		public bool Enabled
		{
			get
			{
				return m_bEnabled;
			}
			set
			{
				m_bEnabled = value;
				// Disabling also hides the tracker, which in turn clears the selection lists.
				if(m_bEnabled == false)
				{
					TrackerOn = false;
				}
			}
		}
		#endregion

		#region 트래커를 새로운 rect 로 설정
		/// <summary>
		/// 트래커를 새로운 rect 로 설정
		/// </summary>
		/// <param name="rect">Rectangle</param>
		/// <param name="tag">Object</param>
		public void SetTracker(Rectangle rect, Object tag)
		{
			// 선택되어 있는 리스트 전체를 없앰
			ClearSelectList();

			m_rect = rect;
			m_tag = tag;

			// m_rect is not copied into the hx/hy handle coordinates here. They are refreshed on
			// the next hit test or draw.
			AddSelect(rect, tag);
		}
		#endregion

		#region 트래커의 사각형을 설정
		/// <summary>
		/// 트래커의 사각형을 설정
		/// </summary>
		/// <param name="rect">Rectangle</param>
		private void SetTrackerRect(Rectangle rect)
		{
			// The selection is replaced by this one rectangle, but the tag list is left untouched.
			m_rect = CloneRect(rect);

			UpdateTrackerCoords(m_rect);

			// 선택된 RectList와 RubberBand 에는 하나의 Rectangle 만 있어야 함

			//local List 들에 추가함		
			m_arrRectList.Clear();
			m_arrRectList.Add(m_rect);

			m_arrRubberBandList.Clear();
			m_arrRubberBandList.Add(new CRubberBand(m_control));
		}
		#endregion

		#region 선택 리스트에 추가
		/// <summary>
		/// 선택 리스트에 추가
		/// </summary>
		/// <param name="rect">Rectangle</param>
		/// <param name="tag">Object</param>
		public void AddSelect(Rectangle rect, Object tag) 
		{
			//local List 들에 추가함					
			m_arrRectList.Add(rect);
			m_arrTagList.Add(tag);
			// This keeps the three lists the same length and in the same order. Draw treats the
			// last rectangle added as the anchor and highlights it.
			m_arrRubberBandList.Add(new CRubberBand(m_control));
		}
		#endregion
		
		#region RubberBand 로 선택한 Rectangle 값 얻기
		/// <summary>
		/// RubberBand 로 선택한 Rectangle 값 얻기
		/// </summary>
		public Rectangle GetRubberBandRect()
		{
			// The points are normalized so that a drag up or to the left still gives a positive
			// width and height.
			return GetNormalizedRect(m_pointInit, m_pointLast);	
		}
		#endregion

		#region 선택된 Rectangle 들과 RubberRect 들 초기화
		/// <summary>
		/// 선택된 Rectangle 들과 RubberRect 들 초기화
		/// </summary>
		private void ClearSelectListRubberBand()
		{
			CRubberBand rubberBand;
			// This loops over the rectangle count but reads the rubber band list. Both lists must
			// have the same length or the cast or index will fail.
			for (int i = 0; i < m_arrRectList.Count; i++)	// 선택된 모든 Rectangle 초기화
			{
				rubberBand = (CRubberBand)m_arrRubberBandList[i];

				// Rubber band 를 내부에서 클리어함
				rubberBand.ClearRubberBand();
			}	
		}
		#endregion

		#region 리셋
		/// <summary>
		/// 리셋
		/// </summary>
		public void Reset()
		{
			m_bTrack = false;
			m_bTrackerOn = false;
			ClearSelectList();
		}
		#endregion

		#region 선택 리스트 클리어
		/// <summary>
		/// 선택 리스트 클리어
		/// </summary>
		public void ClearSelectList()
		{
			//local List 들을 비움					
			m_arrRectList.Clear();
			m_arrTagList.Clear();
			m_arrRubberBandList.Clear();
		}
		#endregion

		#region 핸들 마스킹
		/// <summary>
		/// 핸들 마스킹
		/// </summary>
		/// <param name="h0">int</param>
		/// <param name="h1">int</param>
		/// <param name="h2">int</param>
		/// <param name="h3">int</param>
		/// <param name="h4">int</param>
		/// <param name="h5">int</param>
		/// <param name="h6">int</param>
		/// <param name="h7">int</param>
		/// <param name="h8">int</param>
		/// <returns></returns>
		public int MakeHandleMask( int h0, int h1, int h2, int h3, int h4,
			int h5, int h6, int h7, int h8 )
		{
			int i;
			int[] h = new int[9];

			h[ 0 ] = h0; h[ 1 ] = h1; h[ 2 ] = h2;
			h[ 3 ] = h3; h[ 4 ] = h4; h[ 5 ] = h5;
			h[ 6 ] = h6; h[ 7 ] = h7; h[ 8 ] = h8;

			int mask = 1;
			int ret = 0;
			// Only an argument of exactly 1 sets its bit. For example, (1,1,1,1,0,0,0,0,0) gives
			// 15, which means the corner handles only.
			for( i = 0 ; i <= 8 ; i++ ){
				if( h[ i ] == 1 ) ret |= ( mask << i );
			}

			return ret;
		}
		#endregion

		#region 핸들 좌표 업데이트
		/// <summary>
		/// 핸들 좌표 업데이트
		/// </summary>
		/// <param name="rect">Rectangle</param>
		private void UpdateTrackerCoords(Rectangle rect)
		{
			hx1 = rect.X;
			hy1 = rect.Y;
			hx2 = hx1 + rect.Width;
			hy2 = hy1 + rect.Height;
			// Handles sit outside the frame on the left and top edges by HANDLE_W/H, and start on
			// the edge at the right and bottom. The -2 centres a 4-pixel handle on the midpoint.
			// For example, x 10..30 puts the top-middle handle at hx 18.
			hx[0] = hx1 - HANDLE_W;
			hy[0] = hy1 - HANDLE_H;
			hx[1] = hx2;
			hy[1] = hy1 - HANDLE_H;
			hx[2] = hx2;
			hy[2] = hy2;
			hx[3] = hx1 - HANDLE_W;
			hy[3] = hy2;
			hx[4] = (hx1+hx2)/2-2;
			hy[4] = hy1 - HANDLE_H;
			hx[5] = hx2;
			hy[5] = (hy1+hy2)/2-2;
			hx[6] = (hx1+hx2)/2-2;
			hy[6] = hy2;
			hx[7] = hx1 - HANDLE_W;
			hy[7] = (hy1+hy2)/2-2;
			return;
		}
		#endregion

		#region 트래커 그림
		/// <summary>
		/// 트래커 그림
		/// </summary>
		/// <param name="g">Graphics</param>
		public void Draw(Graphics g)
		{
			if(m_bEnabled == false)	// 트래커를 사용하지 않음
			{
				return;
			}

			if(m_bTrackerOn == true)	// 트래커를 보이는 상태일때
			{
				// With several rectangles, only the corner handles are drawn and the handle mask
				// is ignored. The last rectangle in the list is highlighted because AlignRectList
				// uses it as the reference.
				if(IsMultiSelection())
				{
					//마지막 rect만 handle을 그린다
					int nCornerHandleMask = MakeHandleMask( 1, 1, 1, 1, 0,
											0, 0, 0, 0);
					int nRectCount = m_arrRectList.Count;
					for( int i = 0 ; i < nRectCount ; i++ )
					{
						DrawTracker( g, (Rectangle)m_arrRectList[i],
							nCornerHandleMask, (i==nRectCount-1));
					}
				}
				else
				{
					DrawTracker( g, m_rect, m_handleMask, false);
				}
			}
			// The rubber band is drawn after the frames, so it lands on top of them.
			if( m_bTrack ) DrawRubberBand( g );
		}
		#endregion

		#region 트래커 그림
		/// <summary>
		/// 트래커 그림
		/// </summary>
		/// <param name="g">Graphics</param>
		/// <param name="rect">Rectangle</param>
		/// <param name="handleMask">int</param>
		private void DrawTracker( Graphics g, Rectangle rect, int handleMask, 
			bool bHighlight )
		{
			// 좌표값 설정
			UpdateTrackerCoords(rect);

			// 트래커 사각형 그리기
			g.DrawLine( m_penHandle, hx1, hy1, hx2, hy1 );
			g.DrawLine( m_penHandle, hx2, hy1, hx2, hy2 );
			g.DrawLine( m_penHandle, hx1, hy2, hx2, hy2 );
			g.DrawLine( m_penHandle, hx1, hy2, hx1, hy1 );

			//fill brush
			Brush brush;
			if( bHighlight ) brush = m_brushHandleHighlight;
			else brush = m_brushHandle;
			
			// 핸들을 8곳에 사각형으로 그리고 테두리도 칠한다		
			for(int i=0; i<8; i++)
			{
				if((handleMask & (1 << i)) != 0 )
				{
					g.FillRectangle( brush, hx[i], hy[i],
										HANDLE_W , HANDLE_H );
					g.DrawRectangle( m_penHandle, hx[i], hy[i],
										HANDLE_W, HANDLE_H );
				}
			}
		}
		#endregion
        
		#region 고무틀(Rubber) 그리기
		/// <summary>
		/// 고무틀(Rubber) 그리기
		/// </summary>
		/// <param name="g">Graphics</param>
		private void DrawRubberBand( Graphics g )
		{
			CRubberBand rubberBand;

			Rectangle r;

			// With no handle grabbed, the drag makes a new selection box from the mouse-down point
			// to the current point.
			if( this.m_trackedHandle == hitNothing )	// 마우스 DOWN 시에는 루버밴드 그림
			{
				r = GetRubberBandRect();
				m_rubberBand.DrawReversibleRubberBand( r );
				return;
			}

			//선택된 rect를 이동중이면
			Rectangle rcSelected;
			if( IsMultiSelection() )
			{
				// 이동한 거리만큼
				int dx = m_pointLast.X - m_pointInit.X;
				int dy = m_pointLast.Y - m_pointInit.Y;
				// translate
				for( int i = 0 ; i < m_arrRectList.Count ; i++ )
				{
					rcSelected = (Rectangle)m_arrRectList[i];
					r = new Rectangle( rcSelected.X + dx, rcSelected.Y + dy,
									rcSelected.Width, rcSelected.Height );
					rubberBand = (CRubberBand)m_arrRubberBandList[i];
					rubberBand.DrawReversibleRubberBand( r );
				}
			}
			else	// 선택된 rect 이동중
			{
				Rectangle rr = new Rectangle( m_rectLast.X, m_rectLast.Y,
											m_rectLast.Width, m_rectLast.Height );
				m_rubberBand.DrawReversibleRubberBand( rr );
			}
		}
		#endregion

		#region Mouse Down 이벤트 감지

		/// <summary>
		/// Mouse Down 이벤트 감지
		/// </summary>
		/// <param name="sender">Object</param>
		/// <param name="e">System.Windows.Forms.MouseEventArgs</param>
		protected void Control_MouseDown(Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(m_bEnabled == false)	
			{
				return;
			}

			// This runs only when auto tracking is on and the handles are shown. Host-driven calls
			// to Track skip both checks.
			if( m_bAutoTrack && m_bTrackerOn ) Track(e.X, e.Y);
		}
		#endregion

		#region Mouse Up 이벤트 감지
		/// <summary>
		/// Mouse Up 이벤트 감지
		/// </summary>
		/// <param name="sender">Object</param>
		/// <param name="e">System.Windows.Forms.MouseEventArgs</param>
		protected void Control_MouseUp(Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(m_bEnabled == false)	
			{
				return;
			}

			if( m_bAutoTrack ) ReleaseTrack(e.X, e.Y);
		}
		#endregion

		#region Mouse Move 이벤트 감지
		/// <summary>
		/// Mouse Move 이벤트 감지
		/// </summary>
		/// <param name="sender">Object</param>
		/// <param name="e">System.Windows.Forms.MouseEventArgs</param>
		protected void Control_MouseMove(Object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(m_bEnabled == false)	
			{
				return;
			}

			if( this.m_bAutoTrack ) TrackMouseMove(e.X, e.Y);
			
		}
		#endregion
		
		#region 마우스 이벤트 위치 별 커서 설정
		/// <summary>
		/// 마우스 이벤트 위치 별 커서 설정
		/// </summary>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		private void SetCursor( int x, int y)
		{
			if( m_bTrackerOn == false ) return;

			int nHandle = HitTestHandles(x, y);

			// The cursor is the arrow outside the frame, and also over a handle that the mask
			// disables.
			if(nHandle < 0)
			{
				m_control.Cursor = Cursors.Arrow;
			}
			else if( HandleExists(nHandle) )
			{
				m_control.Cursor = m_cursor[nHandle];
			}
			else
			{
				m_control.Cursor = Cursors.Arrow;
			}
		}
		#endregion

		#region Private Method
        #region 마우스 입력시 트래커핸들이 있는 위치를 클릭하면 nHandle에 핸들번호를 저장하고
		/// <summary>
		/// 마우스 입력시 트래커핸들이 있는 위치를 클릭하면 nHandle에 핸들번호를 저장.
		/// 핸들을 잡았으면 rubberBand를 그리기 위해 시작좌표를 설정한다.
		/// 리턴되는 Bool 값은 마우스 Down/MouseMove/Up 이 일어나서 최종 선택된 Rectangle 이
		/// 원래의 Rectangle 이 아닌지 확인하기 위한 Bool 값이다.
		/// </summary>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		/// <returns></returns>
		public bool Track(int x, int y)
		{
			int nHandle = HitTestHandles(x, y);

			// A hit on a masked-off handle is ignored. A miss, -1, still goes on to start a
			// rubber-band selection.
			if(nHandle >= 0 && HandleExists(nHandle) == false)
			{
				return false;
			}

			// This returns true when the rectangle being dragged differs from m_rect. It is always
			// false for a rubber-band selection or a multi-selection drag, because neither changes
			// m_rectLast.
			return TrackHandle( nHandle, x, y );
		}
		#endregion

		#region 핸들에 마우스(x,y) 위치를 테스트
		/// <summary>
		/// 핸들에 마우스(x,y) 위치를 테스트
		/// </summary>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		/// <returns></returns>
		public int HitTestHandles(int x, int y)
		{
			// In a multi-selection only a move is possible. Any rectangle under the cursor counts
			// as a middle hit.
			if(IsMultiSelection()) 
			{
				int nIndex = HitTestRectList( x, y, m_arrRectList );
				if( nIndex >= 0 )
				{
					return hitMiddle;
				}
				return hitNothing;
			}

			UpdateTrackerCoords(m_rect);

			int nLeft, nRight, nTop, nBottom, i;

			// 마우스 좌표가 핸들 내에 있는지
			for( i = 7 ; i >= 0 ; --i )
			{
				nLeft = hx[i];
				nRight = nLeft + HANDLE_W;
				nTop = hy[i];
				nBottom = nTop + HANDLE_H;
				// With the corners-only mask no handle is ever hit, and the frame can only be
				// moved.
				if( x >= nLeft && x <= nRight && y >= nTop && y <= nBottom
					&& m_handleMask != HANDLEMASK_4CORNERS)
				{
					return i;
				}
			}

			// 마우스 x,y 좌표가 트래커 사각형 내부에 있는지
			if (x >= hx1 && x <= hx2 && y >= hy1 && y <= hy2)
			{
				return hitMiddle;
			}

			// 마우스 x,y 좌표가 핸들에 없는경우
			return hitNothing;		
		}
		#endregion

		#region 핸들에 대한 트래킹 변수 초기화
		/// <summary>
		/// 핸들에 대한 트래킹 변수 초기화
		/// </summary>
		/// <param name="nHandle">int</param>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		/// <returns></returns>
		private bool TrackHandle(int nHandle, int x, int y)
		{
			// 트래킹 시작 시 마우스의 화면(x,y)좌표와 트래커의 Rect좌표를 설정한다
			StartTrack(nHandle, x, y);

			// 핸들을 잡고 드래그할때 rubberBand를 그린다
			UpdateRubberBandSize( nHandle, x, y );
			// Draws straight onto the control through a temporary Graphics instead of waiting for
			// a paint event. The reversible frames erase the previous band at the same time.
			Update();

			return !EqualRect(m_rectLast, m_rect);
		}
		#endregion

		#region 트래킹 시작
		/// <summary>
		/// 트래킹 시작
		/// </summary>
		/// <param name="nHandle">int</param>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		private void StartTrack(int nHandle, int x, int y)
		{
			// A repeated mouse-down during a drag is ignored, and the original start point and
			// handle are kept.
			if( m_bTrack == false )
			{
				m_bTrack = true;
				// Capture keeps mouse-move and mouse-up events coming when the cursor leaves the
				// control mid-drag.
				m_control.Capture = true;

				m_rectLast = CloneRect( m_rect );

				//서로 다른 좌표에서 그리기 위해 같은 변수(m_pointLast)를 쓰지 않고
				//초기 좌표(m_pointInit) 하나를 더 둠
				m_pointInit.X = x;
				m_pointInit.Y = y;

				m_pointLast.X = x;
				m_pointLast.Y = y;
				//핸들 설정
				m_trackedHandle = nHandle;
			}
		}
		#endregion

		#region Track Mouse Move
		/// <summary>
		/// 마우스 Move 에 대한 Tracking
		/// </summary>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		public void TrackMouseMove(int x, int y)
		{
			// 마우스를 누른채로 드래그하지 않는 경우에 대한 커서 설정
			if( m_bTrack == false )
			{
				SetCursor( x, y );
				return;
			}

			// 마우스를 누를때 트래킹해서 핸들을 얻었다.
			TrackHandle( m_trackedHandle, x, y );
		}
		#endregion
        
		#region 트래킹 Release 마우스 이벤트 감지
		/// <summary>
		/// 트래킹 Release 마우스 이벤트 감지
		/// </summary>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		public void ReleaseTrack( int x, int y )
		{
			if( m_bTrack )
			{
				int handle = m_trackedHandle;

				//release
				m_bTrack = false;
				m_control.Capture = false;
				// Keep-aspect lasts for one drag only. The host must set it again for each drag.
				m_bKeepAspect = false;

				if(IsMultiSelection())
				{	// 리스트 좌표로 다시 계산
					// The multi-selection list is shifted once, here, by the total drag offset.
					TranslateRectList(m_pointLast.X - m_pointInit.X,
						m_pointLast.Y - m_pointInit.Y, m_arrRectList);
				}
				else if( m_trackedHandle != hitNothing )
				{	// Rubber band rectangle 로 다시 계산
					// This commits the dragged rectangle. It also resets the selection lists to
					// just this one rectangle.
					SetTrackerRect(m_rectLast);
				}

				// This must be reset before redrawing, or a later Draw could still take the move
				// or resize path.
				m_trackedHandle = hitNothing;

				ClearTrackerDisplay();

				//Event
				if(handle != hitNothing)
				{
					if(handle == hitMiddle)
					{
						if(IsMultiSelection() == false)
						{
							FireEventRubberBandMove( m_rect );
						}
						else
						{
							// For a multi-selection move, the event's rectangle carries the offset
							// in X and Y rather than a position. Width and height are a fixed 1.
							FireEventRubberBandMove( new Rectangle(
								m_pointLast.X - m_pointInit.X, 
								m_pointLast.Y - m_pointInit.Y, 1, 1) );
						}
					}
					else
					{
						FireEventRubberBandResize( handle, m_rect );
					}
				}
				else	// 핸들을 잡지 않았을 때에는 마우스를 Up 한 경우 이기 때문에,
				{		// Rubber band 를 이용해서 Rectangle 을 그린 경우이다.
					// This is raised for any release with no handle grabbed, even a plain click
					// with no movement, which gives a 0x0 rectangle.
					FireEventRubberBandSelect( GetRubberBandRect() );
				}
			}
		}
		#endregion

		#region 핸들을 잡고 드래그할때 rubberBand를 그린다
		/// <summary>
		/// 핸들을 잡고 드래그할때 rubberBand를 그린다
		/// </summary>
		/// <param name="nHandle">int</param>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		private void UpdateRubberBandSize( int nHandle, int x, int y )
		{
			int x1, y1, x2, y2;
			x1 = m_rectLast.X;
			y1 = m_rectLast.Y;
			x2 = m_rectLast.X + m_rectLast.Width;
			y2 = m_rectLast.Y + m_rectLast.Height;

			// Only the single-rectangle branches write m_rectLast. The rubber-band and multi-move
			// branches only record the cursor position.
			if(m_trackedHandle == hitNothing )
			{	// RubberBand 를 그림
				m_pointLast.X = x;
				m_pointLast.Y = y;
			}
			else if( IsMultiSelection() && m_trackedHandle == hitMiddle )
			{	// 복수 선택된 사각형 이동
				m_pointLast.X = x;
				m_pointLast.Y = y;
			}
			else if( m_trackedHandle == hitMiddle )
			{	// 하나의 사각형 이동
				m_rectLast.X = m_rect.X + (x - m_pointInit.X);
				m_rectLast.Y = m_rect.Y + (y - m_pointInit.Y);
			}
			else if( m_bKeepAspect )
			{	// 가로 세로 비율 유지
				AdjustAspectRect( nHandle, x, y );
			}
			else
			{
				//left border
				if( m_handleInfo[ nHandle ].AdjustX1 && x2 - x >= m_minTrackerWidth )
				{
					m_rectLast.X = x;
					m_rectLast.Width = x2 - x;
				}
				//top border
				if( m_handleInfo[ nHandle ].AdjustY1 && y2 - y >= m_minTrackerHeight )
				{
					m_rectLast.Y = y;
					m_rectLast.Height = y2 - y;
				}
				//right border
				if( m_handleInfo[ nHandle ].AdjustX2 )
				{
					m_rectLast.Width = GetValidVal(x - x1, m_minTrackerWidth);
				}
				//bottom border
				if( m_handleInfo[ nHandle ].AdjustY2 )
				{
					m_rectLast.Height = GetValidVal(y - y1, m_minTrackerHeight);
				}
			}
		}
		#endregion
		
		#region 가로 세로 비율 유지
		/// <summary>
		/// 가로 세로 비율 유지
		/// </summary>
		/// <param name="nHandle">int</param>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		private void AdjustAspectRect( int nHandle, int x, int y )
		{
			int x1, y1, x2, y2;
			x1 = m_rectLast.X;
			y1 = m_rectLast.Y;
			x2 = m_rectLast.X + m_rectLast.Width;
			y2 = m_rectLast.Y + m_rectLast.Height;

			// Width leads and height is scaled from the rectangle as it was before the drag. For
			// example, an original 200x100 dragged to width 150 becomes height 75. The second
			// limit compares height against the width minimum.
			if( m_handleInfo[ nHandle ].AdjustX1 && x2 - x >= m_minTrackerWidth
				&& y - y1 >= m_minTrackerWidth )
			{
				m_rectLast.X = x;
				m_rectLast.Width = x2 - x;
				// A zero width or height in m_rect makes this ratio infinite or NaN, and
				// Convert.ToInt32 then throws.
				m_rectLast.Height = RoundToInteger( m_rect.Height *
					((float)m_rectLast.Width/(float)m_rect.Width) );
				if( m_handleInfo[ nHandle ].AdjustY2 )
				{
					m_rectLast.Y = y1;
					return;
				}
				else if( m_handleInfo[ nHandle ].AdjustY1 )
				{
					m_rectLast.Y = y2 - m_rectLast.Height;
					return;
				}
			}

			if( m_handleInfo[ nHandle ].AdjustY1 && y2 - y >= m_minTrackerHeight )
			{
				m_rectLast.Y = y;
				m_rectLast.Height = y2 - y;
				m_rectLast.Width = RoundToInteger( m_rect.Width *
					((float)m_rectLast.Height/(float)m_rect.Height) );
				if( m_handleInfo[ nHandle ].AdjustX2 )
				{
					m_rectLast.X = x1;
					return;
				}
				else if( m_handleInfo[ nHandle ].AdjustX1 )
				{
					m_rectLast.X = x2 - m_rectLast.Width;
					return;
				}
			}

			if( m_handleInfo[ nHandle ].AdjustX2
				&& x - x1 >= m_minTrackerWidth && y - y1 >= m_minTrackerWidth )
			{
				m_rectLast.Width = GetValidVal(x - x1, m_minTrackerWidth);
				m_rectLast.Height = RoundToInteger( m_rect.Height *
					((float)m_rectLast.Width/(float)m_rect.Width) );
				m_rectLast.X = x1;
				if( m_handleInfo[ nHandle ].AdjustY2 )
				{
					m_rectLast.Y = y1;
					return;
				}
				else if( m_handleInfo[ nHandle ].AdjustY1 )
				{
					m_rectLast.Y = y2 - m_rectLast.Height;
					return;
				}
			}

			if( m_handleInfo[ nHandle ].AdjustY2 && x - x1 >= m_minTrackerWidth
				&& y - y1 >= m_minTrackerWidth )
			{
				m_rectLast.Height = GetValidVal(y - y1, m_minTrackerHeight);
				m_rectLast.Width = RoundToInteger( m_rect.Width *
					((float)m_rectLast.Height/(float)m_rect.Height) );
				m_rectLast.Y = y1;
				if( m_handleInfo[ nHandle ].AdjustX2 )
				{
					m_rectLast.X = x1;
				}
				else if( m_handleInfo[ nHandle ].AdjustX1 )
				{
					m_rectLast.X = x2 - m_rectLast.Width;
				}
			}
		}
		#endregion

		#region 최소 값 보정
		/// <summary>
		/// 최소 값 보정
		/// </summary>
		/// <param name="v">int</param>
		/// <param name="vmin">int</param>
		/// <returns></returns>
		private int GetValidVal(int v, int vmin)
		{
			if( v < vmin )
			{
				v = vmin;
			}

			return v;
		}
		#endregion

		#region 핸들 존재 여부 리턴
		/// <summary>
		/// 핸들 마스크에 해당 핸들이 있는지 여부 리턴
		/// </summary>
		/// <param name="handle">int</param>
		/// <returns></returns>
		private bool HandleExists(int handle)
		{	
			// Shifting by a negative handle value does not match bit 0 in C#, because the shift
			// count is masked.
			return ((m_handleMask & (1 << handle )) != 0);
		}
		#endregion
        
		#region 복수 선택 여부 리턴
		/// <summary>
		/// 복수 선택 여부 리턴
		/// </summary>
		public bool IsMultiSelection()
		{
			return m_arrRectList.Count > 1;
		}
		#endregion
        
		#region GDI 인터페이스 단위 Update
		/// <summary>
		/// GDI 인터페이스 단위 Update
		/// </summary>
		public void Update()
		{
			Graphics g = m_control.CreateGraphics();
			this.Draw(g);
			g.Dispose();
		}
		#endregion

		#region 다시 그림
		/// <summary>
		/// 다시 그림
		/// </summary>
		public void Repaint()
		{
			Graphics g = m_control.CreateGraphics();

			DrawBackgroundBitmap(g);

			this.Draw(g);
			g.Dispose();
		}
		#endregion

		#region 트랙커 디스플레이 클리어
		/// <summary>
		/// 트랙커 디스플레이 클리어
		/// </summary>
		public void ClearTrackerDisplay()
		{
			// 일반적인 Rubber Band 클리어
			m_rubberBand.ClearRubberBand();

			//선택된 rect rubber band 도 모두 클리어
			ClearSelectListRubberBand();

			// 그림을 다시 그림(지우기)
			Graphics g = m_control.CreateGraphics();
			DrawBackgroundBitmap(g);
			g.Dispose();
		}
		#endregion
        
		#region BitmapBackground 를 그림
		/// <summary>
		/// BitmapBackground 를 그림
		/// </summary>
		/// <param name="g">Graphics</param>
		private void DrawBackgroundBitmap( Graphics g )
		{
			if( m_bitmapBackground != null )
			{
				// The bitmap is drawn at the origin with no scaling, so it only covers the band
				// area if the bitmap matches the control's client coordinates.
				g.DrawImage( m_bitmapBackground, 0, 0 );
			}
		}
        #endregion

		#region 출력 모양 분류 열거자
		// 출력 쪽에서의 모양을 살펴보면
		// left
		// center or middle
		// right
		// top or ?
		// bottom or ?
		// left top, right top
		// left bottom, right bottom 으로 구성할 있음
		// 열거자는 왼쪽에서 오른쪽, 위에서 아래로 부여

		/// <summary>
		/// 출력 모양 분류 열거자
		/// </summary>
		public enum Align { left = 1, center = 2, right = 3,
							/// <summary>
							/// Values 1..3 align horizontally and 4..6 align vertically. Each case
							/// moves only one axis.
							/// </summary>
							top = 4, middle = 5, bottom = 6 };
		#endregion

		#region 핸들 정보 구조체
		/// <summary>
		/// 핸들이 트래커 사각형의 어느 경계를 조정하는지에 대한 정보
		/// </summary>
		private struct HandleInfo
		{
			public bool AdjustX1;	// 왼쪽 경계 조정
			public bool AdjustY1;	// 위쪽 경계 조정
			public bool AdjustX2;	// 오른쪽 경계 조정
			public bool AdjustY2;	// 아래쪽 경계 조정
		}
		#endregion

		#region 선택 리스트 정렬
		/// <summary>
		/// 선택 리스트 정렬
		/// </summary>
		/// <param name="align">Align</param>
		public void AlignRectList(Align align)
		{
			AlignRectList( m_arrRectList, align );
		}
		#endregion
		#endregion

		#region EventRubberBand
		/// <summary>
		/// RubberBand 로 영역을 선택했을 때의 이벤트
		/// </summary>
		public event RubberBandSelect rubberBandSelect;

		/// <summary>
		/// 핸들로 크기를 조정했을 때의 이벤트
		/// </summary>
		public event RubberBandResize rubberBandResize;

		/// <summary>
		/// 사각형을 이동했을 때의 이벤트
		/// </summary>
		public event RubberBandMove rubberBandMove;

		#region RubberBandSelect 이벤트 발생
		/// <summary>
		/// RubberBandSelect 내부
		/// </summary>
		/// <param name="rect">Rectangle</param>
		public void FireEventRubberBandSelect(Rectangle rect)
		{
			if(rubberBandSelect != null)
			{
				rubberBandSelect(rect);
			}
		}
		#endregion

		#region RubberBandResize 이벤트 발생
		/// <summary>
		/// RubberBandResize 내부
		/// </summary>
		/// <param name="handle">int</param>
		/// <param name="rect">Rectangle</param>
		public void FireEventRubberBandResize(int handle, Rectangle rect)
		{
			if(rubberBandResize != null)
			{
				rubberBandResize(handle, rect);
			}
		}
		#endregion

		#region RubberBandMove 이벤트 발생
		/// <summary>
		/// RubberBandMove 내부
		/// </summary>
		/// <param name="rect">Rectangle</param>
		public void FireEventRubberBandMove(Rectangle rect)
		{
			if(rubberBandMove != null)
			{
				rubberBandMove(rect);
			}
		}
		#endregion
		
		#endregion

		#region Private 함수

		#region Rect 를 복사해서 복사주소를 반환
		/// <summary>
		/// Rect 를 복사해서 복사주소를 반환
		/// </summary>
		/// <param name="rc">Rectangle</param>
		/// <returns></returns>
		private Rectangle CloneRect(Rectangle rc)
		{
			return new Rectangle(rc.X, rc.Y, rc.Width, rc.Height);
		}
        #endregion


		#region 두 Rect 가 같은지 여부 반환
		/// <summary>
		/// 두 Rect 가 같은지 여부 반환
		/// </summary>
		/// <param name="rc1">Rectangle</param>
		/// <param name="rc2">Rectangle</param>
		/// <returns></returns>
		private bool EqualRect(Rectangle rc1, Rectangle rc2)
		{
			if(rc1.X == rc2.X && rc1.Y == rc2.Y 
				&& rc1.Width == rc2.Width && rc1.Height == rc2.Height)
			{
				return true;
			}

			return false;
		}
		#endregion

		#region p1 의 x,y 와 p2 의 x,y 를 비교하여 Rectangle 을 만들어서 반환
		/// <summary>
		/// p1 의 x,y 와 p2 의 x,y 를 비교하여 Rectangle 을 만들어서 반환
		/// </summary>
		/// <param name="p1">Point</param>
		/// <param name="p2">Point</param>
		/// <returns></returns>
		private Rectangle GetNormalizedRect(Point p1, Point p2)
		{
			int x1, x2, y1, y2;

			x1 = p1.X;
			x2 = p2.X;
			y1 = p1.Y;
			y2 = p2.Y;

			if(p2.X < x1 )
			{
				x1 = p2.X;
			}

			if(p1.X > x2)
			{
				x2 = p1.X;
			}

			if(p2.Y < y1)
			{
				y1 = p2.Y;
			}

			if(p1.Y > y2)
			{
				y2 = p1.Y;
			}

			return new Rectangle(x1, y1, x2 - x1, y2 - y1);
		}
		#endregion

		#region List 에 x,y 마우스 좌표이 포함된 rect 의 index 리턴
		/// <summary>
		/// List 에 x,y 마우스 좌표이 포함된 rect 의 index 리턴
		/// </summary>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		/// <param name="arrRectList">ArrayList</param>
		/// <returns></returns>
		private int HitTestRectList( int x, int y, ArrayList arrRectList )
		{
			Rectangle rect;
			for( int i = 0 ; i < arrRectList.Count ; i++ )
			{
				rect = (Rectangle)arrRectList[i];
				if( this.PointInRect( x, y, rect ) )
				{
					return i;
				}
			}

			return -1;
		}
		#endregion

		#region Rect에서 dx,dy 의 위치로 이동
		/// <summary>
		/// Rect에서 dx,dy 의 위치로 이동
		/// </summary>
		/// <param name="dx">int</param>
		/// <param name="dy">int</param>
		/// <param name="arrRectList">ArrayList</param>
		private void TranslateRectList( int dx, int dy, ArrayList arrRectList )
		{
			Rectangle rect;
			for( int i = 0 ; i < arrRectList.Count ; i++ )
			{
				rect = (Rectangle)arrRectList[i];
				rect.X = rect.X + dx;
				rect.Y = rect.Y + dy;
				arrRectList[i] = rect;
			}
		}
		#endregion

		#region Rect 에 x,y 의 마우스 포인트가 포함되는지 반환
		/// <summary>
		/// Rect 에 x,y 의 마우스 포인트가 포함되는지 반환
		/// </summary>
		/// <param name="x">int</param>
		/// <param name="y">int</param>
		/// <param name="rect">Rectangle</param>
		/// <returns></returns>
		private bool PointInRect(int x, int y, Rectangle rect)
		{
			// Both edges are inclusive, so a point on the right or bottom edge counts as inside.
			// This matches the middle hit in HitTestHandles.
			int x1, y1, x2, y2;

			x1 = rect.X;
			y1 = rect.Y;
			x2 = x1 + rect.Width;
			y2 = y1 + rect.Height;

			if( x >= x1 && x <= x2 && y >= y1 && y <= y2 )
			{
				return true;
			}

			return false;
		}
		#endregion

		#region List 정렬
		/// <summary>
		/// List 정렬
		/// </summary>
		/// <param name="arrRectList">ArrayList</param>
		/// <param name="align">Align</param>
		private void AlignRectList( ArrayList arrRectList, Align align )
		{
			int i;
			Rectangle rect;

			int nCount = arrRectList.Count;
			if( nCount < 2 )
			{
				return;
			}

			// The last rectangle stays put, and all the others align to it.
			rect = (Rectangle)arrRectList[ nCount - 1 ];     //use last
			int x1 = rect.X;
			int y1 = rect.Y;
			int x2 = x1 + rect.Width;
			int y2 = y1 + rect.Height;
			for( i = 0 ; i < nCount - 1 ; i++ )
			{
				rect = (Rectangle)arrRectList[i];
			
				switch( align )
				{
				case Align.left:	rect.X = x1;	break;
				// Integer division rounds toward zero. For example, x1=0, x2=11 and width 4 gives
				// X 3.
				case Align.center:	rect.X = ( x1 + x2 - rect.Width ) / 2;	break;
				case Align.right:	rect.X = x2 - rect.Width;	break;
				case Align.top:		rect.Y = y1;									break;
				case Align.middle:	rect.Y = ( y1 + y2 - rect.Height ) / 2;	break;
				case Align.bottom:	rect.Y = y2 - rect.Height;					break;
				}
				arrRectList[i] = rect;
			}
		}
		#endregion
		
		#region 반올림
		/// <summary>
		/// 반올림
		/// </summary>
		/// <param name="val">double</param>
		/// <returns></returns>
		private int RoundToInteger(double val)
		{
			// Convert.ToInt32 rounds halves to the even number, so 2.5 becomes 2 and 3.5 becomes
			// 4.
			return Convert.ToInt32( val );
		}
		#endregion
		#endregion
	}
}
