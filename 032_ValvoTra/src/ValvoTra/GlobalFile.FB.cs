using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;

namespace ValvoTra
{
	internal static partial class GlobalFile
	{
		/// <summary>
		/// Der FB-Ordner des Editors: FB neben dem Programm, sonst der der Laufzeit, die der Build
		/// auslegt (out/CALROZO/FB neben dem Editor im Repository).
		/// </summary>
		public static string FBOrdner()
		{
			string fb = Path.Combine(AppPath, "FB");
			if (Directory.Exists(fb)) return fb;
			return Path.GetFullPath(Path.Combine(AppPath, "..", "..", "..", "..", "out", "CALROZO", "FB"));
		}

		/// <summary>
		/// Füllt fb_Types_List mit je einem structFB für jeden Baustein (*.FB) des FB-Ordners: Dateiname,
		/// Beschreibung, Kategorie (Eingangsbeschreibung -1), Pflicht-Trigger und die Parameter, wie
		/// der Baustein (cFB, IFB) sie in der Sprache des Editors nennt.
		/// </summary>
		public static void Load_FB_Types()
		{
			fb_Types_List.Clear();
			string ordner = FBOrdner();
			if (!Directory.Exists(ordner)) return;
			foreach (string datei in Directory.GetFiles(ordner, "*.FB").OrderBy(d => Path.GetFileName(d)))
			{
				try
				{
					Type t = Assembly.LoadFrom(datei).GetTypes().FirstOrDefault(x => x.IsPublic && !x.IsAbstract && x.FullName.EndsWith("cFB"));
					if (t == null) continue;
					FB_Interfaces.Lannetec.IFB ifb = (FB_Interfaces.Lannetec.IFB)Activator.CreateInstance(t);
					try { ifb.FB_LanguageID = (int)Language.Sprache; } catch (Exception) { }
					structFB fb = new structFB();
					fb.Filename = Path.GetFileName(datei);
					fb.Name = Path.GetFileNameWithoutExtension(datei);
					fb.Description = ifb.FB_Description;
					try { fb.Kategorie = ifb.get_IN_Parameter_Description(-1); } catch (Exception) { }
					fb.Trigger_MUST = ifb.FB_ConditionMust;
					fb.Trigger_Bedingung = string.Empty;
					fb.Vendor = ifb.FB_Vendor;
					fb.Copyright = ifb.FB_Copyright;
					fb.Version = ifb.FB_Version;
					fb.DateCreated = ifb.FB_DateCreated;
					fb.IsLicenced = ifb.FB_IsLicensed;
					fb.In_ParameterLength = ifb.IN_Parameter_Length;
					fb.In_Parameter = new PV_Struct[fb.In_ParameterLength];
					fb.In_Parameter_Type = new string[fb.In_ParameterLength];
					fb.In_Parameter_Optional = new int[fb.In_ParameterLength];
					fb.In_Parameter_Description = new string[fb.In_ParameterLength];
					for (int i = 0; i < fb.In_ParameterLength; i++)
					{
						fb.In_Parameter_Type[i] = ifb[i];
						fb.In_Parameter_Optional[i] = ifb.get_IN_Parameter_Optional(i);
						fb.In_Parameter_Description[i] = ifb.get_IN_Parameter_Description(i);
					}
					fb.Out_ParameterLength = ifb.Out_Parameter_Length;
					fb.Out_Parameter = new PV_Struct[fb.Out_ParameterLength];
					fb.Out_Parameter_Type = new string[fb.Out_ParameterLength];
					fb.Out_Parameter_Optional = new int[fb.Out_ParameterLength];
					fb.Out_Parameter_Description = new string[fb.Out_ParameterLength];
					for (int i = 0; i < fb.Out_ParameterLength; i++)
					{
						fb.Out_Parameter_Type[i] = ifb.get_Out_Parameter_Type(i);
						fb.Out_Parameter_Optional[i] = ifb.get_OUT_Parameter_Optional(i);
						fb.Out_Parameter_Description[i] = ifb.get_Out_Parameter_Description(i);
					}
					fb_Types_List.Add(fb);
				}
				catch (Exception ex)
				{
					WriteToErrorLog(datei + ": " + ex.ToString());
				}
			}
		}

		/// <summary>
		/// Die Bausteine des Projekts in GLB_FB_LIST: aus DotNet\FB.XML, wie der FB-Manager sie
		/// speichert, sonst aus FB.XML im Projektordner, wie die Laufzeit sie liest; gelesen wie beim
		/// Import (frm_FB_Import).
		/// </summary>
		public static void Load_FB_XML_from_Project(Projekt_Type p)
		{
			string datei = Path.Combine(p.Path, "DotNet", "FB.XML");
			if (!File.Exists(datei)) datei = Path.Combine(p.Path, "FB.XML");
			using (frm_FB_Import import = new frm_FB_Import())
			{
				import.Load_FB_XML_from_Project(datei);
				GLB_FB_LIST = new ArrayList(import.tFB_LIST.Values);
			}
		}
	}
}
