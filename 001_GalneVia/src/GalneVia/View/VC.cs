namespace GalneVia.View
{
	/// <summary>
	/// 뷰 CONSTANT
	/// </summary>
	internal class VC
	{
		#region 상수들
		/// <summary>
		/// 툴바의 높이 (컨트롤에서 필요)
		/// </summary>
		public const int TOOLBAR_HEIGHT = 22;
		
		///	<summary>
		///	스크롤바의 폭 (컨트롤에서 필요) 
		///	</summary>
		public const int SCROLLBAR_WIDTH = 16;

		///	<summary>
		///	Ruler 의 폭 (컨트롤에서 필요) 
		///	</summary>
		public const int RULER_WIDTH = 16;

		///	<summary>
		///	앰비언트의 좌/우 폭 
		///	</summary>
		public const int AMBIENTMARGIN_HORZ = 40;

		///	<summary>
		///	앰비언트의 상/하 폭 
		///	</summary>
		public const int AMBIENTMARGIN_VERT = 40;

		///	<summary>
		///	마우스 이동 
		///	</summary>
		public const int MOUSE_MOVE = 1;

		///	<summary>
		///	마우스 down (컨트롤에서 필요) 
		///	</summary>
		public const int MOUSE_DOWN = 2;

		///	<summary>
		///	마우스 up (컨트롤에서 필요) 
		///	</summary>
		public const int MOUSE_UP = 3;

		///	<summary>
		///	마우스 whe (컨트롤에서 필요) 
		///	</summary>
		public const int MOUSE_WHEEL = 4;

		///	<summary>
		///	마우스 cl (컨트롤에서 필요) 
		///	</summary>
		public const int MOUSE_CLICK = 5;

		///	<summary>
		///	마우스 dou (컨트롤에서 필요) 
		///	</summary>
		public const int MOUSE_DOUBLECLICK = 6;

		///	<summary>
		///	엔티티의 중간 핸들 사이즈 (비율임)
		/// 실행 : 9) WinRun 참조.
		///	</summary>
		public const int HIT_HANDLE_SIZE = 5;

		///	<summary>
		///	화면의 해상도 
		///	</summary>
		public const int SCREEN_RESOLUTION = 96;

		#endregion
	}
}
