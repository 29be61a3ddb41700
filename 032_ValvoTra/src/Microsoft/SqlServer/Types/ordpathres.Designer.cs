using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;
namespace Microsoft.SqlServer.Types
{
	[GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), DebuggerNonUserCode]
	internal class ordpathres
	{
		private static ResourceManager resourceMan;
		private static CultureInfo resourceCulture;
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static ResourceManager ResourceManager
		{
			get
			{
				if (object.ReferenceEquals(ordpathres.resourceMan, null))
				{
					ResourceManager resourceManager = new ResourceManager("Microsoft.SqlServer.Types.ordpathres", typeof(ordpathres).Assembly);
					ordpathres.resourceMan= resourceManager;
				}
				return ordpathres.resourceMan;
			}
		}
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static CultureInfo Culture
		{
			get
			{
				return ordpathres.resourceCulture;
			}
			set
			{
				ordpathres.resourceCulture = value;
			}
		}
		internal static string ArgumentNotSqlHierarchyId
		{
			get
			{
				return ordpathres.ResourceManager.GetString("ArgumentNotSqlHierarchyId", ordpathres.resourceCulture);
			}
		}
		internal static string BadOrdpath
		{
			get
			{
				return ordpathres.ResourceManager.GetString("BadOrdpath", ordpathres.resourceCulture);
			}
		}
		internal static string BadOrdpathString
		{
			get
			{
				return ordpathres.ResourceManager.GetString("BadOrdpathString", ordpathres.resourceCulture);
			}
		}
		internal static string ChildOrder
		{
			get
			{
				return ordpathres.ResourceManager.GetString("ChildOrder", ordpathres.resourceCulture);
			}
		}
		internal static string NegativeInput
		{
			get
			{
				return ordpathres.ResourceManager.GetString("NegativeInput", ordpathres.resourceCulture);
			}
		}
		internal static string NonNullInput
		{
			get
			{
				return ordpathres.ResourceManager.GetString("NonNullInput", ordpathres.resourceCulture);
			}
		}
		internal static string NotAChild
		{
			get
			{
				return ordpathres.ResourceManager.GetString("NotAChild", ordpathres.resourceCulture);
			}
		}
		internal static string NullInput
		{
			get
			{
				return ordpathres.ResourceManager.GetString("NullInput", ordpathres.resourceCulture);
			}
		}
		internal static string NullRefInput
		{
			get
			{
				return ordpathres.ResourceManager.GetString("NullRefInput", ordpathres.resourceCulture);
			}
		}
		internal static string OrdpathTooLong
		{
			get
			{
				return ordpathres.ResourceManager.GetString("OrdpathTooLong", ordpathres.resourceCulture);
			}
		}
		internal static string ReparentArgs
		{
			get
			{
				return ordpathres.ResourceManager.GetString("ReparentArgs", ordpathres.resourceCulture);
			}
		}
		internal static string ResultTooLong
		{
			get
			{
				return ordpathres.ResourceManager.GetString("ResultTooLong", ordpathres.resourceCulture);
			}
		}
		internal ordpathres()
		{
		}
	}
}
