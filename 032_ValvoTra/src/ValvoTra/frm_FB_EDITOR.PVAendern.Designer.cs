namespace ValvoTra
{
	public partial class frm_FB_EDITOR : System.Windows.Forms.Form
	{
		public enum IN_OUT
		{
			IN_ = 1,
			OUT_ = 2,
			IN_OUT_ = IN_ | OUT_
		}
		public void ChangePVAuto(IN_OUT was)
		{
			
			
			if (glbFB.NR < 1) {
				return;
			}
			try {
				string StartPV = string.Empty;
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.IN_) {
					if (glbFB.In_Parameter.Length < 1) {
						return;
					}
					StartPV = new PVADR(glbFB.In_Parameter[0].GR, glbFB.In_Parameter[0].PV, glbFB.In_Parameter[0].Offset, glbFB.In_Parameter[0].Anzahl, 0).ToString();
				} else {
					if (glbFB.Out_Parameter.Length < 1) {
						return;
					}
					StartPV = new PVADR(glbFB.Out_Parameter[0].GR, glbFB.Out_Parameter[0].PV, glbFB.Out_Parameter[0].Offset, glbFB.Out_Parameter[0].Anzahl, 0).ToString();
				}
				frmChangePV frm = new frmChangePV(9, StartPV, -1);
				if (frm.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
					PVADR new_addr = frm.getPV;
					int GR = new_addr.GR;
					int PV = new_addr.PV;
					int Offset = new_addr.Offset;
					int BitAnzahl = new_addr.BitAnzahl;
					if (was == IN_OUT.IN_OUT_ | was == IN_OUT.IN_) {
						int oka = 0;
						int eee = glbFB.In_ParameterLength - 1;
						int i = oka;
						for (; i <= eee; i++) {
							if (string.IsNullOrEmpty(glbFB.In_Parameter[i].sVorgabe) || glbFB.In_Parameter[i].sVorgabe.Trim().Length < 1) {
								glbFB.In_Parameter[i].GR = System.Convert.ToByte(GR);
								glbFB.In_Parameter[i].PV = System.Convert.ToByte(PV);
								glbFB.In_Parameter[i].Offset = System.Convert.ToInt16(Offset);
								string varISA_TYP = glbFB.In_Parameter_Type[i];
								if (varISA_TYP == "REAL" || varISA_TYP == "DINT") {
									glbFB.In_Parameter[i].Anzahl = 32;
									PV += 2;
								} else if (varISA_TYP == "BIT") {
									glbFB.In_Parameter[i].Anzahl = 1;
									PV++;
								} else if (varISA_TYP == "BYTE") {
									glbFB.In_Parameter[i].Anzahl = 8;
									PV++;
								} else {
									if (varISA_TYP == "INT" || varISA_TYP == "WORD" || varISA_TYP == "ARRAY INT") {
										glbFB.In_Parameter[i].Anzahl = 16;
										PV++;
									} else if (varISA_TYP == "DOUBLE" || varISA_TYP == "QUAD") {
										glbFB.In_Parameter[i].Anzahl = 64;
										PV += 4;
									} else {
										glbFB.In_Parameter[i].Anzahl = 16;
										PV++;
									}
				
								}
								if (PV > 255) {
									PV = PV - 255;
									GR += 1;
								}
								if (PV < 0) {
									PV = PV + 255;
									GR -= 1;
								}
							}
						}
					}
		
					if (was == IN_OUT.IN_OUT_ | was == IN_OUT.OUT_) {
						int oka = 0;
						int eee = glbFB.Out_ParameterLength - 1;
						int i = oka;
						for (; i <= eee; i++) {
							glbFB.Out_Parameter[i].GR = System.Convert.ToByte(GR);
							glbFB.Out_Parameter[i].PV = System.Convert.ToByte(PV);
							glbFB.Out_Parameter[i].Offset = System.Convert.ToInt16(Offset);
							string varISA_TYP = glbFB.Out_Parameter_Type[i];
							if (varISA_TYP == "REAL" || varISA_TYP == "DINT") {
								glbFB.Out_Parameter[i].Anzahl = 32;
								PV += 2;
							} else if (varISA_TYP == "BIT") {
								glbFB.Out_Parameter[i].Anzahl = 1;
								PV++;
							} else if (varISA_TYP == "BYTE") {
								glbFB.Out_Parameter[i].Anzahl = 8;
								PV++;
							} else {
								if (varISA_TYP == "INT" || varISA_TYP == "WORD" || varISA_TYP == "ARRAY INT") {
									glbFB.Out_Parameter[i].Anzahl = 16;
									PV++;
								} else if (varISA_TYP == "DOUBLE" || varISA_TYP == "QUAD") {
									glbFB.Out_Parameter[i].Anzahl = 64;
									PV += 4;
								} else {
									glbFB.Out_Parameter[i].Anzahl = 16;
									PV++;
								}
				
							}
							if (PV > 255) {
								PV = PV - 255;
								GR += 1;
							}
							if (PV < 0) {
								PV = PV + 255;
								GR -= 1;
							}
						}
					}
		
					FB_Draw(glbFB);
		
					this.Insert_glbFB_in_FB_LIST();
		
				}
			} catch (System.Exception ex) {
				Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ex);
				System.Exception ex1 = ex;
				Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
			}
		}
		
		public void ChangePVMove(IN_OUT was)
		{
			
			
			if (glbFB.NR < 1) {
				return;
			}
			string StartPV = string.Empty;
			if (was == IN_OUT.IN_OUT_ | was == IN_OUT.IN_) {
				if (glbFB.In_Parameter.Length < 1) {
					return;
				}
				StartPV = new PVADR(glbFB.In_Parameter[0].GR, glbFB.In_Parameter[0].PV, glbFB.In_Parameter[0].Offset, glbFB.In_Parameter[0].Anzahl, 0).ToString();
			} else {
				if (glbFB.Out_Parameter.Length < 1) {
					return;
				}
				StartPV = new PVADR(glbFB.Out_Parameter[0].GR, glbFB.Out_Parameter[0].PV, glbFB.Out_Parameter[0].Offset, glbFB.Out_Parameter[0].Anzahl, 0).ToString();
			}
			frmChangePV frm = new frmChangePV(4, StartPV, -1);
			if (frm.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
				int moveOfset = frm.getValue;
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.IN_) {
					int oka = 0;
					int eee = glbFB.In_ParameterLength - 1;
					int i = oka;
					for (; i <= eee; i++) {
						if (glbFB.In_Parameter[i].Anzahl <= 0) {
							continue;
						}
						int PV = glbFB.In_Parameter[i].PV;
						int GR = glbFB.In_Parameter[i].GR;
						PV += moveOfset;
						if (PV > 255) {
							PV = PV - 255;
							GR += 1;
						}
						if (PV < 0) {
							PV = PV + 255;
							GR -= 1;
						}
						if (GR < 0 || GR > 255 || PV < 0 || PV > 255) {
							continue;
						}
						glbFB.In_Parameter[i].GR = System.Convert.ToByte(GR);
						glbFB.In_Parameter[i].PV = System.Convert.ToByte(PV);
					}
				}
		
		
				if (was == IN_OUT.IN_OUT_ | was == IN_OUT.OUT_) {
					int oka = 0;
					int eee = glbFB.Out_ParameterLength - 1;
					int i = oka;
					for (; i <= eee; i++) {
						if (glbFB.Out_Parameter[i].Anzahl <= 0) {
							continue;
						}
						int PV = glbFB.Out_Parameter[i].PV;
						int GR = glbFB.Out_Parameter[i].GR;
						PV += moveOfset;
						if (PV > 255) {
							PV = PV - 255;
							GR += 1;
						}
						if (PV < 0) {
							PV = PV + 255;
							GR -= 1;
						}
						if (GR < 0 || GR > 255 || PV < 0 || PV > 255) {
							continue;
						}
						glbFB.Out_Parameter[i].GR = System.Convert.ToByte(GR);
						glbFB.Out_Parameter[i].PV = System.Convert.ToByte(PV);
					}
				}
		
				FB_Draw(glbFB);
		
				this.Insert_glbFB_in_FB_LIST();
			}
		}
		
		private void VDFGruppeToolStripMenuItem_IN_Click(object sender, System.EventArgs e)
		{
			
			
			ChangeGR(IN_OUT.IN_);
		}

		private void VDFGruppeToolStripMenuItem_IN_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangeGR(IN_OUT.IN_OUT_);
		}

		private void VDFGruppeToolStripMenuItem_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangeGR(IN_OUT.OUT_);
		}

		private void VDFPVToolStripMenuItem_IN_Click(object sender, System.EventArgs e)
		{
			
			
			ChangePV(IN_OUT.IN_);
		}

		private void VDFPVToolStripMenuItem_IN_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangePV(IN_OUT.IN_OUT_);
		}

		private void VDFPVToolStripMenuItem_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangePV(IN_OUT.OUT_);
		}

		private void VDFOffsetToolStripMenuItem_IN_Click(object sender, System.EventArgs e)
		{
			
			
			ChangeOffset(IN_OUT.IN_);
		}

		private void VDFOffsetToolStripMenuItem_IN_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangeOffset(IN_OUT.IN_OUT_);
		}

		private void VDFOffsetToolStripMenuItem_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangeOffset(IN_OUT.OUT_);
		}

		private void CommunicationPVMoveToolStripMenuItem_IN_Click(object sender, System.EventArgs e)
		{
			
			
			ChangePVMove(IN_OUT.IN_);
		}

		private void CommunicationPVMoveToolStripMenuItem_IN_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangePVMove(IN_OUT.IN_OUT_);
		}

		private void CommunicationPVMoveToolStripMenuItem_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangePVMove(IN_OUT.OUT_);
		}

		private void FieldchangePVAutoToolStripMenuItem_IN_Click(object sender, System.EventArgs e)
		{
			
			
			ChangePVAuto(IN_OUT.IN_);
		}

		private void FieldchangePVAutoToolStripMenuItem_IN_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangePVAuto(IN_OUT.IN_OUT_);
		}

		private void FieldchangePVAutoToolStripMenuItem_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangePVAuto(IN_OUT.OUT_);
		}

		private void FieldchangePVBitStructureToolStripMenuItem_IN_Click(object sender, System.EventArgs e)
		{
			
			
			ChangeBitStructure_Auto(IN_OUT.IN_);
		}

		private void FieldchangePVBitStructureToolStripMenuItem_IN_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangeBitStructure_Auto(IN_OUT.IN_OUT_);
		}

		private void FieldchangePVBitStructureToolStripMenuItem_OUT_Click(object sender, System.EventArgs e)
		{
			
			
			ChangeBitStructure_Auto(IN_OUT.OUT_);
		}

		private void SAVEToolStripButton_Click(object sender, System.EventArgs e)
		{

			
			SAVE_FBs();
		}


		private void SplitContainer1_Panel2_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
		{
			
		}
		// Editor Controls

		public enum ControllTypes
		{
			LabelLeft,
			LabelRight,
			LabelMiddle,
			PV_AUSWAHL_Text,
			PV_AUSWAHL_Button,
			Box,
			Line
		}
	}
}
