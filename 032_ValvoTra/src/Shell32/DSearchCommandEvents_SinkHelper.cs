/*
 * Implements the DSearchCommandEvents interface as an event sink. Each interface method calls the
 * matching public delegate field if one is assigned, and otherwise does nothing. The class only
 * stores the delegates and m_dwCookie, so whoever creates it must assign them.
 */
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace Shell32
{
/// <summary>
/// ClassInterfaceType.None exposes only the implemented DSearchCommandEvents interface to COM, with
/// no generated class interface. FHidden marks the type as hidden in the type library.
/// </summary>
[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
public sealed class DSearchCommandEvents_SinkHelper : DSearchCommandEvents
{
	public DSearchCommandEvents_SearchStartEventHandler m_SearchStartDelegate;
	public DSearchCommandEvents_SearchCompleteEventHandler m_SearchCompleteDelegate;
	public DSearchCommandEvents_SearchAbortEventHandler m_SearchAbortDelegate;
	public DSearchCommandEvents_RecordsetUpdateEventHandler m_RecordsetUpdateDelegate;
	public DSearchCommandEvents_ProgressTextChangedEventHandler m_ProgressTextChangedDelegate;
	public DSearchCommandEvents_SearchErrorEventHandler m_SearchErrorDelegate;
	public DSearchCommandEvents_SearchRestoredEventHandler m_SearchRestoredDelegate;
	/// <summary>
	/// Set to zero here; nothing in this class reads or changes it afterward.
	/// </summary>
	public int m_dwCookie;
	
	public void SearchStart()
	{
		// The null check turns an event with no assigned handler into a no-op instead of a
		// NullReferenceException.
		if (m_SearchStartDelegate != null)
		{
			m_SearchStartDelegate();
		}
	}

	public void SearchComplete()
	{
		if (m_SearchCompleteDelegate != null)
		{
			m_SearchCompleteDelegate();
		}
	}

	public void SearchAbort()
	{
		if (m_SearchAbortDelegate != null)
		{
			m_SearchAbortDelegate();
		}
	}

	public void RecordsetUpdate()
	{
		if (m_RecordsetUpdateDelegate != null)
		{
			m_RecordsetUpdateDelegate();
		}
	}

	public void ProgressTextChanged()
	{
		if (m_ProgressTextChangedDelegate != null)
		{
			m_ProgressTextChangedDelegate();
		}
	}

	public void SearchError()
	{
		if (m_SearchErrorDelegate != null)
		{
			m_SearchErrorDelegate();
		}
	}

	public void SearchRestored()
	{
		if (m_SearchRestoredDelegate != null)
		{
			m_SearchRestoredDelegate();
		}
	}

	/// <summary>
	/// Internal, so only code in this assembly can create a sink. All delegates start null, so
	/// every event is ignored until a handler is assigned.
	/// </summary>
	internal DSearchCommandEvents_SinkHelper()
	{
		m_dwCookie = 0;
		m_SearchStartDelegate = null;
		m_SearchCompleteDelegate = null;
		m_SearchAbortDelegate = null;
		m_RecordsetUpdateDelegate = null;
		m_ProgressTextChangedDelegate = null;
		m_SearchErrorDelegate = null;
		m_SearchRestoredDelegate = null;
	}

};
}
