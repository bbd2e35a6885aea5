/*
 * Skins a Windows Forms form by hosting an AxSkinFramework control on it, loading a .cjstyles skin
 * file and recolouring the form and its controls. Init must run first, because it stores the form
 * and creates the skin control that setFacingWinForm relies on. setFacingWinForm then passes each
 * control to ApplyCustomStyle, which uses reflectionCore to set properties on some control types
 * by property name.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;
using System.IO;
using AxXtremeSkinFramework;
using Microsoft.Win32;
using SYSADEX.Framework.Reflection;

namespace SYSADEX.Framework
{
    public class cambioFacingCore : IDisposable
    {
        private Form moForm;
        private AxSkinFramework moSkinFramework;

        public void Init(Form oForm)
        {
            moForm = oForm;

            moSkinFramework = new AxSkinFramework();

            moForm.SuspendLayout();
            moForm.Controls.Add(moSkinFramework);
            moForm.ResumeLayout();
        }
        /// <summary>
        /// Does nothing while the form is hidden. Color.White is swapped for the pale blue (227,
        /// 239, 255). When oLst is null, only the form's direct child controls are styled, not
        /// their nested children.
        /// </summary>
        public void setFacingWinForm(Color oColor, String sPathStylesFile, List<Control> oLst)
        {
            if (moForm.Visible == false)
            { return; }

            if (oColor == Color.White)
            { oColor = Color.FromArgb(227, 239, 255); }

            String sPath = "";
            String sStyle = "Office2007.cjstyles";
            String sAssemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

            sPath = sPathStylesFile;

            // A path without ".cjstyles", such as an empty string, falls back to
            // Office2007.cjstyles in a Styles folder beside the executing assembly.
            if (sPath.Contains(".cjstyles") == false)
            {
                sPath = sAssemblyPath + Path.DirectorySeparatorChar + "Styles" + Path.DirectorySeparatorChar;

                sPath += sStyle;
            }

            String sProps = "";

            moSkinFramework.LoadSkin(sPath, sProps);
            // The requested colour is applied to the form and to every styled control.
            moForm.BackColor = oColor;

            if (oLst != null)
            {
                foreach (Control oControl in oLst)
                {
                    ApplyCustomStyle(oControl, oColor);
                }
            }
            else
            {
                foreach (Control oControl in moForm.Controls)
                {
                    ApplyCustomStyle(oControl, oColor);

                }
            }
        }
        public void ApplyCustomStyle(Control oControl, Color oColor)
        {
            if (oControl == null)
            {
                throw new Exception("El parámetro 'oControl', de 'cambioFacingCore.ApplyCustomStyle' no puede ser nulo");
            }
            reflectionCore oRC = new reflectionCore();
            {
                String sType = oControl.GetType().Name;

                // The skin host, labels and UltraButton types are skipped, so they keep their own
                // colours.
                if (!(sType.Contains("SkinFramework") || sType.Contains("Label") || sType.Contains("UltraButton")))
                {
                    Console.WriteLine("Control: '" + oControl.Name + "'; Tipo = '" + sType + "'");

                    oRC.prepare(oControl);

                    // Group boxes get a ViewStyle value instead of a back colour, and status bars
                    // take the colour through their nested Appearance.BackColor.
                    if (sType == "UltraGroupBox")
                    {
                        oRC.setValue("ViewStyle", 4);
                    }
                    else if (sType == "UltraStatusBar")
                    {
                        oRC.setValue("Appearance.BackColor", oColor);
                    }
                    else
                    {
                        oControl.BackColor = oColor;
                    }

                }
            }
            oRC.Dispose();
        }

        /// <summary>
        /// Only clears both references and leaves the skin control on the form, so Init must run
        /// again before the object is reused.
        /// </summary>
        public void Dispose()
        {
            moForm = null;
            moSkinFramework = null;
        }
    }
}
