namespace Importacion_Compras.Properties
{
    // The program's settings: RutaComercial is the folder of the Comercial programs (IntegraDoctos.exe
    // and ..\Comunes), read from the .config file when the program is not installed under RaltarenERP\Comercial.
    internal sealed class Settings : System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [System.Configuration.ApplicationScopedSetting]
        [System.Configuration.DefaultSettingValue("")]
        public string RutaComercial
        {
            get { return (string)this["RutaComercial"]; }
        }
    }
}
