// Stand-in for the TwinCAT ADS client: the members that the editor's Beckhoff symbol browser calls.
// There is no ADS router on this machine: Connect keeps the target, Dispose lets it go, and loading
// the symbol table reports that the target is not reachable, as an AdsErrorException.
using System;

namespace TwinCAT.Ads
{
	public enum AdsErrorCode
	{
		NoError = 0,
		TargetNotReachable = 1
	}

	public class TcAdsClient : IDisposable
	{
		private string m_Ziel = "local";
		private int m_Port;

		public void Connect(int port)
		{
			m_Port = port;
		}

		public void Connect(string netId, int port)
		{
			m_Ziel = netId;
			m_Port = port;
		}

		public TcAdsSymbolInfoLoader CreateSymbolInfoLoader()
		{
			return new TcAdsSymbolInfoLoader(m_Ziel + ":" + m_Port);
		}

		public void Dispose()
		{
			m_Ziel = "local";
			m_Port = 0;
		}
	}

	public class TcAdsSymbolInfoLoader
	{
		private readonly string m_Ziel;

		internal TcAdsSymbolInfoLoader(string ziel)
		{
			m_Ziel = ziel;
		}

		public TcAdsSymbolInfo GetFirstSymbol(bool forceReload)
		{
			throw new AdsErrorException("ADS target " + m_Ziel + " not reachable (no ADS router on this machine).", AdsErrorCode.TargetNotReachable);
		}
	}

	public class TcAdsSymbolInfo
	{
		public string Name { get; set; }
		public string Comment { get; set; }
		public string Type { get; set; }
		public int Size { get; set; }
		public TcAdsSymbolInfo NextSymbol { get; set; }
	}

	public class AdsErrorException : Exception
	{
		public AdsErrorException(string message, AdsErrorCode errorCode) : base(message)
		{
			ErrorCode = errorCode;
		}

		public AdsErrorCode ErrorCode { get; }
	}
}
