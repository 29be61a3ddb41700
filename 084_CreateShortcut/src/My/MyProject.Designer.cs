namespace CreateShortcut.My
{
	// The My module that the VB compiler writes for a project; here only the User member that Module1 calls.
	[global::Microsoft.VisualBasic.HideModuleName()]
	internal static class MyProject
	{
		private static readonly global::Microsoft.VisualBasic.ApplicationServices.User m_User = new global::Microsoft.VisualBasic.ApplicationServices.User();

		internal static global::Microsoft.VisualBasic.ApplicationServices.User User
		{
			get
			{
				return m_User;
			}
		}
	}
}
