/*
 * Collects the symbol images a field displays and copies them into the project's symbol folder,
 * builds window regions that round a field's corners, and keeps a field's position and size in
 * bounds. GetSymbolsFromCALLAROLibrary reads symbol numbers from the concrete field subtype into a
 * 100×100 usage grid, then fetches each used symbol that has no PNG yet from the VisSymbo folder
 * under GlobalFile.AppPath. SetRegion picks RoundedRegionPre or DeleteRegion and keeps the
 * resulting region handle in _region. RoundedRegionPre either applies precomputed RegionPoints or
 * hands larger radii to RoundedRegion. The constructor hooks the location and size handlers, which
 * clamp values and raise the project change flag.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
namespace ValvoTra
{
	public abstract partial class Feld : PictureBox
	{
		/// <summary>
		/// Each slot holds a symbol number encoded as group*100+symbol, and a negative value means
		/// the slot is empty. A number of 10000 or more gives a group outside the grid. The
		/// resulting exception reaches the outer catch, which logs it and skips every copy.
		/// </summary>
		public void GetSymbolsFromCALLAROLibrary()
		{
			string sourcePath = null;
			string targetPath = null;
			int[,] usage = null;
			checked
			{
				try
				{
					usage = new int[100, 100];
					// The type code picks the subtype, and the case casts this to that subtype.
					// Codes without a case leave the grid empty, so nothing is copied.
					switch (this.numericValue() - 1)
					{
					case 0:
					{
						Feld_Schalter feld_Schalter = (Feld_Schalter)this;
						// Symbols are counted only when AnzeigeAls is nonzero. Switch-like
						// subtypes have eight slots (0–7); most others have two.
						if (feld_Schalter.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 7; index++)
							{
								if (feld_Schalter[index] >= 0)
								{
									// Example: slot value 1207 gives group 12 and symbol 1207 −
									// 1200 = 7, so usage[12, 7] is incremented.
									int group = feld_Schalter[index] / 100;
									int symbol = feld_Schalter[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 1:
					{
						Feld_BitSchalter feld_BitSchalter = (Feld_BitSchalter)this;
						if (feld_BitSchalter.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 7; index++)
							{
								if (feld_BitSchalter[index] >= 0)
								{
									int group = feld_BitSchalter[index] / 100;
									int symbol = feld_BitSchalter[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 5:
					{
						Feld_Menü feld_Menü = (Feld_Menü)this;
						if (feld_Menü.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_Menü[index] >= 0)
								{
									int group = feld_Menü[index] / 100;
									int symbol = feld_Menü[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 6:
					{
						Feld_Aufruf feld_Aufruf = (Feld_Aufruf)this;
						if (feld_Aufruf.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_Aufruf[index] >= 0)
								{
									int group = feld_Aufruf[index] / 100;
									int symbol = feld_Aufruf[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 7:
					{
						Feld_ApplikationEnde feld_ApplikationEnde = (Feld_ApplikationEnde)this;
						if (feld_ApplikationEnde.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_ApplikationEnde[index] >= 0)
								{
									int group = feld_ApplikationEnde[index] / 100;
									int symbol = feld_ApplikationEnde[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 8:
					{
						Feld_TextReport feld_TextReport = (Feld_TextReport)this;
						if (feld_TextReport.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_TextReport[index] >= 0)
								{
									int group = feld_TextReport[index] / 100;
									int symbol = feld_TextReport[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 9:
					{
						Feld_RezeptSpeichern feld_RezeptSpeichern = (Feld_RezeptSpeichern)this;
						if (feld_RezeptSpeichern.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_RezeptSpeichern[index] >= 0)
								{
									int group = feld_RezeptSpeichern[index] / 100;
									int symbol = feld_RezeptSpeichern[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 10:
					{
						Feld_RezeptLaden feld_RezeptLaden = (Feld_RezeptLaden)this;
						if (feld_RezeptLaden.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_RezeptLaden[index] >= 0)
								{
									int group = feld_RezeptLaden[index] / 100;
									int symbol = feld_RezeptLaden[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 11:
					{
						Feld_RezeptLöschen feld_RezeptLöschen = (Feld_RezeptLöschen)this;
						if (feld_RezeptLöschen.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_RezeptLöschen[index] >= 0)
								{
									int group = feld_RezeptLöschen[index] / 100;
									int symbol = feld_RezeptLöschen[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 18:
					{
						Feld_Taster feld_Taster = (Feld_Taster)this;
						if (feld_Taster.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 7; index++)
							{
								if (feld_Taster[index] >= 0)
								{
									int group = feld_Taster[index] / 100;
									int symbol = feld_Taster[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 20:
					{
						Feld_LinienDiagramm feld_LinienDiagramm = (Feld_LinienDiagramm)this;
						// Only slot 0 is counted here, and AnzeigeAls is not checked.
						if (feld_LinienDiagramm[0] >= 0)
						{
							int group = feld_LinienDiagramm[0] / 100;
							int symbol = feld_LinienDiagramm[0] - group * 100;
							usage[group, symbol]++;
						}
						break;
					}
					case 21:
					{
						Feld_SymbolAnimation feld_SymbolAnimation = (Feld_SymbolAnimation)this;
						// All eight slots are counted whatever AnzeigeAls is.
						for (int index = 0; index <= 7; index++)
						{
							if (feld_SymbolAnimation[index] >= 0)
							{
								int group = feld_SymbolAnimation[index] / 100;
								int symbol = feld_SymbolAnimation[index] - group * 100;
								usage[group, symbol]++;
							}
						}
						break;
					}
					case 23:
					{
						Feld_Tastentransfer feld_Tastentransfer = (Feld_Tastentransfer)this;
						if (feld_Tastentransfer.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_Tastentransfer[index] >= 0)
								{
									int group = feld_Tastentransfer[index] / 100;
									int symbol = feld_Tastentransfer[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 24:
					{
						Feld_DBReport feld_DBReport = (Feld_DBReport)this;
						if (feld_DBReport.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_DBReport[index] >= 0)
								{
									int group = feld_DBReport[index] / 100;
									int symbol = feld_DBReport[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 26:
					{
						Feld_KreisZeiger feld_KreisZeiger = (Feld_KreisZeiger)this;
						if (feld_KreisZeiger[0] >= 0)
						{
							int group = feld_KreisZeiger[0] / 100;
							int symbol = feld_KreisZeiger[0] - group * 100;
							usage[group, symbol]++;
						}
						break;
					}
					case 27:
					{
						Feld_MeldeStatistik feld_MeldeStatistik = (Feld_MeldeStatistik)this;
						if (feld_MeldeStatistik.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (feld_MeldeStatistik[index] >= 0)
								{
									int group = feld_MeldeStatistik[index] / 100;
									int symbol = feld_MeldeStatistik[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 30:
					{
						Feld_MenüSchalter feld_MenüSchalter = (Feld_MenüSchalter)this;
						if (feld_MenüSchalter.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 7; index++)
							{
								if (feld_MenüSchalter[index] >= 0)
								{
									int group = feld_MenüSchalter[index] / 100;
									int symbol = feld_MenüSchalter[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 34:
					{
						Skala skala = (Skala)this;
						// Two slots are counted, with no AnzeigeAls check.
						for (int index = 0; index <= 1; index++)
						{
							if (skala[index] >= 0)
							{
								int group = skala[index] / 100;
								int symbol = skala[index] - group * 100;
								usage[group, symbol]++;
							}
						}
						break;
					}
					case 35:
					{
						DBDataProvider dBDataProvider = (DBDataProvider)this;
						if (dBDataProvider.AnzeigeAls != 0)
						{
							for (int index = 0; index <= 1; index++)
							{
								if (dBDataProvider[index] >= 0)
								{
									int group = dBDataProvider[index] / 100;
									int symbol = dBDataProvider[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					case 36:
					{
						Systemfeld systemfeld = (Systemfeld)this;
						// Four slots are counted. They are also counted in Meldeliste mode even
						// when AnzeigeAls is zero.
						if (systemfeld.AnzeigeAls != 0 || systemfeld.SysFeldMode == Systemfeld_Modus.Meldeliste)
						{
							for (int index = 0; index <= 3; index++)
							{
								if (systemfeld[index] >= 0)
								{
									int group = systemfeld[index] / 100;
									int symbol = systemfeld[index] - group * 100;
									usage[group, symbol]++;
								}
							}
						}
						break;
					}
					}
					// The counts act only as a used/unused flag, so a symbol used in several slots
					// is fetched once.
					for (int group = 0; group <= 99; group++)
					{
						for (int symbol = 0; symbol <= 99; symbol++)
						{
							if (usage[group, symbol] > 0)
							{
								// Both numbers are zero-padded to two digits. Group 3, symbol 5
								// gives SymbolPath\03\05.png.
								targetPath = Path.Combine(GlobalFile.SymbolPath, Strings.Format(group, "00") + "\\" + Strings.Format(symbol, "00") + ".png");
								// An existing target is never overwritten, so repeated calls only
								// fill gaps.
								if (!File.Exists(targetPath))
								{
									// This path has no extension; the branches below try each
									// supported extension in turn.
									sourcePath = Path.Combine(GlobalFile.AppPath, "VisSymbo\\" + Strings.Format(group, "00") + "\\" + Strings.Format(symbol, "00"));
									if (!Directory.Exists(Path.Combine(GlobalFile.SymbolPath, Strings.Format(group, "00"))))
									{
										try
										{
											// A failure here is swallowed without logging. The
											// copy below then fails and is logged by the inner
											// catch.
											Directory.CreateDirectory(Path.Combine(GlobalFile.SymbolPath, Strings.Format(group, "00")));
										}
										catch (Exception projectError)
										{
											ProjectData.SetProjectError(projectError);
											ProjectData.ClearProjectError();
										}
									}
									if (Directory.Exists(Path.Combine(GlobalFile.AppPath, "VisSymbo\\" + Strings.Format(group, "00"))))
									{
										try
										{
											// The order of preference is .wmf, then .bmp (both
											// converted to the PNG target), then a plain copy of
											// .png. If none exists, nothing happens and nothing is
											// logged.
											if (File.Exists(sourcePath + ".wmf"))
											{
												frmSymbolManager.convertImage(sourcePath + ".wmf", targetPath);
											}
											else if (File.Exists(sourcePath + ".bmp"))
											{
												frmSymbolManager.convertImage(sourcePath + ".bmp", targetPath);
											}
											else if (File.Exists(sourcePath + ".png"))
											{
												File.Copy(sourcePath + ".png", targetPath);
											}
										}
										catch (Exception projectError)
										{
											// Errors are logged per symbol and the grid scan
											// continues with the next entry.
											ProjectData.SetProjectError(projectError);
											Exception ex = projectError;
											GlobalFile.WriteToErrorLog(ex.ToString());
											ProjectData.ClearProjectError();
										}
									}
								}
							}
						}
					}
				}
				catch (Exception projectError2)
				{
					// Errors outside the per-symbol block are logged and end the whole pass.
					ProjectData.SetProjectError(projectError2);
					Exception ex2 = projectError2;
					GlobalFile.WriteToErrorLog(ex2.ToString());
					ProjectData.ClearProjectError();
				}
				finally
				{
					usage = null;
					sourcePath = null;
					targetPath = null;
				}
			}
		}

		// True once CalcRegionpoints has filled RegionPoints.
		private bool np;

		/// <summary>
		/// Starts from a full rectangle over c and trims the corners. A Radius of 0–3 uses the
		/// precomputed point lists; anything larger becomes a full semicircular end handled by
		/// RoundedRegion. The window region is set only on the small-radius path here, because
		/// RoundedRegion sets it itself.
		/// </summary>
		public void RoundedRegionPre(ref Control c, int Radius, ref IntPtr RGN1)
		{
			Point point = default(Point);
			if (!this.np)
			{
				// RegionPoints must be filled before it is indexed below; np makes this happen
				// only on the first call.
				this.CalcRegionpoints();
				this.np = true;
			}
			checked
			{
				try
				{
					IntPtr hwnd = this.pGetHwnd(c);
					int width = c.Width;
					int height = c.Height;
					RGN1 = this.CreateRectRgn(0, 0, width, height);
					if (Radius > 3)
					{
						int shorterSide;
						if (c.Height > c.Width)
						{
							shorterSide = c.Width;
						}
						else
						{
							shorterSide = c.Height;
						}
						// Example: a 120×50 control has a shorter side of 50, so Radius becomes 25
						// and the ends become half circles.
						Radius = (int)Math.Round((double)shorterSide / 2.0);
						this.RoundedRadius[0] = Radius;
						// RoundedRegion builds its own rectangle into RGN1 and applies it to the
						// window.
						this.RoundedRegion(ref c, Radius, ref RGN1);
					}
					else
					{
						// RegionPoints[Radius] must hold a list. If anything here throws, the
						// catch swallows it and no window region is set.
						int lastIndex = this.RegionPoints[Radius].Count - 1;
						for (int index = 0; index <= lastIndex; index++)
						{
							object entry = this.RegionPoints[Radius][index];
							if (entry == null)
							{
								// A null entry becomes Point(0,0). That produces zero-width
								// rectangles, which cut nothing.
								entry = point;
							}
							Point value = (Point)entry;
							int y = value.Y;
							int x = value.X;
							// A point (x, y) cuts a one-pixel-high strip [0, x) on row y. The next
							// three calls mirror that strip to the right edge (width − x) and to
							// row height − y at the bottom.
							IntPtr nBottomRect = this.CreateRectRgn(0, y, x, y + 1);
							// Combine mode 4 is the Win32 RGN_DIFF mode, so RGN1 becomes RGN1
							// minus the strip. The temporary strip is then deleted to free its GDI
							// handle.
							this.CombineRgn(RGN1, RGN1, nBottomRect, 4);
							ModApi.DeleteObject(nBottomRect);
							nBottomRect = this.CreateRectRgn(width - x, y, width, y + 1);
							this.CombineRgn(RGN1, RGN1, nBottomRect, 4);
							ModApi.DeleteObject(nBottomRect);
							nBottomRect = this.CreateRectRgn(0, height - y, x, height - y + 1);
							this.CombineRgn(RGN1, RGN1, nBottomRect, 4);
							ModApi.DeleteObject(nBottomRect);
							nBottomRect = this.CreateRectRgn(width - x, height - y, width, height - y + 1);
							this.CombineRgn(RGN1, RGN1, nBottomRect, 4);
							ModApi.DeleteObject(nBottomRect);
						}
						// A nonzero redraw flag repaints the window at once. Per Win32, the system
						// owns the region after this call.
						this.SetWindowRgn(hwnd, RGN1, -1);
					}
				}
				catch (Exception projectError)
				{
					ProjectData.SetProjectError(projectError);
					ProjectData.ClearProjectError();
				}
			}
		}

		/// <summary>
		/// For each row from 0 to Radius, the column scan stops at the first column where
		/// PunktImKreis returns true. edge then holds the last column before it that returned
		/// false, and the strip [0, edge) is cut at all four corners. If column 0 already returns
		/// true, edge is 0 and nothing is cut. If no column in a row returns true, that row is left
		/// uncut.
		/// </summary>
		public void RoundedRegion(ref Control c, int Radius, ref IntPtr RGN1)
		{
			checked
			{
				try
				{
					IntPtr hwnd = this.pGetHwnd(c);
					int width = c.Width;
					int height = c.Height;
					RGN1 = this.CreateRectRgn(0, 0, width, height);
					for (int row = 0; row <= Radius; row++)
					{
						int edge = 0;
						for (int column = 0; column <= Radius; column++)
						{
							if (!this.PunktImKreis(column, row, Radius, Radius, Radius))
							{
								edge = column;
							}
							else
							{
								IntPtr nBottomRect = this.CreateRectRgn(0, row, edge, row + 1);
								this.CombineRgn(RGN1, RGN1, nBottomRect, 4);
								ModApi.DeleteObject(nBottomRect);
								nBottomRect = this.CreateRectRgn(width - edge, row, width, row + 1);
								this.CombineRgn(RGN1, RGN1, nBottomRect, 4);
								ModApi.DeleteObject(nBottomRect);
								nBottomRect = this.CreateRectRgn(0, height - row, edge, height - row + 1);
								this.CombineRgn(RGN1, RGN1, nBottomRect, 4);
								ModApi.DeleteObject(nBottomRect);
								nBottomRect = this.CreateRectRgn(width - edge, height - row, width, height - row + 1);
								this.CombineRgn(RGN1, RGN1, nBottomRect, 4);
								ModApi.DeleteObject(nBottomRect);
								break;
							}
						}
					}
					this.SetWindowRgn(hwnd, RGN1, -1);
				}
				catch (Exception projectError)
				{
					ProjectData.SetProjectError(projectError);
					ProjectData.ClearProjectError();
				}
			}
		}

		/// <summary>
		/// Thin wrapper so region code can call through the instance; the caller owns the returned
		/// handle.
		/// </summary>
		public IntPtr CreateRectRgn(int nLeftRect, int nTopRect, int nRightRect, int nBottomRect)
		{
			return ModApi.Win32_CreateRectRgn(nLeftRect, nTopRect, nRightRect, nBottomRect);
		}

		public int SetWindowRgn(IntPtr hWnd, IntPtr hRgn, int bRedraw)
		{
			return ModApi.Win32_SetWindowRgn(hWnd, hRgn, bRedraw);
		}

		/// <summary>
		/// Callers here always pass mode 4 (RGN_DIFF), with the destination equal to the first
		/// source.
		/// </summary>
		public int CombineRgn(IntPtr hDestRgn, IntPtr hSrcRgn1, IntPtr hSrcRgn2, int nCombineMode)
		{
			return ModApi.Win32_CombineRgn(hDestRgn, hSrcRgn1, hSrcRgn2, nCombineMode);
		}

		/// <summary>
		/// A zero handle means no region was set, so there is nothing to undo.
		/// </summary>
		public void DeleteRegion(Control c, ref IntPtr RGN1)
		{
			if (RGN1.ToInt32() == 0)
			{
				return;
			}
			IntPtr hwnd = this.pGetHwnd(c);
			// Passing IntPtr.Zero removes the window region without redrawing. The handle is only
			// cleared, not deleted, since the system took ownership when it was set.
			this.SetWindowRgn(hwnd, IntPtr.Zero, 0);
			RGN1 = IntPtr.Zero;
		}

		/// <summary>
		/// Reading Handle creates the window handle if it does not exist yet.
		/// </summary>
		private IntPtr pGetHwnd(Control control)
		{
			return control.Handle;
		}

		/// <summary>
		/// Rounding applies only when pr_RoundCorners is 1–4 and RoundingInvalid accepts the value.
		/// Otherwise any existing region is removed.
		/// </summary>
		public void SetRegion()
		{
			bool dropRegion = false;
			if (this.pr_RoundCorners > 0 && this.pr_RoundCorners <= 4 && !this.RoundingInvalid(this.RoundCorners))
			{
				// The locals exist because `this` cannot be passed as a ref argument.
				Feld feld = this;
				Control control = this;
				feld.RoundedRegionPre(ref control, this.RoundCorners, ref this._region);
			}
			else
			{
				dropRegion = true;
			}
			if (dropRegion && this._region != IntPtr.Zero)
			{
				this.DeleteRegion(this, ref this._region);
			}
		}

		/// <summary>
		/// A negative position is clamped to 0. Assigning Left or Top raises this handler again,
		/// which then passes without further change.
		/// </summary>
		private void Feld_LocationChanged(object sender, EventArgs e)
		{
			GlobalFile.SetChangeFlag(true);
			this.Changed = true;
			if (this.Left < 0)
			{
				this.Left = 0;
			}
			if (this.Top < 0)
			{
				this.Top = 0;
			}
		}

		/// <summary>
		/// The size is kept at least 2×2. Each correction re-raises this handler, which then only
		/// sets the flags.
		/// </summary>
		private void Feld_SizeChanged(object sender, EventArgs e)
		{
			if (this.Width < 2)
			{
				this.Width = 2;
			}
			if (this.Height < 2)
			{
				this.Height = 2;
			}
			GlobalFile.SetChangeFlag(true);
			this.Changed = true;
		}

		public Feld()
		{
			// These handlers enforce the position and size limits whenever the field is moved or
			// resized.
			this.LocationChanged += Feld_LocationChanged;
			this.SizeChanged += Feld_SizeChanged;
			this.pr_Offset_Station = "";
			this.pr_Offset_Datenbereich = "";
			this.pr_Offset_Offset = "";
			this.pr_Bild_Offset_verwenden = new bool[16];
			// Four slots each; RoundedRegionPre indexes RegionPoints by a radius of 0–3.
			this.RoundedRadius = new int[4];
			this.RegionPoints = new ArrayList[4];
			this.BorderPoints = new ArrayList[4];
			this.pr_Sprache = new List<Font>();
			this.pr_statusAdresse = new PVADR(0, 0, 0, 0, 0);
			this.pr_statusBits = new StatusBits(0, 0);
		}

		/// <summary>
		/// Normalizes the array index of inpv and writes the result back through Value, so the
		/// caller sees the corrected number. Example: Value −12 becomes 12. For a variable of
		/// VariablenTyp 8 with Anzahl 10, it is then clamped to 10. A null inpv leaves everything
		/// unchanged.
		/// </summary>
		public void SetArrayGrenzen(ref PVADR inpv, ref int Value)
		{
			checked
			{
				try
				{
					if (inpv != null)
					{
						if (Value < 0)
						{
							// int.MinValue cannot be negated in a checked context. The
							// OverflowException is swallowed by the catch and nothing changes.
							Value *= -1;
						}
						// The Anzahl limit applies only when a project variable table exists and
						// the variable is of type 8. A Value of 0 is never clamped.
						if (Value != 0 && GlobalFile.glbProject.VDF != null && GlobalFile.glbProject.VDF[inpv.GR, inpv.PV].VariablenTyp == 8)
						{
							int anzahl = GlobalFile.glbProject.VDF[inpv.GR, inpv.PV].Anzahl;
							if (Value > anzahl)
							{
								Value = anzahl;
							}
						}
						// The change flag is raised only when the index actually changes, so an
						// unchanged value does not mark the project dirty.
						if (inpv.ArrayIndex != Value)
						{
							inpv.ArrayIndex = Value;
							GlobalFile.SetChangeFlag(true);
						}
					}
				}
				catch (Exception projectError)
				{
					ProjectData.SetProjectError(projectError);
					ProjectData.ClearProjectError();
				}
			}
		}
	}
}
