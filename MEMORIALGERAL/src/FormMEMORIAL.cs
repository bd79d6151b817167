using Microsoft.VisualBasic;
using MEMORIAL;
using Microsoft.Win32;
using System;
using System.Windows.Forms;


namespace MEMORIALGERAL
{
    public partial class FormMEMORIAL : Form
    {
        private bool XFLAGVERIFICA;
        /// <summary>
        /// Each entry in XLSITUAX is the sentence for the XLSITUA entry at the same index, so the
        /// two arrays must stay in the same order and length.
        /// </summary>
        private readonly string[] XLPONTO = new string[5], XLSITUA = new string[6], XLSITUAX = new string[6],
            XLCONFRO = new string[5], XLCONFROX = new string[5], XLDATUM = new string[4], XLMC = new string[8],
            XLESC = new string[20], XLFOR = new string[6], XLNCDA = new string[6], XLNCDD = new string[5],
            XLNCDC = new string[7], XLMODMEM = new string[33];
        /// <summary>
        /// NCDA, NCDD and NCDC are the decimal counts for azimuth seconds, distances and
        /// coordinates. XNPT counts the points including the closing repeat, and ILBP is the chosen
        /// LBPONTOS line as well as its index into XPONTO.
        /// </summary>
        internal int IDATUM, VIXTIPO, NCDA, NCDD, NCDC, XNPT, ILBP;
        internal string XDATUM;
        // The points of the boundary with their UTM N and E; the last point repeats the first.
        internal string[] XPONTO = new string[0];
        /// <summary>
        /// These run parallel to XPONTO with length XNPT and stay null until SUB_MEMORIAL_LE_VAR
        /// allocates them.
        /// </summary>
        private double[] XUTMN, XUTME;
        private ControlPlaces[] CtrlPos;

        /// <summary>
        /// Holds a control's bounds as they were recorded; the extra last entry holds the form's
        /// own bounds and has no control.
        /// </summary>
        private struct ControlPlaces
        {
            public Control Contrl;
            public int Left, Top, Width, Height;
        }

        // The choices kept under MEMREG, each in the combo beside its value name.
        private ComboBox[] VARCOMBOS => new[] { ComboBox3, ComboBox4, ComboBox5, ComboBox6, ComboBox7, ComboBox8, ComboBox9, ComboBox11, ComboBox10 };
        /// <summary>
        /// Paired by index with VARCOMBOS, so NCDA at index 7 goes with ComboBox11 and MODELO with
        /// ComboBox10. Reordering either list without the other saves values under the wrong names;
        /// VARCOMBOS also builds a new array on every read.
        /// </summary>
        private static readonly string[] VARNOMES = { "HEMISFERIO", "MC", "ESCALA", "FOLHA", "DATUM", "NCDD", "NCDC", "NCDA", "MODELO" };

