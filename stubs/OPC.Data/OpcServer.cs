// Stand-in for the OPC.Data OPC DA client: the server and group objects that the editor's OPC
// item browser uses. OPC DA runs over DCOM, which this machine does not have, so Connect finds
// no server and fails as the library does when the ProgID is not registered; the browse calls
// need a connected server.
using System;
using System.Collections;
using OPC.Data.Interface;

namespace OPC.Data
{
	public class OpcServer
	{
		private bool m_Verbunden;

		public void Connect(string progID)
		{
			throw new System.Runtime.InteropServices.COMException("OPC server '" + progID + "' is not registered (no DCOM on this machine).");
		}

		public void Disconnect()
		{
			m_Verbunden = false;
		}

		private void Pruefen()
		{
			if (!m_Verbunden) throw new InvalidOperationException("OPC server not connected.");
		}

		public OpcGroup AddGroup(string name, bool active, int updateRate)
		{
			Pruefen();
			return new OpcGroup();
		}

		public OPCNAMESPACETYPE QueryOrganization()
		{
			Pruefen();
			return OPCNAMESPACETYPE.OPC_NS_FLAT;
		}

		public void ChangeBrowsePosition(OPCBROWSEDIRECTION direction, string name)
		{
			Pruefen();
		}

		public void Browse(OPCBROWSETYPE typ, out ArrayList liste)
		{
			Pruefen();
			liste = null;
		}

		public string GetItemID(string itemDataID)
		{
			Pruefen();
			return itemDataID;
		}

		public void QueryAvailableProperties(string itemID, out OPCProperty[] properties)
		{
			Pruefen();
			properties = null;
		}

		public void GetItemProperties(string itemID, int[] propertyIDs, out OPCPropertyData[] values)
		{
			Pruefen();
			values = null;
		}
	}

	public class OpcGroup
	{
		public void Remove(bool force)
		{
		}
	}

	public class OPCProperty
	{
		public int PropertyID;
		public string Description;
		public short DataType;
	}

	public class OPCPropertyData
	{
		public int PropertyID;
		public int Error;
		public object Data;
	}
}

namespace OPC.Data.Interface
{
	public enum OPCBROWSEDIRECTION { OPC_BROWSE_UP = 1, OPC_BROWSE_DOWN = 2, OPC_BROWSE_TO = 3 }
	public enum OPCBROWSETYPE { OPC_BRANCH = 1, OPC_LEAF = 2, OPC_FLAT = 3 }
	public enum OPCNAMESPACETYPE { OPC_NS_HIERARCHIAL = 1, OPC_NS_FLAT = 2 }
}
