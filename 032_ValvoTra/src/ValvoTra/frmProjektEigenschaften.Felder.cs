namespace ValvoTra
{
	// Was seit dem Öffnen geändert wurde, und das Zielgerät aus ProjektInfo.xml.
	public partial class frmProjektEigenschaften
	{
		private VTP _vtp;
		private bool _targetDeviceChanged;
		private bool _calrozoVersionChanged;
		private bool _resolutionChanged;
		private bool _resolutionChangedByTargetDevice;
		private bool _fieldStyleChanged;
		private bool _calrozoSettingsChanged;
	}
}