        private void FormMEMORIAL_Load(object sender, EventArgs e)
        {
            XFLAGVERIFICA = true;

            XLPONTO[0] = "M-Marco";
            XLPONTO[1] = "P-Ponto";
            XLPONTO[2] = "V-Vertice";
            XLPONTO[3] = "O-Paralelo";
            XLPONTO[4] = "R-Registro";
            ComboBox1.Items.AddRange(XLPONTO);

            XLSITUA[0] = "Estrada";
            XLSITUA[1] = "Corrego";
            XLSITUA[2] = "Fazenda";
            XLSITUA[3] = "Propriedade";
            XLSITUA[4] = "Propriedade e Propriedade";
            XLSITUA[5] = "Outros";
            ComboBox2.Items.AddRange(XLSITUA);

            XLSITUAX[0] = " no limite da faixa de domínio da Estrada XXXX, que liga XXXX e YYYYY ";
            XLSITUAX[1] = " na margem esquerda do Córrego XXXX ";
            XLSITUAX[2] = " na divisa da Fazenda XXXX, código do imovel ZZZ ";
            XLSITUAX[3] = " nos limites da propriedade de FULANOXXXX  ";
            XLSITUAX[4] = " nos limites da propriedade de FULANOXXXX e nos limites da propriedade de CICRANOYYYY ";
            XLSITUAX[5] = " na XXXXXXX ";

            XLCONFRO[0] = "Estrada";
            XLCONFRO[1] = "Corrego";
            XLCONFRO[2] = "Fazenda";
            XLCONFRO[3] = "Propriedade";
            XLCONFRO[4] = "Outros";

            XLCONFROX[0] = " pelo limite da faixa de domínio da Estrada XXXX ";
            XLCONFROX[1] = " pelo referido córrego a montante ";
            XLCONFROX[2] = " confrontando com a Fazenda XXXX ";
            XLCONFROX[3] = " confrontando com a propriedade de FULANOXXX ";
            XLCONFROX[4] = " confrontando com XXXXXXX ";

            XLDATUM[0] = "SAD-69";
            XLDATUM[1] = "Córrego Alegre";
            XLDATUM[2] = "WGS-84";
            XLDATUM[3] = "SIRGAS2000";
            // Index 3 makes SIRGAS2000 the default datum; XDATUM keeps its text beside the index.
            IDATUM = 3;
            ComboBox7.Items.AddRange(XLDATUM);
            ComboBox7.Text = XLDATUM[IDATUM];
            XDATUM = XLDATUM[IDATUM];

            XLMC[0] = "33";
            XLMC[1] = "39";
            XLMC[2] = "45";
            XLMC[3] = "51";
            XLMC[4] = "57";
            XLMC[5] = "63";
            XLMC[6] = "69";
            XLMC[7] = "75";
            ComboBox4.Items.AddRange(XLMC);
            ComboBox4.Text = "51";
            ComboBox3.Text = "S";

            XLESC[0] = "100";
            XLESC[1] = "125";
            XLESC[2] = "200";
            XLESC[3] = "250";
            XLESC[4] = "500";
            XLESC[5] = "750";
            XLESC[6] = "1000";
            XLESC[7] = "1250";
            XLESC[8] = "2000";
            XLESC[9] = "2500";
            XLESC[10] = "5000";
            XLESC[11] = "7500";
            XLESC[12] = "10000";
            XLESC[13] = "12500";
            XLESC[14] = "15000";
            XLESC[15] = "20000";
            XLESC[16] = "25000";
            XLESC[17] = "50000";
            XLESC[18] = "75000";
            XLESC[19] = "100000";
            ComboBox5.Items.AddRange(XLESC);
            ComboBox5.Text = "2000";

            XLFOR[0] = "A0";
            XLFOR[1] = "A1";
            XLFOR[2] = "A1-SC";
            XLFOR[3] = "A2";
            XLFOR[4] = "A3";
            XLFOR[5] = "A4";
            ComboBox6.Items.AddRange(XLFOR);
            ComboBox6.Text = "A0";

            // The NCDA list starts at -1, so each entry's index is one more than its value; the
            // ComboBox11 handler subtracts that one back.
            XLNCDA[0] = "-1";
            XLNCDA[1] = "0";
            XLNCDA[2] = "1";
            XLNCDA[3] = "2";
            XLNCDA[4] = "3";
            XLNCDA[5] = "4";
            ComboBox11.Items.AddRange(XLNCDA);
            ComboBox11.Text = "0";

            XLNCDD[0] = "0";
            XLNCDD[1] = "1";
            XLNCDD[2] = "2";
            XLNCDD[3] = "3";
            XLNCDD[4] = "4";
            ComboBox8.Items.AddRange(XLNCDD);
            ComboBox8.Text = "3";

            XLNCDC[0] = "0";
            XLNCDC[1] = "1";
            XLNCDC[2] = "2";
            XLNCDC[3] = "3";
            XLNCDC[4] = "4";
            XLNCDC[5] = "5";
            XLNCDC[6] = "6";
            ComboBox9.Items.AddRange(XLNCDC);
            ComboBox9.Text = "3";

            XLMODMEM[0] = "GERAL-1     -Confrontante/Azimute/Distancia/Ponto/UTM N,E";
            XLMODMEM[1] = "GERAL-2     -Confrontante/Azimute/Distancia/Marco";
            XLMODMEM[2] = "GERAL-3     -Confrontante/Azimute/Distancia/Ponto/UTM N,E";
            XLMODMEM[3] = "GERAL-4     -Azimute/Distancia/Quadrante/Confrontante/Vertice/UTM N,E";
            XLMODMEM[4] = "CARTORIO-BA -Limites,Confrontante/Quadrante/Azimute/Distancia/Vertice/UTM:N,E";
            XLMODMEM[5] = "CARTORIO-CE -Limites,Confrontante/Azimute/Distancia/Marco/UTM:E,N";
            XLMODMEM[6] = "CARTORIO-MG -Confrontante/Quadrante/Azimute/Distancia/Vertice/UTM:N,E";
            XLMODMEM[7] = "CARTORIO-PI -Limites,Confrontante/Azimute/Distancia/Vertice/UTM:N,E";
            XLMODMEM[8] = "CARTORIO-SP -Confrontante/Azimute/Distancia/Vertice/Geografica:LON,LAT";
            XLMODMEM[9] = "CARTORIO-RN -Limites,Confrontante/Azimute/Distancia/Vertice/UTM:N,E";
            XLMODMEM[10] = "CARTORIO-RO -Limites,Confrontante/Azimute/Distancia/Vertice/UTM:N,E";
            XLMODMEM[11] = "DER-PR      -Rumo/Distancia/Marco/Confrontante";
            XLMODMEM[12] = "DNIT        -Confrontante/Azimute/Distancia/Vertice/UTM;N,E";
            XLMODMEM[13] = "DNIT-BA     -Limites,Confrontante/Quadrante/Azimute/Distancia/Ponto/UTM:N,E";
            XLMODMEM[14] = "LT-COELBA   -Limites,Confrontante/Azimute/Distancia/Ponto/UTM:E,N";
            XLMODMEM[15] = "SIMPLES-1   -Azimute/Distancia/Vertice/...Confrontantes";
            XLMODMEM[16] = "SIMPLES-2   -Azimute/Distancia/Vertice/...Confrontantes/...Declaração Limites";
            XLMODMEM[17] = "SIMPLES-MG  -Confrontante/Azimute/Distancia/Vertice/UTM:N,E";
            XLMODMEM[18] = "SIMPLES-SC1 -Vertice/Azimute/Angulo Interno/Distancia/Confrontante";
            XLMODMEM[19] = "SIMPLES-SC2 -Angulo Interno/Azimute/Distancia/Confrontante/Ponto/UTM:E,N";
            XLMODMEM[20] = "SIMPLES-SC3 -Angulo Interno/Azimute/Distancia/Confrontante/Ponto/UTM:E,N/...Anuências";
            XLMODMEM[21] = "SIMPLES-SE  -Deflexão/Ponto/Azimute/Distancia/Confrontante";
            XLMODMEM[22] = "SIMPLES-SP1 -Rumo/Distancia/Marco/Confrontante";
            XLMODMEM[23] = "SIMPLES-SP2 -Azimute/Distancia/Vertice/Confrontante";
            XLMODMEM[24] = "SIMPLES-RO  -Limites,Azimute/Distancia/Confrontante/Marco";
            XLMODMEM[25] = "SIMPLES-RS1 -Limites,Vertice/Confrontante/Extensão/Angulo interno";
            XLMODMEM[26] = "SIMPLES-RS2 -Deflexão/Angulo interno/Distancia/Confrontante/Ponto";
            XLMODMEM[27] = "SIMPLES-AM1 -Limites,Azimute/Distancia/Confrontante/Vertice/UTM:N,E";
            XLMODMEM[28] = "SIMPLES-AM2 -Limite/Confrontante/PontoP/RTM:N,E/Azimute/Distancia//PontoC";
            XLMODMEM[29] = "TABULAR-GEO -Vertice/Geografica:LON,LAT/Azimute/Distancia/Confrontante";
            XLMODMEM[30] = "TABULAR-UTM -Vertice/UTM:N,E/Azimute/Distancia/Confrontante";
            XLMODMEM[31] = "TABULAR-AM  -Vertices/Distancia/Azimute/MC/UTM:E,N/Confrontante";
            XLMODMEM[32] = "*OUTROS*";
            ComboBox10.Items.AddRange(XLMODMEM);
            // GERAL matches no entry exactly, so it only shows as text until a model is picked or
            // a saved MODELO replaces it.
            ComboBox10.Text = "GERAL";

            if (ComboBox5.Text == "")
                ComboBox5.Text = "2000";
            if (ComboBox6.Text == "")
                ComboBox6.Text = "A0";
            if (ComboBox10.Text == "")
                ComboBox10.Text = "GERAL";

            VIXTIPO = 0;
            // The read must come first because it opens K_MEMREG, which the write needs. Writing
            // straight after stores a default for any name that was missing from MEMREG.
            SUB_MEMORIAL_LE_VAR();
            SUB_MEMORIAL_GR_VAR();

            ModMEMORIAL.FLAGOK = true;
            SetForegroundWindow(Handle);
            // Recording bounds last captures the layout after load; until then CtrlPos is null and
            // Resize does nothing.
            RESIZEFORM();
        }

