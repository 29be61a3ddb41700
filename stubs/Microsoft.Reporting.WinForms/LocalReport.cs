// Stand-in for ReportViewer's LocalReport: the members that the editor's report browser calls.
// GetParameters reads the report parameters from the RDLC file named by ReportPath.
using System;
using System.Collections.Generic;
using System.Xml;

namespace Microsoft.Reporting.WinForms
{
	// The data types an RDLC report parameter can have.
	public enum ParameterDataType
	{
		Boolean,
		DateTime,
		Integer,
		Float,
		String
	}

	public class LocalReport
	{
		public string ReportPath { get; set; }
		public bool EnableExternalImages { get; set; }

		public ReportParameterInfoCollection GetParameters()
		{
			ReportParameterInfoCollection liste = new ReportParameterInfoCollection();
			XmlDocument doc = new XmlDocument();
			doc.Load(ReportPath);
			foreach (XmlNode n in doc.GetElementsByTagName("ReportParameter"))
			{
				ParameterDataType typ = ParameterDataType.String;
				foreach (XmlNode c in n.ChildNodes)
					if (c.LocalName == "DataType")
						Enum.TryParse(c.InnerText.Trim(), out typ);
				liste.Add(new ReportParameterInfo(n.Attributes["Name"]?.Value, typ));
			}
			return liste;
		}
	}

	public class ReportParameterInfo
	{
		internal ReportParameterInfo(string name, ParameterDataType dataType)
		{
			Name = name;
			DataType = dataType;
		}

		public string Name { get; }
		public ParameterDataType DataType { get; }
	}

	public class ReportParameterInfoCollection : List<ReportParameterInfo>
	{
	}
}
