namespace StationLauncher.Properties
{
    // Application settings. WIP_CM names the help page of the installed viewer (Const.cs:269).
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("wipes_cm_en.html")]
        public string WIP_CM
        {
            get { return ((string)(this["WIP_CM"])); }
        }
    }
}