        public void RESIZEFORM()
        {
            // One slot more than there are controls, so the form's own size can go in the final
            // slot.
            CtrlPos = new ControlPlaces[Controls.Count + 1];
            int I = 0;
            foreach (Control Ctrl in Controls)
            {
                CtrlPos[I].Contrl = Ctrl;
                CtrlPos[I].Left = Ctrl.Left;
                CtrlPos[I].Top = Ctrl.Top;
                CtrlPos[I].Width = Ctrl.Width;
                CtrlPos[I].Height = Ctrl.Height;
                I++;
            }
            // UBound here equals Controls.Count, the extra slot, which stays without a control.
            CtrlPos[Information.UBound(CtrlPos, 1)].Left = Left;
            CtrlPos[Information.UBound(CtrlPos, 1)].Top = Top;
            CtrlPos[Information.UBound(CtrlPos, 1)].Width = Width;
            CtrlPos[Information.UBound(CtrlPos, 1)].Height = Height;
        }

        private void ComboBox1_TextChanged(object eventSender, EventArgs eventArgs)
        {
            // Typed text picks no entry (SelectedIndex -1) and leaves the name as it is, as does a
            // start with no polygon, which has no point to rename.
            int I = ComboBox1.SelectedIndex;
            if (I < 0 || XNPT == 0)
                return;
            // The first letter of the chosen type replaces the name's first character, e.g. "P12"
            // becomes "M12" when M-Marco is picked.
            string X = Strings.Mid(XLPONTO[I], 1, 1);
            TXTPONTO.Text = X + Strings.Mid(TXTPONTO.Text, 2);
            XPONTO[ILBP] = TXTPONTO.Text;
            // The first and last entries are the same point, so renaming either one copies the
            // name to the other.
            if (ILBP == 0)
                XPONTO[XNPT - 1] = XPONTO[ILBP];
            if (ILBP == XNPT - 1)
                XPONTO[0] = XPONTO[ILBP];
            LBPONTOS_ATUALIZA();
        }

