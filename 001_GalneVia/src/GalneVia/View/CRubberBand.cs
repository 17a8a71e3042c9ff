using System;
using System.Drawing;
using System.Windows.Forms;

namespace GalneVia.View
{
	/// <summary>
	/// 고무틀(Rubber Band) 클래스
	/// </summary>
	internal class CRubberBand
	{
		#region 폼의 컨트롤 성격의 객체
		/// <summary>
		/// 폼의 컨트롤 성격의 객체
		/// </summary>
		private UserControl m_control;				
		#endregion
		
		#region 그려지는 고무틀의 영역
		/// <summary>
		/// 그려지는 고무틀의 영역
		/// </summary>
		private Rectangle m_rcRubberBand = Rectangle.Empty;	
		#endregion

		#region 고무틀 클래스 생성시의 컨트롤 core
		/// <summary>
		/// 고무틀 클래스 생성시의 컨트롤 core
		/// </summary>
		/// <param name="control">컨트롤 코어</param>
		public CRubberBand(Object control)
		{
			m_control = (UserControl)control;	// 폼의 컨트롤 성격의 객체
		}
		#endregion
		
		#region 고무틀 클래스의 소멸자
		/// <summary>
		/// 고무틀 클래스의 소멸자
		/// </summary>
		public void Dispose()
		{
            m_control = null;
		}
		#endregion
		
		#region 사각형 입력시 섬네일 좌표게 대한 출력 좌표계로의 변환
		/// <summary>
		/// 사각형 입력시 섬네일 좌표게 대한 출력 좌표계로의 변환
		/// </summary>
		/// <param name="rect">Rectangle</param>
		/// <returns></returns>
		private Rectangle ToScreenRectangle(Rectangle rect)
		{
			int x1 = rect.Left;
			int y1 = rect.Top;
			int x2 = rect.Right;
			int y2 = rect.Bottom;

			// Both corners are mapped because DrawReversibleFrame works in screen coordinates, not
			// client coordinates.
			Point pt = m_control.PointToScreen(new Point(x1, y1));
			Point pt2 = m_control.PointToScreen(new Point(x2, y2));

			// The +1 makes the screen frame one pixel wider and taller than the client rectangle.
			// For example, a 10x10 rectangle becomes 11x11.
			int w = pt2.X - pt.X + 1;
			int h = pt2.Y - pt.Y + 1;
		
			return new Rectangle(pt.X, pt.Y, w, h);
		}
		#endregion
		
		#region 고무틀을 지움
		/// <summary>
		/// 고무틀을 지움
		/// </summary>
		public void ClearRubberBand()
		{
			if (m_rcRubberBand != Rectangle.Empty)
			{
				// Drawing the same reversible frame again inverts the pixels back, which erases
				// it. This only works if nothing has repainted that area in between.
				ControlPaint.DrawReversibleFrame(m_rcRubberBand, SystemColors.Control, FrameStyle.Dashed);
			}
			m_rcRubberBand = Rectangle.Empty;
		}
		#endregion
		
		#region 지정한 사각형 영역에 고무틀을 그림
		/// <summary>
		/// 지정한 사각형 영역에 고무틀을 그림
		/// </summary>
		/// <param name="rect">Rectangle</param>
		public void DrawReversibleRubberBand(Rectangle rect)
		{
			// The previous frame is erased first, so at most one frame per instance is on screen.
			ClearRubberBand();
			Rectangle rectScreen = ToScreenRectangle(rect);
			ControlPaint.DrawReversibleFrame(rectScreen, SystemColors.Control, FrameStyle.Dashed);
			m_rcRubberBand = rectScreen;
		}
		#endregion
	}
}
