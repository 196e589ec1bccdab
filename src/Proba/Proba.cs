using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Pacientes
{
    public partial class Proba
    {
        public Proba()
        {
            Load += Proba_Load;
            FormClosed += Proba_FormClosed;
            MiConnexion = new System.Data.OleDb.OleDbConnection();
            NombreDeLaDBParaTrabajar = "Pruebavisu.accdb";
            FraseDeConnexion = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + NombreDeLaDBParaTrabajar;
            InitializeComponent();
            Button1.Click += Button1_Click;
        }
        private System.Data.OleDb.OleDbConnection MiConnexion;
        private string NombreDeLaDBParaTrabajar;
        private string FraseDeConnexion;
        private void Proba_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
        {
            // The connection opened in Proba_Load lives until the form closes.
            MiConnexion.Dispose();
        }

        private void Proba_Load(object sender, System.EventArgs e)
        {
            try
            {
                MiConnexion.ConnectionString = FraseDeConnexion;
                MiConnexion.Open();
            }
            catch (Exception ex)
            {
                Interaction.MsgBox("No se conceto con la Base de Datos " + ex.Message, MsgBoxStyle.Critical, "Aviso");
            }
        }


        private void Button1_Click(object sender, System.EventArgs e)
        {
            int AnoIn, DiaIn, DiaOut, TotalDias, MesIn, MesOut, MesAbuscar;
            string MiConsulta;
            if (TBMese.Text == string.Empty)
                return;
            // Text that is not a whole number changes nothing, as an empty box does.
            if (!int.TryParse(TBMese.Text, out MesAbuscar))
                return;
            TotalDias = 0;
            // Dates are stored as yyyyMMdd text, so MID(...,1,6) is yyyyMM and MID(...,5,2) the
            // month. The searched month is its first occurrence from the entry on, in the entry year
            // or the next; rows qualify when exit is in that month or later.
            MiConsulta = "SELECT * FROM LaTablaDeLosOperaciones WHERE VAL(MID(DateOut, 1, 6)) >= VAL(MID(DateIn, 1, 4)) * 100 + IIF(VAL(MID(DateIn, 5, 2)) > ?, 100, 0) + ?";
            var MiAdaptadorDeDatos = new System.Data.OleDb.OleDbDataAdapter(MiConsulta, MiConnexion);
            // OLE DB binds "?" markers by position and ignores the parameter name.
            MiAdaptadorDeDatos.SelectCommand.Parameters.AddWithValue("@MesDeEntrada", MesAbuscar);
            MiAdaptadorDeDatos.SelectCommand.Parameters.AddWithValue("@Mes", MesAbuscar);
            var MiDataSet = new DataSet();
            MiAdaptadorDeDatos.Fill(MiDataSet);
            // With no rows the grid is emptied, so it never shows an earlier search's stays.
            if (MiDataSet.Tables[0].Rows.Count > 0)
                DataGridView1.DataSource = MiDataSet.Tables[0];
            else
                DataGridView1.DataSource = null;
            for (int i = 0; i < MiDataSet.Tables[0].Rows.Count; i++)
            {
                // Fixed positions: 0-3 year, 4-5 month, 6-7 day. For example, "20240215" gives
                // 2024, 2 and 15.
                AnoIn = Conversions.ToInteger(MiDataSet.Tables[0].Rows[i]["DateIn"].ToString().Substring(0, 4));
                MesIn = Conversions.ToInteger(MiDataSet.Tables[0].Rows[i]["DateIn"].ToString().Substring(4, 2));
                // Months are counted from January of the entry year, so January of the next is 13.
                MesOut = Conversions.ToInteger(MiDataSet.Tables[0].Rows[i]["DateOut"].ToString().Substring(4, 2)) + 12 * (Conversions.ToInteger(MiDataSet.Tables[0].Rows[i]["DateOut"].ToString().Substring(0, 4)) - AnoIn);
                DiaIn = Conversions.ToInteger(MiDataSet.Tables[0].Rows[i]["DateIn"].ToString().Substring(6, 2));
                DiaOut = Conversions.ToInteger(MiDataSet.Tables[0].Rows[i]["DateOut"].ToString().Substring(6, 2));
                // A searched month before the entry month falls in the next year: months are then
                // counted from that year, which also sets February's length.
                if (MesIn > MesAbuscar)
                {
                    MesIn -= 12;
                    MesOut -= 12;
                    AnoIn++;
                }
                var NumeroHastaFin = NumeroDiasHastaFinesMese(AnoIn, MesAbuscar);
                int TotalDiasMes = 0;
                // Entry and exit in the same month count nights, so the exit day is excluded.
                // Entry 3 and exit 10 give 7.
                if (MesIn == MesAbuscar && MesOut == MesAbuscar)
                    TotalDiasMes = DiaOut - DiaIn;
                // Entered earlier and left this month: days 1 through DiaOut.
                if (MesIn < MesAbuscar && MesOut == MesAbuscar)
                    TotalDiasMes = DiaOut;
                // Spans the whole month, giving its full length.
                if (MesIn < MesAbuscar && MesOut > MesAbuscar)
                    TotalDiasMes = NumeroHastaFin;
                // Entered this month and left later: inclusive to month end. In a 30-day month,
                // entry 25 gives 6.
                if (MesIn == MesAbuscar && MesOut > MesAbuscar)
                    TotalDiasMes = NumeroHastaFin - DiaIn + 1;
                TotalDias = TotalDias + TotalDiasMes;
            }

            TBDias.Text = TotalDias.ToString();
            MiAdaptadorDeDatos.Dispose();
        }

        /// <summary>
        /// Switches on Mese - 1, so case 1 is February. Values outside 1-12 fall to 30.
        /// </summary>
        private int NumeroDiasHastaFinesMese(int SigloAno, int Mese)
        {
            switch (Mese - 1)
            {
                case 1:
                    {
                        return 28 + EsBisiesto(SigloAno);
                    }
                case 0:
                case 2:
                case 4:
                case 6:
                case 7:
                case 9:
                case 11:
                    {
                        return 31;
                    }
                default:
                    {
                        return 30;
                    }
            }
        }

        /// <summary>
        /// Returns 1 for a leap year, else 0. 2024 and 2000 give 1; 1900 gives 0.
        /// </summary>
        private byte EsBisiesto(int SigloAno)
        {
            int Century, YearInCentury;
            Century = SigloAno / 100;
            YearInCentury = SigloAno - (Century * 100);
            if ((YearInCentury > 0 && YearInCentury % 4 == 0) || (YearInCentury == 0 && Century % 4 == 0))
                return 1;
            return 0;
        }
    }
}