        private void ComboBox2_TextChanged(object eventSender, EventArgs eventArgs)
        {
            // TextChanged also fires on typed text, when SelectedIndex is -1 and TXTSITUACAO is
            // left as it is.
            int I = ComboBox2.SelectedIndex;
            if (I < 0)
                return;
            TXTSITUACAO.Text = XLSITUAX[I];
        }

        private void ComboBox3_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        private void ComboBox7_SelectedIndexChanged(object sender, EventArgs e)
        {
            int I = ComboBox7.SelectedIndex;
            // SelectedIndex indexes XLDATUM directly because the combo was filled from that array
            // in the same order.
            XDATUM = XLDATUM[I];
            IDATUM = I;
        }

        private void ComboBox11_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Index 0 gives NCDA -1, which AZIMUTE shows as whole minutes.
            NCDA = ComboBox11.SelectedIndex - 1;
            LBPONTOS_ATUALIZA();
            SUB_PERIMETRO();
        }
        private void ComboBox8_SelectedIndexChanged(object sender, EventArgs e)
        {
            NCDD = ComboBox8.SelectedIndex;
            LBPONTOS_ATUALIZA();
            // The perimeter is shown with NCDD decimals, so it is redrawn here too.
            SUB_PERIMETRO();
        }

        private void ComboBox9_SelectedIndexChanged(object sender, EventArgs e)
        {
            NCDC = ComboBox9.SelectedIndex;
            // Only the list shows coordinates, so the perimeter is not redrawn.
            LBPONTOS_ATUALIZA();
        }

