using System.Windows.Forms;
using System.Drawing;

namespace GalneVia.Form
{
	/// <summary>
	/// Draw 엔터티들을 실제 그리고, 선택하고, 고치는 User Control
	/// </summary>
	internal class Canvas : UserControl
	{
		#region private 변수들
		/// <summary>
		/// UserControl
		/// </summary>
		private System.ComponentModel.Container components = null;

		///	<summary>
		///	비트맵 객체들 
		///	</summary>
		private Bitmap m_bitmap;

		///	<summary>
		///	Tracker 객체들 
		///	</summary>
		private View.CRectTracker m_tracker;

		///	<summary>
		///	메시지 클래스 
		///	</summary>
		private View.CMessage m_clsMessage;
		#endregion

		#region 캔버스 맴버 속성
		///	<summary>
		///	Tracker 객체들 
		///	</summary>
		public View.CRectTracker RectTracker
		{
			get { return m_tracker; }
			set { m_tracker = value; }
		}

		///	<summary>
		///	메시지 클래스 
		///	</summary>
		public View.CMessage MessageClass
		{
			get { return m_clsMessage; }
			set { m_clsMessage = value; }
		}

		///	<summary>
		///	비트맵 속성 
		///	</summary>
		public Bitmap Bitmap
		{
			get { return m_bitmap; }
			set { SetBitmap(value); }
		}
		#endregion

		#region 캔버스 맴버 함수
		///	<summary>
		///	그림 출력 오버라이드 
		///	</summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			// 그림 출력
			DrawPage(e.Graphics);

			// 트랙커 출력
			m_tracker.Draw(e.Graphics);
			
		}

		///	<summary>
		///	리셋 처리 
		///	</summary>
		public void Reset()
		{
			m_tracker.Reset();
		}
        #endregion

		#region 비트맵 속성 설정
		///	<summary>
		///	비트맵 속성 설정 
		///	</summary>
		/// <param name="bitmap">Shape 이미지값 Bitmap</param>
		public void SetBitmap(Bitmap bitmap)
		{
			m_bitmap = bitmap;
			// The tracker keeps its own reference to the bitmap and uses it to erase rubber bands.
			m_tracker.SetBackgroundBitmap( m_bitmap );
		}
		#endregion

		#region 비트맵 그림 처리
		///	<summary>
		///	비트맵 그림 처리 
		///	</summary>
		/// <param name="g">Graphics1</param>
		public void DrawPage( Graphics g )
		{
			// 그림 출력
			if( m_bitmap != null )
			{
				// This is drawn before the tracker in OnPaint, so the frames and handles appear on
				// top. The tracker must be assigned before the first paint, or OnPaint fails.
				g.DrawImage( m_bitmap, 0, 0 );
			}
		}
		#endregion

		#region 생성자	
		/// <summary>
		/// 생성자
		/// </summary>
		public Canvas()
		{
			InitializeComponent();
			m_bitmap = null;
		}
		#endregion
		
		#region C# 컨트롤 정리
		/// <summary>
		/// 해당되는 Form 이나 UserControl 이 종료되면, container 의 dispose 가 적용됨
		/// </summary>
		/// <param name="disposing">bool</param>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

        #region Dterminate  System
        /// <summary>
		/// 컴포넌트 InitializeComponent 메서드
		/// </summary>
		private void InitializeComponent()
		{
            this.Name = "Canvas";
            this.Load += new System.EventHandler(this.Canvas_Load);
		}
		#endregion

		#region Canvas_Load Canvas_Load 메서드
		/// <summary>
		/// Canvas_Load Canvas_Load 메서드
		/// </summary>
		/// <param name="sender">sender</param>
		/// <param name="e">e</param>
		private void Canvas_Load(object sender, System.EventArgs e)
		{
        }
		#endregion
	}
}
