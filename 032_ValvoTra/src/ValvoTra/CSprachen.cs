/*
 * Loads translated interface texts for one selected language from a UTF-16 text file into a lookup
 * table, and resolves text ids against that table. Sprache must be set before ReLoad_Sprache runs,
 * because only lines tagged with that language's number are kept. GetString then translates ids
 * that start with '*' and passes any other text through unchanged.
 */
using System;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{
	public class CSprachen
	{
		private Lang pr_Sprache;
		/// <summary>
		/// Maps lower-cased keys to translated strings. It is never cleared here, so entries from
		/// earlier loads stay in it.
		/// </summary>
		private System.Collections.Hashtable pr_Sprache_Hash;

        public CSprachen()
        {
            pr_Sprache_Hash = new System.Collections.Hashtable();
        }
		public Lang Sprache
		{
			get
			{
				return pr_Sprache;
			}
			set
			{
				pr_Sprache = value;
			}
		}

		/// <summary>
		/// Parses lines of the form key#n=value; "Yes#1 = Ja" is stored as "yes" -&gt; "Ja" when
		/// Sprache is 1. Returns false when the file is missing or when a line throws, for example
		/// on a non-numeric language number; entries added before that line stay in the table.
		/// </summary>
		public bool ReLoad_Sprache(string Filename)
		{
			string tmpRow = "";
			System.IO.StreamReader FileStream = null;

			try
			{
				if(System.IO.File.Exists(Filename) == false)
					return false;

				FileStream = new System.IO.StreamReader(Filename, System.Text.Encoding.Unicode);
				while(FileStream.EndOfStream == false)
				{
					tmpRow = FileStream.ReadLine().Trim();
					// Lines of two characters or fewer are skipped, and so are lines starting with
					// //.
					if(tmpRow.Length > 2)
					{
						if(System.String.CompareOrdinal(tmpRow.Substring(0, 2), "//") != 0)
						{
							int ikey = tmpRow.IndexOf("=");
							if(ikey > 0)
							{
								string theKey = tmpRow.Substring(0, ikey).Trim();
								// This is the length of everything after the first '='. For
								// "ok#1=Fine" (length 9, '=' at 4) it is 4, which gives "Fine";
								// any later '=' signs stay in the value.
								int iStart = tmpRow.Length - ikey - 1;
								string theValue = tmpRow.Substring(ikey + 1, iStart).Trim();
								ikey = theKey.IndexOf("#");
								if(ikey > 0)
								{
									iStart = theKey.Length - ikey - 1;
									int sprache = Convert.ToInt32(theKey.Substring(ikey + 1, iStart).Trim());
									theKey = tmpRow.Substring(0, ikey).Trim();

									if(sprache == (int) pr_Sprache)
									{
										// A repeated key is reported and the first value is kept.
										// Keys are lower-cased, so "Yes" and "YES" collide.
										if(pr_Sprache_Hash.ContainsKey(theKey.ToLower()))
										{
											Interaction.MsgBox("The Language-Entry '" + theKey + "' is defined twice !", MsgBoxStyle.OkOnly, null);
										}
										else
										{
											try
											{
												pr_Sprache_Hash.Add(theKey.ToLower(), theValue);
											}
											catch(Exception tmpException)
											{
												ProjectData.SetProjectError(tmpException);
                                                Exception myException = tmpException;
												ProjectData.ClearProjectError();
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
				FileStream.Close();
				FileStream = null;
				return true;

			}
			catch(Exception tmpException2)
			{
				ProjectData.SetProjectError(tmpException2);
				Exception myException2 = tmpException2;
				Interaction.MsgBox("Error Loading Languages....\r\n" + tmpRow + "\r\n" + myException2.ToString(), MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
				return false;
			}
			finally
			{
				if(FileStream != null)
					FileStream.Close();
			}
		}

		/// <summary>
		/// Only ids starting with '*' are translated: "*Yes" is looked up as "yes", and a missing
		/// key yields "ERR: 'Yes'". Any other id, including "-", comes back unchanged, and null or
		/// blank input gives "".
		/// </summary>
		public string GetString(string Id)
		{
			try
			{
				if(string.IsNullOrEmpty(Id))
					return "";
				if(Id.Length == 0)
					return "";
				if(System.String.CompareOrdinal(Id, "-") == 0)
					return Id;
				if(System.String.CompareOrdinal(Id.Trim(), "") == 0)
					return "";
				if(System.String.CompareOrdinal(Id.Substring(0, 1), "*") == 0)
				{
					Id = Id.Substring(1, Id.Length - 1);
				}
				else
				{
					return Id;
				}

				if(pr_Sprache_Hash.ContainsKey(Id.ToLower()))
				{
					return Conversions.ToString(pr_Sprache_Hash[Id.ToLower()]);
				}

				return "ERR: '" + Id + "'";
			}
			catch(Exception tmpException)
			{
				ProjectData.SetProjectError(tmpException);
				Exception myException = tmpException;
				
				ProjectData.ClearProjectError();
				return "Error getting Language-ID for " + Id;
			}
		}
	}
}