        /// <summary>
        /// Reads the polygon that the parent program leaves under MICREG (NPT, then PONTOn, Nn and En
        /// for each vertex), then the choices saved under MEMREG; a value that is not there leaves the
        /// default.
        /// </summary>
        public void SUB_MEMORIAL_LE_VAR()
        {
            ModMEMORIAL.K_MICREG = Registry.CurrentUser.OpenSubKey(ModMEMORIAL.MICREG);
            // A missing key or a missing NPT both give zero points.
            int N = ModMEMORIAL.K_MICREG == null ? 0 : Convert.ToInt32(ModMEMORIAL.K_MICREG.GetValue("NPT", 0));
            // One slot is added for the closing repeat, e.g. NPT 4 gives XNPT 5.
            XNPT = N > 0 ? N + 1 : 0;
            XPONTO = new string[XNPT];
            XUTMN = new double[XNPT];
            XUTME = new double[XNPT];
            for (int I = 0; I < XNPT; I++)
            {
                // I % N maps the extra last index back to 0, so with N 4 index 4 reads PONTO0, N0
                // and E0 again.
                XPONTO[I] = Convert.ToString(ModMEMORIAL.K_MICREG.GetValue("PONTO" + I % N));
                XUTMN[I] = Conversion.Val(ModMEMORIAL.K_MICREG.GetValue("N" + I % N));
                XUTME[I] = Conversion.Val(ModMEMORIAL.K_MICREG.GetValue("E" + I % N));
            }
            // CreateSubKey opens the key for writing, creating it if needed, so K_MEMREG is usable
            // by SUB_MEMORIAL_GR_VAR and on closing.
            ModMEMORIAL.K_MEMREG = Registry.CurrentUser.CreateSubKey(ModMEMORIAL.MEMREG);
            ComboBox[] C = VARCOMBOS;
            for (int I = 0; I < VARNOMES.Length; I++)
            {
                // GetValue gives null for an absent name, and then the combo keeps its default.
                object V = ModMEMORIAL.K_MEMREG.GetValue(VARNOMES[I]);
                if (V != null)
                    C[I].Text = V.ToString();
            }
            LBPONTOS_ATUALIZA();
            SUB_PERIMETRO();
        }

        public void SUB_MEMORIAL_GR_VAR()
        {
            ComboBox[] C = VARCOMBOS;
            for (int I = 0; I < VARNOMES.Length; I++)
                ModMEMORIAL.K_MEMREG.SetValue(VARNOMES[I], C[I].Text);
        }

