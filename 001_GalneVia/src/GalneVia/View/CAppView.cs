/*
 * Creates one CMessage with the view and hands that same instance to every caller of
 * GetMessageClass.
 */
namespace GalneVia.View
{
	/// <summary>
	/// Summary description for CAppView.
	/// </summary>
	internal class CAppView
	{
		#region data members

		
		/// <summary>
		/// Set once in the constructor and never replaced.
		/// </summary>
		private CMessage			m_clsMessage;
		#endregion

		#region public member methods

		#endregion

		#region protected member methods


		#endregion

		#region public constructors

		public CAppView()
		{
			m_clsMessage = new CMessage();
		}
		public CMessage GetMessageClass()
		{	return m_clsMessage;}
		#endregion

		#region menu methods

		#endregion
	}
}
