/*
 * Shows a text log in a read-only, scrollable box with an Aceptar button that returns OK,
 * normalizing line endings before display.
 */
using System;
using System.Windows.Forms;

namespace Importacion_Compras
{
    /// <summary>
    /// Muestra el registro del proceso (validaciones de la carga y resultado de la generación de documentos).
    /// </summary>
    public class FrmMensajes : Form
    {
        public FrmMensajes(string mensaje)
        {
            TextBox txtMensaje = new TextBox();
            Button btnAceptar = new Button();
            txtMensaje.Multiline = true;
            txtMensaje.ReadOnly = true;
            txtMensaje.ScrollBars = ScrollBars.Both;
            txtMensaje.WordWrap = false;
            txtMensaje.Dock = DockStyle.Fill;
            // Every \r\n or lone \n becomes Environment.NewLine, so both line-ending styles break
            // lines in the box.
            txtMensaje.Text = mensaje.Replace("\r\n", "\n").Replace("\n", Environment.NewLine);
            txtMensaje.Select(0, 0);
            btnAceptar.Text = "Aceptar";
            btnAceptar.Dock = DockStyle.Bottom;
            btnAceptar.DialogResult = DialogResult.OK;
            // The fill box is added before the bottom-docked button, so the button keeps its own
            // strip.
            Controls.Add(txtMensaje);
            Controls.Add(btnAceptar);
            AcceptButton = btnAceptar;
            Text = "Importación de Compras";
            StartPosition = FormStartPosition.CenterParent;
            Width = 700;
            Height = 450;
        }
    }
}