        private void FormMEMORIAL_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Saving happens before the keys are closed; K_MICREG can be null when MICREG did not
            // exist.
            SUB_MEMORIAL_GR_VAR();
            ModMEMORIAL.K_MEMREG.Close();
            ModMEMORIAL.K_MICREG?.Close();
        }

        private void SetForegroundWindow(IntPtr hWnd)
        {
            Activate();
        }

        private double DISTANCIA(int I)
        {
            return Math.Sqrt(Math.Pow(XUTMN[I + 1] - XUTMN[I], 2) + Math.Pow(XUTME[I + 1] - XUTME[I], 2));
        }

        /// <summary>
        /// Azimuth from point I to the next in degrees, minutes and seconds with NCDA decimals of a
        /// second; NCDA -1 rounds it to whole minutes.
        /// </summary>
        private string AZIMUTE(int I)
        {
            // Atan2 of the E difference over the N difference measures clockwise from north.
            // Adding 360 and taking the remainder brings it into 0 to 360, e.g. a move due west
            // gives -90 + 360 = 270.
            double AZ = (Math.Atan2(XUTME[I + 1] - XUTME[I], XUTMN[I + 1] - XUTMN[I]) * 180.0 / Math.PI + 360.0) % 360.0;
            // Rounding is applied to the total in seconds before splitting, so carries pass into
            // minutes and degrees. With NCDA -1 it rounds to whole minutes, e.g. 12.345° is
            // 740.7', which rounds to 741' or 44460 seconds.
            double S = NCDA < 0 ? Math.Round(AZ * 60.0) * 60.0 : Math.Round(AZ * 3600.0, NCDA);
            int G = (int)(S / 3600.0);
            int M = (int)(S / 60.0) % 60;
            // What is left are the seconds, e.g. 45.5° is 163800 s, giving G 45, M 30 and S 0.
            S -= G * 3600 + M * 60;
            string X = G + "°" + M.ToString("00") + "'";
            // Seconds under 10 get a leading 0 so they show two whole digits.
            return NCDA < 0 ? X : X + (S < 10 ? "0" : "") + ModMEMORIAL.CONVNUMMIL(S, NCDA) + "\"";
        }

        /// <summary>
        /// Refills LBPONTOS with a line a point: its name, N and E, and the azimuth and distance to the
        /// next point. The chosen line stays chosen.
        /// </summary>
        public void LBPONTOS_ATUALIZA()
        {
            // The chosen index is kept so the same line can be chosen again after the list is
            // refilled.
            int K = ILBP;
            LBPONTOS.Items.Clear();
            for (int I = 0; I < XNPT; I++)
            {
                string X = XPONTO[I].PadRight(10) + "N " + ModMEMORIAL.CONVNUMMIL(XUTMN[I], NCDC).PadLeft(16) + "  E " + ModMEMORIAL.CONVNUMMIL(XUTME[I], NCDC).PadLeft(14);
                // The last line is the closing repeat and has no next point, so it shows no
                // azimuth or distance.
                if (I < XNPT - 1)
                    X += "  Az " + AZIMUTE(I).PadLeft(16) + "  D " + ModMEMORIAL.CONVNUMMIL(DISTANCIA(I), NCDD).PadLeft(12);
                LBPONTOS.Items.Add(X);
            }
            // Choosing the line fires LBPONTOS_SelectedIndexChanged, which sets ILBP again and
            // reloads TXTPONTO. With no points, K is not below XNPT and nothing is chosen.
            if (K < XNPT)
                LBPONTOS.SelectedIndex = K;
        }

        private void LBPONTOS_SelectedIndexChanged(object sender, EventArgs e)
        {
            // An index of -1, meaning no line is chosen, leaves ILBP and TXTPONTO as they are.
            if (LBPONTOS.SelectedIndex < 0)
                return;
            ILBP = LBPONTOS.SelectedIndex;
            TXTPONTO.Text = XPONTO[ILBP];
        }

        /// <summary>
        /// Shows the sum of the distances around the closed boundary.
        /// </summary>
        public void SUB_PERIMETRO()
        {
            double P = 0;
            // XNPT - 1 sides include the closing one, because the last point repeats the first;
            // e.g. a 10 by 10 square has 5 entries, 4 sides and a perimeter of 40. With no points
            // the sum stays 0.
            for (int I = 0; I < XNPT - 1; I++)
                P += DISTANCIA(I);
            TXTPERIMETRO.Text = ModMEMORIAL.CONVNUMMIL(P, NCDD);
        }

        /// <summary>
        /// Scales each control's recorded bounds by the form's size against its recorded size.
        /// </summary>
        private void FormMEMORIAL_Resize(object sender, EventArgs e)
        {
            if (CtrlPos == null)
                return;
            // The final entry holds the form's size as recorded by RESIZEFORM.
            ControlPlaces F = CtrlPos[CtrlPos.Length - 1];
            foreach (ControlPlaces C in CtrlPos)
                C.Contrl?.SetBounds(C.Left * Width / F.Width, C.Top * Height / F.Height, C.Width * Width / F.Width, C.Height * Height / F.Height);
        }
    }
}
