// Stand-in for Panel_ComunicadorDDE.exe (Comunes), the suite's panel that hands a document to the program
// that enters it (not in this repository). It takes "Aplicacion=;Empresa=;TipoDocto=;Correlativo=;CtaCte=;
// Numero=;AppAnterior=;" as its argument (or from the environment variable INGDOCTODDE) and shows, in a
// window, the application and the document keys (company, type, correlative, account, number) that it was asked for.
using System;
using System.Windows.Forms;

namespace Panel_ComunicadorDDE
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            string sParametros = args.Length > 0 ? string.Join(" ", args) : Environment.GetEnvironmentVariable("INGDOCTODDE") ?? "";
            ListView lvDocumento = new ListView();
            lvDocumento.View = View.Details;
            lvDocumento.Dock = DockStyle.Fill;
            lvDocumento.Columns.Add("Parámetro", 150);
            lvDocumento.Columns.Add("Valor", 300);
            foreach (string sPar in sParametros.Split(';'))
                if (sPar.IndexOf('=') > 0)
                    lvDocumento.Items.Add(new ListViewItem(new[] { sPar.Substring(0, sPar.IndexOf('=')), sPar.Substring(sPar.IndexOf('=') + 1) }));

            Form frmPanel = new Form();
            frmPanel.Text = "Panel Comunicador";
            frmPanel.Width = 500;
            frmPanel.Height = 300;
            frmPanel.Controls.Add(lvDocumento);
            Application.Run(frmPanel);
        }
    }
}
